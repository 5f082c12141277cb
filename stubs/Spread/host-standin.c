/* Stand-in for the host application: joins the server group, prints what the programs send, answers Get_* and Hi, pushes refreshes on demand.
 *
 *   host-standin [-d port@host] [-g group] [-b group] [-a alarms.xml] [-i io.xml] [-m modes.xml] [command ...]
 *
 *   -d  daemon to connect to (default 4803@localhost)
 *   -g  server group to join and serve (default op1, the ini's SpreadServerName)
 *   -b  group the Bye answer to Hi goes to (default gui)
 *   -a  file holding the alarm element   <aa server="op1"><al soc="1" id="11" .../></aa>
 *   -i  file holding the I/O element     <io><ctr1 io="...88 characters..."/></io>
 *   -m  file holding the relay modes     <am><out20 mode="6"/></am>
 *   The files are read again at each request, so they may be changed while it runs.
 *
 * Commands, one per line on standard input, or once from the command line (then it exits):
 *   refresh aa|io|am [group]   multicast Refresh_aaXML / Refresh_ioXML / Refresh_ActualMode_XML
 *                              with the file's element (default group gui)
 *   sync [group]               multicast DoSyncFromExternal (default group gui)
 *   send group text            multicast the text as it is
 *   quit
 */
#include <poll.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

int SP_connect(const char *, const char *, int, int, int *, char *);
int SP_join(int, const char *);
int SP_multicast(int, int, const char *, short, int, const char *);
int SP_poll(int);
int SP_receive(int, int *, char *, int, int *, char *, short *, int *, int, char *);
int SP_disconnect(int);

#define SAFE_MESS 32
#define MAX_MESSAGE_LENGTH 140000 /* what the programs receive in one piece */
#define PART_LENGTH 100000

static int mbox;
static const char *files[3];      /* alarms, I/O, relay modes */
static const char *bye_group = "gui";

/* The file's text without trailing white space, or NULL. */
static char *read_file(const char *path)
{
    FILE *f = path ? fopen(path, "rb") : NULL;
    if (!f)
        return NULL;
    size_t cap = 65536, len = 0, n;
    char *buf = malloc(cap);
    while (buf && (n = fread(buf + len, 1, cap - len - 1, f)) > 0) {
        len += n;
        if (cap - len < 2) {
            char *p = realloc(buf, cap *= 2);
            if (!p)
                free(buf);
            buf = p;
        }
    }
    fclose(f);
    if (!buf)
        return NULL;
    while (len > 0 && strchr(" \t\r\n", buf[len - 1]))
        len--;
    buf[len] = 0;
    return buf;
}

/* Multicasts; a text longer than the programs take in one piece goes in parts, @@key@@n/m$$part. */
static void send_msg(const char *group, const char *text)
{
    static int key;
    size_t len = strlen(text);
    printf("-> [%s] %s\n", group, text);
    fflush(stdout);
    if (len <= MAX_MESSAGE_LENGTH) {
        if (SP_multicast(mbox, SAFE_MESS, group, 0, (int)len, text) <= 0)
            fprintf(stderr, "multicast to %s failed\n", group);
        return;
    }
    size_t parts = (len + PART_LENGTH - 1) / PART_LENGTH;
    key++;
    for (size_t i = 0; i < parts; i++) {
        char *part = malloc(PART_LENGTH + 64);
        int h = sprintf(part, "@@%d_%d@@%zu/%zu$$", (int)getpid(), key, i + 1, parts);
        size_t n = len - i * PART_LENGTH < PART_LENGTH ? len - i * PART_LENGTH : PART_LENGTH;
        memcpy(part + h, text + i * PART_LENGTH, n);
        part[h + n] = 0;
        if (SP_multicast(mbox, SAFE_MESS, group, 0, (int)(h + n), part) <= 0)
            fprintf(stderr, "multicast to %s failed\n", group);
        free(part);
    }
}

static void send_cmd(const char *group, const char *cmd, const char *param)
{
    char *m = malloc(strlen(cmd) + strlen(param) + 64);
    sprintf(m, "<perform><cmd>%s</cmd><param>%s</param></perform>", cmd, param);
    send_msg(group, m);
    free(m);
}

/* Copies the text between open and close (after from) into out; returns 0 when absent. */
static int between(const char *from, const char *open, const char *close, char *out, size_t size)
{
    const char *a = strstr(from, open), *b;
    if (!a || !(b = strstr(a += strlen(open), close)) || (size_t)(b - a) >= size)
        return 0;
    memcpy(out, a, (size_t)(b - a));
    out[b - a] = 0;
    return 1;
}

static int kind_of(const char *word)
{
    return !strcmp(word, "aa") ? 0 : !strcmp(word, "io") ? 1 : !strcmp(word, "am") ? 2 : -1;
}

static const char *const refresh_cmd[3] = { "Refresh_aaXML", "Refresh_ioXML", "Refresh_ActualMode_XML" };
static const char *const get_cmd[3] = { "Get_aaXML", "Get_ioXML", "Get_ActualMode_XML" };
static const char *const option[3] = { "-a", "-i", "-m" };

/* Answers a Get_* request with syncGetResult to the AnswerID's myID group, copying the SyncID. */
static void answer_get(int kind, const char *text)
{
    char sync_id[64], group[64], *data;
    if (!between(text, "<SyncID>", "</SyncID>", sync_id, sizeof sync_id) ||
        !between(text, "myID=\"", "\"", group, sizeof group)) {
        printf("   (no SyncID or AnswerID myID: not answered)\n");
        return;
    }
    if (!(data = read_file(files[kind]))) {
        printf("   (no data file given with %s or not readable: not answered)\n", option[kind]);
        return;
    }
    char *param = malloc(strlen(data) + 128);
    sprintf(param, "<r><SyncID>%s</SyncID><Answer>%s</Answer></r>", sync_id, data);
    send_cmd(group, "syncGetResult", param);
    free(param);
    free(data);
}

static void on_message(const char *group, const char *sender, const char *text)
{
    char cmd[64];
    printf("[%s] %s: %s\n", group, sender, text);
    fflush(stdout);
    if (!between(text, "<cmd>", "</cmd>", cmd, sizeof cmd))
        return;
    for (int k = 0; k < 3; k++)
        if (!strcmp(cmd, get_cmd[k]))
            answer_get(k, text);
    if (!strcmp(cmd, "Hi"))
        send_cmd(bye_group, "Bye", "<x/>");
}

/* Runs one command; returns 1 on quit. */
static int run(char *line)
{
    char *word = strtok(line, " \t\r\n"), *arg;
    if (!word)
        return 0;
    if (!strcmp(word, "quit"))
        return 1;
    if (!strcmp(word, "refresh")) {
        int k = (arg = strtok(NULL, " \t\r\n")) ? kind_of(arg) : -1;
        const char *group = (arg = strtok(NULL, " \t\r\n")) ? arg : "gui";
        char *data;
        if (k < 0)
            fprintf(stderr, "usage: refresh aa|io|am [group]\n");
        else if (!(data = read_file(files[k])))
            fprintf(stderr, "no data file given with %s or not readable\n", option[k]);
        else {
            send_cmd(group, refresh_cmd[k], data);
            free(data);
        }
    } else if (!strcmp(word, "sync")) {
        arg = strtok(NULL, " \t\r\n");
        send_cmd(arg ? arg : "gui", "DoSyncFromExternal", "<x/>");
    } else if (!strcmp(word, "send")) {
        char *group = strtok(NULL, " \t\r\n"), *text = strtok(NULL, "\r\n");
        if (group && text)
            send_msg(group, text);
        else
            fprintf(stderr, "usage: send group text\n");
    } else
        fprintf(stderr, "unknown command: %s\n", word);
    return 0;
}

static void receive_all(void)
{
    static char mess[MAX_MESSAGE_LENGTH + 1];
    char sender[33], groups[33];
    int service, num_groups, endian;
    short mess_type;
    while (SP_poll(mbox) > 0) {
        int r = SP_receive(mbox, &service, sender, 1, &num_groups, groups, &mess_type, &endian,
                           MAX_MESSAGE_LENGTH, mess);
        if (r > 0) {
            mess[r] = 0;
            on_message(groups, sender, mess);
        }
    }
}

int main(int argc, char **argv)
{
    const char *daemon = "4803@localhost", *server = "op1";
    char private_group[33], *line = NULL;
    size_t cap = 0;
    int opt;
    while ((opt = getopt(argc, argv, "+d:g:b:a:i:m:")) != -1) {
        switch (opt) {
        case 'd': daemon = optarg; break;
        case 'g': server = optarg; break;
        case 'b': bye_group = optarg; break;
        case 'a': files[0] = optarg; break;
        case 'i': files[1] = optarg; break;
        case 'm': files[2] = optarg; break;
        default:
            fprintf(stderr, "usage: %s [-d port@host] [-g group] [-b group] [-a file] [-i file] [-m file] [command ...]\n", argv[0]);
            return 2;
        }
    }
    int r = SP_connect(daemon, "host", 0, 0, &mbox, private_group);
    if (r != 1) {
        fprintf(stderr, "cannot connect to the daemon at %s (%d)\n", daemon, r);
        return 1;
    }

    if (optind < argc) {   /* one command from the command line */
        size_t len = 1;
        for (int i = optind; i < argc; i++)
            len += strlen(argv[i]) + 1;
        line = calloc(1, len);
        for (int i = optind; i < argc; i++) {
            strcat(line, argv[i]);
            if (i + 1 < argc)
                strcat(line, " ");
        }
        run(line);
        SP_disconnect(mbox);
        return 0;
    }

    if (SP_join(mbox, server) != 0) {
        fprintf(stderr, "cannot join %s\n", server);
        return 1;
    }
    printf("joined %s as %s\n", server, private_group);
    fflush(stdout);
    int in_open = 1;
    for (;;) {
        struct pollfd p = { 0, POLLIN, 0 };
        if (in_open && poll(&p, 1, 50) == 1) {
            if (getline(&line, &cap, stdin) < 0)
                in_open = 0;
            else if (run(line))
                break;
        } else if (!in_open)
            usleep(50000);
        receive_all();
        if (SP_poll(mbox) < 0) {
            fprintf(stderr, "connection to the daemon closed\n");
            return 1;
        }
    }
    SP_disconnect(mbox);
    return 0;
}
