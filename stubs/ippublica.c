/*
 * Stand-in for the web service that pelmeDex's Equipo.IPpublica asks for the
 * machine's public address (nothing outside can be reached here). It answers
 * every GET with the address of the caller as it sees it on the connection,
 * as plain text; anything else gets 405.
 *
 * It listens on 127.0.0.1, on a port the system picks. Once it listens it
 * prints "PORT PID" and goes on in the background, so dev.sh can point Mono's
 * http_proxy at it; the request line then names the service's own URL, which
 * is not looked at. It stops by itself within a second after the process
 * whose PID it was given (dev.sh) has ended.
 *
 *   ippublica OWNER_PID
 */
#include <arpa/inet.h>
#include <errno.h>
#include <netinet/in.h>
#include <poll.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/socket.h>
#include <unistd.h>

static void answer(int fd)
{
    char req[8192], ip[INET_ADDRSTRLEN] = "", out[256];
    size_t got = 0;
    ssize_t n;
    struct sockaddr_in peer;
    socklen_t len = sizeof peer;

    /* the request head, up to its blank line */
    while (got < sizeof req - 1 && (n = read(fd, req + got, sizeof req - 1 - got)) > 0) {
        got += (size_t)n;
        req[got] = '\0';
        if (strstr(req, "\r\n\r\n"))
            break;
    }
    req[got] = '\0';
    if (getpeername(fd, (struct sockaddr *)&peer, &len) == 0)
        inet_ntop(AF_INET, &peer.sin_addr, ip, sizeof ip);
    if (strncmp(req, "GET ", 4) == 0)
        n = snprintf(out, sizeof out, "HTTP/1.0 200 OK\r\nContent-Type: text/plain\r\n"
                     "Content-Length: %zu\r\nConnection: close\r\n\r\n%s", strlen(ip), ip);
    else
        n = snprintf(out, sizeof out, "HTTP/1.0 405 Method Not Allowed\r\n"
                     "Content-Length: 0\r\nConnection: close\r\n\r\n");
    if (write(fd, out, (size_t)n) < 0)
        perror("ippublica: write");
}

int main(int argc, char **argv)
{
    struct sockaddr_in addr;
    socklen_t len = sizeof addr;
    pid_t owner, pid;
    int srv;

    if (argc != 2 || (owner = (pid_t)atoi(argv[1])) <= 0) {
        fprintf(stderr, "usage: ippublica OWNER_PID\n");
        return 2;
    }
    memset(&addr, 0, sizeof addr);
    addr.sin_family = AF_INET;
    addr.sin_addr.s_addr = htonl(INADDR_LOOPBACK);
    addr.sin_port = 0;
    if ((srv = socket(AF_INET, SOCK_STREAM, 0)) < 0 ||
        bind(srv, (struct sockaddr *)&addr, sizeof addr) < 0 || listen(srv, 16) < 0 ||
        getsockname(srv, (struct sockaddr *)&addr, &len) < 0) {
        perror("ippublica");
        return 1;
    }
    if ((pid = fork()) < 0) {
        perror("ippublica: fork");
        return 1;
    }
    if (pid > 0) {
        printf("%d %d\n", ntohs(addr.sin_port), (int)pid);
        return 0;
    }
    /* the child serves; its output must not hold the caller's pipe open */
    if (!freopen("/dev/null", "w", stdout))
        return 1;
    setsid();
    for (;;) {
        struct pollfd p = { srv, POLLIN, 0 };
        if (kill(owner, 0) < 0 && errno == ESRCH)
            return 0;
        if (poll(&p, 1, 1000) > 0) {
            int fd = accept(srv, NULL, NULL);
            if (fd >= 0) {
                answer(fd);
                close(fd);
            }
        }
    }
}
