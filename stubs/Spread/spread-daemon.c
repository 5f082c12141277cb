/* Stand-in for the Spread toolkit daemon: delivers each multicast to every member of the group (sender included) and logs it.
 *
 *   spread-daemon [-p port] [-a address]     (defaults: 4803, 127.0.0.1)
 *
 * Log lines go to standard output, one per event; a message is logged as
 *   <time> MCAST group=<group> sender=<private group> service=<n> len=<n> text=<text>
 */
#include <errno.h>
#include <poll.h>
#include <signal.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <arpa/inet.h>
#include <sys/socket.h>
#include <unistd.h>
#include "tspd_wire.h"

#define MAX_CLIENTS 256
#define MAX_GROUPS 64

struct client {
    int fd;
    char name[TSPD_NAME];           /* private group, "" until CONNECT */
    char groups[MAX_GROUPS][TSPD_NAME];
    int ngroups;
    char *in, *out;
    size_t in_len, in_cap, out_len, out_cap;
};

static struct client *clients[MAX_CLIENTS];
static unsigned long next_id = 1;

static void logf_(const char *fmt, ...) __attribute__((format(printf, 1, 2)));
static void logf_(const char *fmt, ...)
{
    char ts[32];
    time_t t = time(NULL);
    strftime(ts, sizeof ts, "%Y-%m-%d %H:%M:%S", localtime(&t));
    printf("%s ", ts);
    va_list ap;
    va_start(ap, fmt);
    vprintf(fmt, ap);
    va_end(ap);
    putchar('\n');
    fflush(stdout);
}

static int grow(char **buf, size_t *cap, size_t need)
{
    if (need <= *cap)
        return 0;
    size_t n = *cap ? *cap : 65536;
    while (n < need)
        n *= 2;
    char *p = realloc(*buf, n);
    if (!p)
        return -1;
    *buf = p;
    *cap = n;
    return 0;
}

/* Queues a frame for the client; it is written as the socket takes it. */
static void queue_frame(struct client *c, const struct tspd_hdr *h, const char *body, uint32_t len)
{
    if (grow(&c->out, &c->out_cap, c->out_len + sizeof *h + len) < 0)
        return;
    memcpy(c->out + c->out_len, h, sizeof *h);
    memcpy(c->out + c->out_len + sizeof *h, body, len);
    c->out_len += sizeof *h + len;
}

static int member(const struct client *c, const char *group)
{
    for (int i = 0; i < c->ngroups; i++)
        if (strcmp(c->groups[i], group) == 0)
            return i;
    return -1;
}

static void drop(int i)
{
    struct client *c = clients[i];
    logf_("CLOSE %s (%d groups dropped)", c->name[0] ? c->name : "?", c->ngroups);
    close(c->fd);
    free(c->in);
    free(c->out);
    free(c);
    clients[i] = NULL;
}

static void handle(struct client *c, const struct tspd_hdr *h, const char *body, uint32_t len)
{
    char n1[TSPD_NAME];
    memcpy(n1, h->name1, TSPD_NAME);
    n1[TSPD_NAME - 1] = 0;

    switch (h->op) {
    case OP_CONNECT: {
        /* The private group is made from the given name and a connection number, so two
         * clients giving the same name are both accepted. */
        char num[24];
        int nl = snprintf(num, sizeof num, "#%lu", next_id++);
        snprintf(c->name, TSPD_NAME, "#%.*s%s", TSPD_NAME - 2 - nl, n1, num);
        struct tspd_hdr a;
        memset(&a, 0, sizeof a);
        a.op = OP_ACCEPT;
        memcpy(a.name1, c->name, TSPD_NAME);
        queue_frame(c, &a, NULL, 0);
        logf_("CONNECT %s", c->name);
        break;
    }
    case OP_JOIN:
        if (member(c, n1) < 0 && c->ngroups < MAX_GROUPS)
            memcpy(c->groups[c->ngroups++], n1, TSPD_NAME);
        logf_("JOIN group=%s member=%s", n1, c->name);
        break;
    case OP_LEAVE: {
        int k = member(c, n1);
        if (k >= 0)
            memmove(c->groups[k], c->groups[k + 1], (size_t)(c->ngroups-- - k - 1) * TSPD_NAME);
        logf_("LEAVE group=%s member=%s", n1, c->name);
        break;
    }
    case OP_MCAST: {
        if (len == 0)
            break;
        logf_("MCAST group=%s sender=%s service=%d len=%u text=%.*s", n1, c->name,
              (int)ntohl((uint32_t)h->service), len, (int)len, body);
        struct tspd_hdr d;
        memset(&d, 0, sizeof d);
        d.op = OP_DELIVER;
        d.service = h->service;
        d.mess_type = h->mess_type;
        d.body_len = htonl(len);
        memcpy(d.name1, c->name, TSPD_NAME);
        memcpy(d.name2, n1, TSPD_NAME);
        for (int i = 0; i < MAX_CLIENTS; i++)
            if (clients[i] && member(clients[i], n1) >= 0)
                queue_frame(clients[i], &d, body, len);
        break;
    }
    case OP_DISCONNECT:
        c->ngroups = 0;
        logf_("DISCONNECT %s", c->name);
        break;
    }
}

/* Reads what the client sent and acts on every whole frame; returns -1 when it has gone. */
static int read_client(struct client *c)
{
    if (grow(&c->in, &c->in_cap, c->in_len + 65536) < 0)
        return -1;
    ssize_t n = recv(c->fd, c->in + c->in_len, c->in_cap - c->in_len, 0);
    if (n < 0 && (errno == EINTR || errno == EAGAIN))
        return 0;
    if (n <= 0)
        return -1;
    c->in_len += (size_t)n;
    size_t off = 0;
    while (c->in_len - off >= sizeof(struct tspd_hdr)) {
        struct tspd_hdr h;
        memcpy(&h, c->in + off, sizeof h);
        uint32_t len = ntohl(h.body_len);
        if (len > TSPD_MAX_BODY)
            return -1;
        if (c->in_len - off - sizeof h < len)
            break;
        handle(c, &h, c->in + off + sizeof h, len);
        off += sizeof h + len;
    }
    memmove(c->in, c->in + off, c->in_len - off);
    c->in_len -= off;
    return 0;
}

static int write_client(struct client *c)
{
    ssize_t n = send(c->fd, c->out, c->out_len, MSG_NOSIGNAL | MSG_DONTWAIT);
    if (n < 0)
        return (errno == EAGAIN || errno == EINTR) ? 0 : -1;
    memmove(c->out, c->out + n, c->out_len - (size_t)n);
    c->out_len -= (size_t)n;
    return 0;
}

int main(int argc, char **argv)
{
    int port = TSPD_DEFAULT_PORT, opt;
    const char *addr = "127.0.0.1";
    while ((opt = getopt(argc, argv, "p:a:")) != -1) {
        if (opt == 'p')
            port = atoi(optarg);
        else if (opt == 'a')
            addr = optarg;
        else {
            fprintf(stderr, "usage: %s [-p port] [-a address]\n", argv[0]);
            return 2;
        }
    }
    signal(SIGPIPE, SIG_IGN);

    int ls = socket(AF_INET, SOCK_STREAM, 0), one = 1;
    struct sockaddr_in sa;
    memset(&sa, 0, sizeof sa);
    sa.sin_family = AF_INET;
    sa.sin_port = htons((uint16_t)port);
    if (inet_pton(AF_INET, addr, &sa.sin_addr) != 1) {
        fprintf(stderr, "bad address %s\n", addr);
        return 2;
    }
    setsockopt(ls, SOL_SOCKET, SO_REUSEADDR, &one, sizeof one);
    if (bind(ls, (struct sockaddr *)&sa, sizeof sa) < 0 || listen(ls, 16) < 0) {
        perror("bind/listen");
        return 1;
    }
    logf_("LISTEN %s:%d", addr, port);

    for (;;) {
        struct pollfd p[MAX_CLIENTS + 1];
        int idx[MAX_CLIENTS + 1], n = 0;
        p[n].fd = ls;
        p[n].events = POLLIN;
        idx[n++] = -1;
        for (int i = 0; i < MAX_CLIENTS; i++)
            if (clients[i]) {
                p[n].fd = clients[i]->fd;
                p[n].events = POLLIN | (clients[i]->out_len ? POLLOUT : 0);
                idx[n++] = i;
            }
        if (poll(p, (nfds_t)n, -1) < 0) {
            if (errno == EINTR)
                continue;
            perror("poll");
            return 1;
        }
        for (int k = 1; k < n; k++) {
            int i = idx[k];
            if (!clients[i])
                continue;
            if ((p[k].revents & (POLLIN | POLLHUP | POLLERR)) && read_client(clients[i]) < 0) {
                drop(i);
                continue;
            }
            if ((p[k].revents & POLLOUT) && write_client(clients[i]) < 0)
                drop(i);
        }
        /* Frames queued in this round go out now where the socket takes them. */
        for (int i = 0; i < MAX_CLIENTS; i++)
            if (clients[i] && clients[i]->out_len && write_client(clients[i]) < 0)
                drop(i);
        if (p[0].revents & POLLIN) {
            int fd = accept(ls, NULL, NULL);
            int i;
            for (i = 0; fd >= 0 && i < MAX_CLIENTS && clients[i]; i++)
                ;
            if (fd >= 0 && i < MAX_CLIENTS && (clients[i] = calloc(1, sizeof **clients)) != NULL)
                clients[i]->fd = fd;
            else if (fd >= 0)
                close(fd);
        }
    }
}
