/* Stand-in for the Spread toolkit client library libtspd.dll: the SP_* calls the programs declare, over TCP to spread-daemon. */
#include <errno.h>
#include <fcntl.h>
#include <netdb.h>
#include <poll.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <arpa/inet.h>
#include <sys/socket.h>
#include <unistd.h>
#include "tspd_wire.h"

#define ACCEPT_SESSION 1
#define ILLEGAL_SPREAD (-1)
#define COULD_NOT_CONNECT (-2)
#define CONNECTION_CLOSED (-8)
#define ILLEGAL_SESSION (-11)
#define ILLEGAL_MESSAGE (-13)
#define ILLEGAL_GROUP (-14)
#define BUFFER_TOO_SHORT (-15)
#define GROUPS_TOO_SHORT (-16)
#define MESSAGE_TOO_LONG (-17)

#define MAX_SESSIONS 256

struct msg {
    struct msg *next;
    int service;
    short mess_type;
    char sender[TSPD_NAME];
    char group[TSPD_NAME];
    uint32_t len;
    char body[];
};

struct session {
    int fd;
    int closed;
    char private_group[TSPD_NAME];
    char *in;                 /* bytes read from the daemon, not yet a whole frame */
    size_t in_len, in_cap;
    struct msg *head, *tail;  /* delivered messages not yet received */
};

/* The mbox handed to the caller is the index in this table; 0 is never used. */
static struct session *sessions[MAX_SESSIONS];
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

static void copy_name(char *dst, const char *src)
{
    size_t n = src ? strnlen(src, TSPD_NAME - 1) : 0;
    if (n)
        memcpy(dst, src, n);
    dst[n] = 0;
}

static int send_all(int fd, const void *buf, size_t len)
{
    const char *p = buf;
    while (len > 0) {
        ssize_t n = send(fd, p, len, MSG_NOSIGNAL);
        if (n < 0 && errno == EINTR)
            continue;
        if (n <= 0)
            return -1;
        p += n;
        len -= (size_t)n;
    }
    return 0;
}

static int send_frame(struct session *s, int op, int service, short mess_type,
                      const char *name1, const char *body, uint32_t len)
{
    struct tspd_hdr h;
    memset(&h, 0, sizeof h);
    h.op = (uint8_t)op;
    h.service = (int32_t)htonl((uint32_t)service);
    h.mess_type = (int16_t)htons((uint16_t)mess_type);
    h.body_len = htonl(len);
    copy_name(h.name1, name1);
    if (send_all(s->fd, &h, sizeof h) < 0 || (len > 0 && send_all(s->fd, body, len) < 0)) {
        s->closed = 1;
        return -1;
    }
    return 0;
}

/* Cuts whole frames off the input buffer: ACCEPT fills the private group, DELIVER is queued. */
static void parse_frames(struct session *s)
{
    size_t off = 0;
    while (s->in_len - off >= sizeof(struct tspd_hdr)) {
        struct tspd_hdr h;
        memcpy(&h, s->in + off, sizeof h);
        uint32_t len = ntohl(h.body_len);
        if (s->in_len - off - sizeof h < len)
            break;
        if (h.op == OP_ACCEPT) {
            copy_name(s->private_group, h.name1);
        } else if (h.op == OP_DELIVER && len > 0) {
            struct msg *m = malloc(sizeof *m + len);
            if (m) {
                m->next = NULL;
                m->service = (int32_t)ntohl((uint32_t)h.service);
                m->mess_type = (short)ntohs((uint16_t)h.mess_type);
                copy_name(m->sender, h.name1);
                copy_name(m->group, h.name2);
                m->len = len;
                memcpy(m->body, s->in + off + sizeof h, len);
                if (s->tail)
                    s->tail->next = m;
                else
                    s->head = m;
                s->tail = m;
            }
        }
        off += sizeof h + len;
    }
    memmove(s->in, s->in + off, s->in_len - off);
    s->in_len -= off;
}

/* Reads whatever the socket holds without waiting; an end of stream marks the session closed. */
static void drain(struct session *s)
{
    while (!s->closed) {
        if (s->in_cap - s->in_len < 65536) {
            char *p = realloc(s->in, s->in_cap + 65536);
            if (!p)
                break;
            s->in = p;
            s->in_cap += 65536;
        }
        ssize_t n = recv(s->fd, s->in + s->in_len, s->in_cap - s->in_len, MSG_DONTWAIT);
        if (n > 0) {
            s->in_len += (size_t)n;
            continue;
        }
        if (n < 0 && errno == EINTR)
            continue;
        if (n == 0 || (errno != EAGAIN && errno != EWOULDBLOCK))
            s->closed = 1;
        break;
    }
    parse_frames(s);
}

static struct session *get_session(int mbox)
{
    if (mbox <= 0 || mbox >= MAX_SESSIONS)
        return NULL;
    return sessions[mbox];
}

static void free_session(struct session *s)
{
    while (s->head) {
        struct msg *m = s->head;
        s->head = m->next;
        free(m);
    }
    close(s->fd);
    free(s->in);
    free(s);
}

/* "port@host", "port" or "host"; TSPD_DAEMON in the environment overrides the caller's text. */
static int open_daemon(const char *spread_name)
{
    char spec[256], *host = "localhost", *at;
    int port = TSPD_DEFAULT_PORT;
    const char *env = getenv("TSPD_DAEMON");
    snprintf(spec, sizeof spec, "%s", env && *env ? env : spread_name);
    if ((at = strchr(spec, '@')) != NULL) {
        *at = 0;
        if (atoi(spec) > 0)
            port = atoi(spec);
        if (at[1])
            host = at + 1;
    } else if (spec[0] && strspn(spec, "0123456789") == strlen(spec)) {
        port = atoi(spec);
    } else if (spec[0]) {
        host = spec;
    }

    char service[16];
    snprintf(service, sizeof service, "%d", port);
    struct addrinfo hints, *res, *ai;
    memset(&hints, 0, sizeof hints);
    hints.ai_family = AF_UNSPEC;
    hints.ai_socktype = SOCK_STREAM;
    if (getaddrinfo(host, service, &hints, &res) != 0)
        return -1;
    int fd = -1;
    for (ai = res; ai && fd < 0; ai = ai->ai_next) {
        fd = socket(ai->ai_family, ai->ai_socktype | SOCK_CLOEXEC, ai->ai_protocol);
        if (fd < 0)
            continue;
        /* Connect without blocking for longer than 3 s on an unreachable host. */
        fcntl(fd, F_SETFL, O_NONBLOCK);
        int rc = connect(fd, ai->ai_addr, ai->ai_addrlen);
        if (rc < 0 && errno == EINPROGRESS) {
            struct pollfd p = { fd, POLLOUT, 0 };
            int err = 0;
            socklen_t el = sizeof err;
            if (poll(&p, 1, 3000) == 1 && getsockopt(fd, SOL_SOCKET, SO_ERROR, &err, &el) == 0 && err == 0)
                rc = 0;
        }
        if (rc < 0) {
            close(fd);
            fd = -1;
            continue;
        }
        fcntl(fd, F_SETFL, 0);
    }
    freeaddrinfo(res);
    return fd;
}

int SP_connect(const char *spread_name, const char *private_name, int priority,
               int group_membership, int *mbox, char *private_group)
{
    (void)priority;
    (void)group_membership; /* membership messages are never delivered */
    if (!spread_name || !mbox)
        return ILLEGAL_SPREAD;
    int fd = open_daemon(spread_name);
    if (fd < 0)
        return COULD_NOT_CONNECT;

    struct session *s = calloc(1, sizeof *s);
    if (!s) {
        close(fd);
        return COULD_NOT_CONNECT;
    }
    s->fd = fd;
    /* Any length of private name is taken (cut to 31 characters); names need not be unique. */
    if (send_frame(s, OP_CONNECT, 0, 0, private_name, NULL, 0) < 0) {
        free_session(s);
        return CONNECTION_CLOSED;
    }
    while (!s->private_group[0] && !s->closed) {
        struct pollfd p = { fd, POLLIN, 0 };
        if (poll(&p, 1, 5000) != 1)
            break;
        drain(s);
    }
    if (!s->private_group[0]) {
        free_session(s);
        return CONNECTION_CLOSED;
    }

    pthread_mutex_lock(&lock);
    int i;
    for (i = 1; i < MAX_SESSIONS && sessions[i]; i++)
        ;
    if (i == MAX_SESSIONS) {
        pthread_mutex_unlock(&lock);
        free_session(s);
        return COULD_NOT_CONNECT;
    }
    sessions[i] = s;
    pthread_mutex_unlock(&lock);

    *mbox = i;
    if (private_group)
        memcpy(private_group, s->private_group, strlen(s->private_group) + 1);
    return ACCEPT_SESSION;
}

int SP_disconnect(int mbox)
{
    pthread_mutex_lock(&lock);
    struct session *s = get_session(mbox);
    if (!s) {
        pthread_mutex_unlock(&lock);
        return ILLEGAL_SESSION;
    }
    sessions[mbox] = NULL;
    pthread_mutex_unlock(&lock);
    if (!s->closed)
        send_frame(s, OP_DISCONNECT, 0, 0, NULL, NULL, 0);
    free_session(s);
    return 0;
}

/* Join and leave: group names longer than 31 characters are cut, the same way in every call. */
static int group_op(int mbox, const char *group, int op)
{
    int rc = 0;
    pthread_mutex_lock(&lock);
    struct session *s = get_session(mbox);
    if (!s)
        rc = ILLEGAL_SESSION;
    else if (!group || !group[0])
        rc = ILLEGAL_GROUP;
    else {
        drain(s);
        if (s->closed || send_frame(s, op, 0, 0, group, NULL, 0) < 0)
            rc = CONNECTION_CLOSED;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

int SP_join(int mbox, const char *group)
{
    return group_op(mbox, group, OP_JOIN);
}

int SP_leave(int mbox, const char *group)
{
    return group_op(mbox, group, OP_LEAVE);
}

/* The length sent is that of the text itself: mess_len is counted by the caller in ANSI bytes,
 * while the runtime hands the string over as UTF-8. No membership of the group is needed. */
int SP_multicast(int mbox, int service_type, const char *group, short mess_type,
                 int mess_len, const char *mess)
{
    (void)mess_len;
    int rc;
    pthread_mutex_lock(&lock);
    struct session *s = get_session(mbox);
    size_t len = mess ? strlen(mess) : 0;
    if (!s)
        rc = ILLEGAL_SESSION;
    else if (!group || !group[0])
        rc = ILLEGAL_GROUP;
    else if (!mess)
        rc = ILLEGAL_MESSAGE;
    else if (len > TSPD_MAX_BODY)
        rc = MESSAGE_TOO_LONG;
    else {
        drain(s);
        if (s->closed)
            rc = CONNECTION_CLOSED;
        else if (len == 0)
            rc = 0;
        else if (send_frame(s, OP_MCAST, service_type, mess_type, group, mess, (uint32_t)len) < 0)
            rc = CONNECTION_CLOSED;
        else
            rc = (int)len;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

/* Never waits: the size of the next message, 0 when none is pending. */
int SP_poll(int mbox)
{
    int rc;
    pthread_mutex_lock(&lock);
    struct session *s = get_session(mbox);
    if (!s)
        rc = ILLEGAL_SESSION;
    else {
        drain(s);
        rc = s->head ? (int)s->head->len : (s->closed ? CONNECTION_CLOSED : 0);
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

/* Waits for the next message. Writes one group name at most (the callers' buffer holds one),
 * a sender of at most 31 characters plus NUL, and the text NUL-terminated when there is room. */
int SP_receive(int mbox, int *service_type, char *sender, int max_groups, int *num_groups,
               char *groups, short *mess_type, int *endian_mismatch, int max_mess_len, char *mess)
{
    struct msg *m = NULL;
    for (;;) {
        pthread_mutex_lock(&lock);
        struct session *s = get_session(mbox);
        if (!s) {
            pthread_mutex_unlock(&lock);
            return ILLEGAL_SESSION;
        }
        drain(s);
        if (s->head) {
            m = s->head;
            s->head = m->next;
            if (!s->head)
                s->tail = NULL;
            pthread_mutex_unlock(&lock);
            break;
        }
        int closed = s->closed, fd = s->fd;
        pthread_mutex_unlock(&lock);
        if (closed)
            return CONNECTION_CLOSED;
        struct pollfd p = { fd, POLLIN, 0 };
        poll(&p, 1, 1000);
    }

    if (service_type)
        *service_type = m->service;
    if (sender)
        memcpy(sender, m->sender, strlen(m->sender) + 1);
    if (mess_type)
        *mess_type = m->mess_type;
    if (endian_mismatch)
        *endian_mismatch = 0;
    int rc = (int)m->len;
    if (max_groups < 1 || !groups) {
        if (num_groups)
            *num_groups = -1;
        rc = GROUPS_TOO_SHORT;
    } else {
        memcpy(groups, m->group, strlen(m->group) + 1);
        if (num_groups)
            *num_groups = 1;
    }
    if (mess && max_mess_len > 0) {
        uint32_t n = m->len < (uint32_t)max_mess_len ? m->len : (uint32_t)max_mess_len;
        memcpy(mess, m->body, n);
        if (n < (uint32_t)max_mess_len)
            mess[n] = 0;
    }
    if (m->len > (uint32_t)(max_mess_len > 0 ? max_mess_len : 0))
        rc = BUFFER_TOO_SHORT;
    free(m);
    return rc;
}
