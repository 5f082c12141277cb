/* Stand-in for the Spread toolkit (libtspd.dll and its daemon): the frame format shared by libtspd.so and spread-daemon. */
#ifndef TSPD_WIRE_H
#define TSPD_WIRE_H
#include <stdint.h>

#define TSPD_DEFAULT_PORT 4803
#define TSPD_NAME 32              /* a group or private name: at most 31 characters plus NUL */
#define TSPD_MAX_BODY 144000      /* longest message body */

enum tspd_op {
    OP_CONNECT = 1,   /* client: name1 = private name */
    OP_ACCEPT,        /* daemon: name1 = private group given to the connection */
    OP_JOIN,          /* client: name1 = group */
    OP_LEAVE,         /* client: name1 = group */
    OP_MCAST,         /* client: name1 = group, body */
    OP_DELIVER,       /* daemon: name1 = sender's private group, name2 = group, body */
    OP_DISCONNECT     /* client */
};

/* Every frame is this header (integers in network byte order) followed by body_len bytes. */
struct tspd_hdr {
    uint32_t body_len;
    int32_t service;
    int16_t mess_type;
    uint8_t op;
    uint8_t pad;
    char name1[TSPD_NAME];
    char name2[TSPD_NAME];
};

#endif
