/* Stand-in for the Windows DLLs that IGO calls (gdi32, msimg32, user32, winmm, kernel32, wsock32),
 * for Mono on Linux.  igo.config maps the DLL names to this library.
 *  - GDI, msimg32, LoadImage, mciSendString, FlashWindowEx: handles and success results only;
 *    nothing is drawn or played.
 *  - PostMessage: an X ClientMessage that Mono's X11 driver takes as a posted window message.
 *  - RtlMoveMemory copies memory.
 *  - WinSock: the plain calls go straight to the C library (see igo.config); here are WSAStartup,
 *    WSACleanup, WSAAsyncSelect (a thread that posts FD_* events), and the calls that re-arm it. */
#define _GNU_SOURCE
#include <X11/Xlib.h>
#include <errno.h>
#include <fcntl.h>
#include <netdb.h>
#include <poll.h>
#include <pthread.h>
#include <string.h>
#include <sys/mman.h>
#include <sys/socket.h>
#include <unistd.h>

/* ---- gdi32 / msimg32 / user32 / winmm ---- */
static int last_handle = 0x100;
static int new_handle(void) { return __sync_add_and_fetch(&last_handle, 1); }

int GetDC(int hwnd) { return new_handle(); }
int CreateCompatibleDC(int hdc) { return new_handle(); }
int CreateCompatibleBitmap(int hdc, int w, int h) { return new_handle(); }
int CreateSolidBrush(int color) { return new_handle(); }
int CreatePen(int style, int width, int color) { return new_handle(); }
int SelectObject(int hdc, int obj) { return new_handle(); }
int LoadImageA(int inst, const char *name, int type, int cx, int cy, int flags) { return new_handle(); }
int DeleteObject(int obj) { return 1; }
int Ellipse(void) { return 1; }
int Rectangle(void) { return 1; }
int MoveToEx(void) { return 1; }
int LineTo(void) { return 1; }
int BitBlt(void) { return 1; }
int TextOutA(void) { return 1; }
unsigned GetPixel(void) { return 0; }
int TransparentBlt(void) { return 1; }
int AlphaBlend(void) { return 1; }
int FlashWindowEx(void *info) { return 1; }
int mciSendStringA(const char *cmd, char *ret, int len, int hwnd) { return 0; }

/* ---- kernel32 ---- */
void RtlMoveMemory(void *dst, const void *src, int len) { memmove(dst, src, len); }

/* ---- user32 PostMessage ---- */
static pthread_mutex_t x_lock = PTHREAD_MUTEX_INITIALIZER;
static Display *dpy;
static Atom post_atom;

int PostMessageA(int hwnd, int msg, int wparam, int lparam)
{
    XEvent ev;
    pthread_mutex_lock(&x_lock);
    if (!dpy && (dpy = XOpenDisplay(NULL)))
        post_atom = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
    if (!dpy) {
        pthread_mutex_unlock(&x_lock);
        return 0;
    }
    memset(&ev, 0, sizeof ev);
    ev.xclient.type = ClientMessage;
    ev.xclient.window = (Window)(unsigned)hwnd;
    ev.xclient.message_type = post_atom;
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = hwnd;
    ev.xclient.data.l[1] = msg;
    ev.xclient.data.l[2] = wparam;
    ev.xclient.data.l[3] = lparam;
    XSendEvent(dpy, ev.xclient.window, False, NoEventMask, &ev);
    XFlush(dpy);
    pthread_mutex_unlock(&x_lock);
    return 1;
}

/* ---- wsock32 ---- */
enum { FD_READ = 1, FD_ACCEPT = 8, FD_CONNECT = 16, FD_CLOSE = 32, MAXSOCK = 64 };

struct async_sock {
    int fd, hwnd, msg, events;
    int read_armed, accept_armed, close_sent;
    int connecting;          /* 1: waiting for the connect to finish, 2: result in connect_err */
    int connect_err;
};
static struct async_sock socks[MAXSOCK];
static pthread_mutex_t s_lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_t poller;
static int poller_started, poller_stop, wsa_users;

static int wsa_error(int err)
{
    switch (err) {
    case 0: return 0;
    case ECONNREFUSED: return 10061;
    case ETIMEDOUT: return 10060;
    case ENETUNREACH: return 10051;
    case EHOSTUNREACH: return 10065;
    case ECONNRESET: return 10054;
    default: return 10000 + err;
    }
}

static struct async_sock *find(int fd)
{
    for (int i = 0; i < MAXSOCK; i++)
        if (socks[i].fd == fd && socks[i].events)
            return &socks[i];
    return NULL;
}

struct post { int hwnd, msg, fd, lparam; };

static void queue(struct post *post, int *npost, const struct async_sock *s, int lparam)
{
    post[*npost] = (struct post){ s->hwnd, s->msg, s->fd, lparam };
    ++*npost;
}

static void *poll_loop(void *arg)
{
    for (;;) {
        struct pollfd pfd[MAXSOCK];
        int idx[MAXSOCK], n = 0;
        struct post post[MAXSOCK];
        int npost = 0;

        pthread_mutex_lock(&s_lock);
        if (poller_stop) {
            pthread_mutex_unlock(&s_lock);
            return NULL;
        }
        for (int i = 0; i < MAXSOCK; i++) {
            if (!socks[i].events)
                continue;
            pfd[n].fd = socks[i].fd;
            pfd[n].events = socks[i].connecting == 1 ? POLLOUT : POLLIN | POLLRDHUP;
            idx[n++] = i;
        }
        pthread_mutex_unlock(&s_lock);

        int ready = poll(pfd, n, 20);
        if (ready < 0)
            ready = 0;

        pthread_mutex_lock(&s_lock);
        for (int k = 0; k < n; k++) {
            struct async_sock *s = &socks[idx[k]];
            short re = pfd[k].revents;
            if (s->fd != pfd[k].fd || !s->events)
                continue;           /* closed or replaced meanwhile */
            if (s->connecting == 1 && re) {
                socklen_t len = sizeof s->connect_err;
                getsockopt(s->fd, SOL_SOCKET, SO_ERROR, &s->connect_err, &len);
                s->connecting = 2;
            }
            if (s->connecting == 2) {
                s->connecting = 0;
                if (s->events & FD_CONNECT)
                    queue(post, &npost, s, FD_CONNECT | wsa_error(s->connect_err) << 16);
                continue;
            }
            if (!(re & (POLLIN | POLLRDHUP | POLLHUP | POLLERR)))
                continue;
            if ((s->events & FD_ACCEPT) && s->accept_armed) {
                int listening = 0;
                socklen_t len = sizeof listening;
                getsockopt(s->fd, SOL_SOCKET, SO_ACCEPTCONN, &listening, &len);
                if (listening) {
                    s->accept_armed = 0;
                    queue(post, &npost, s, FD_ACCEPT);
                    continue;
                }
            }
            if (s->events & (FD_READ | FD_CLOSE)) {
                char c;
                int got = recv(s->fd, &c, 1, MSG_PEEK | MSG_DONTWAIT);
                int err = got < 0 ? errno : 0;
                if (got > 0 && (s->events & FD_READ) && s->read_armed) {
                    s->read_armed = 0;
                    queue(post, &npost, s, FD_READ);
                } else if ((got == 0 || err == ECONNRESET) && (s->events & FD_CLOSE) && !s->close_sent) {
                    s->close_sent = 1;
                    queue(post, &npost, s, FD_CLOSE | wsa_error(err) << 16);
                }
            }
        }
        pthread_mutex_unlock(&s_lock);

        for (int k = 0; k < npost; k++)
            PostMessageA(post[k].hwnd, post[k].msg, post[k].fd, post[k].lparam);
        if (ready > 0 && !npost)
            usleep(10000);          /* nothing new to tell: don't spin on a level that stays set */
    }
    return NULL;
}

int WSAStartup(int version, short *data)
{
    data[0] = data[1] = (short)version;
    pthread_mutex_lock(&s_lock);
    wsa_users++;
    pthread_mutex_unlock(&s_lock);
    return 0;
}

/* The last WSACleanup stops the event thread, so no thread runs in this library at exit. */
int WSACleanup(void)
{
    int stop;
    pthread_mutex_lock(&s_lock);
    stop = wsa_users > 0 && --wsa_users == 0 && poller_started;
    if (stop)
        poller_stop = 1, poller_started = 0;
    pthread_mutex_unlock(&s_lock);
    if (stop)
        pthread_join(poller, NULL);
    return 0;
}

int WSAAsyncSelect(int fd, int hwnd, int msg, int events)
{
    pthread_mutex_lock(&s_lock);
    struct async_sock *s = find(fd);
    for (int i = 0; !s && i < MAXSOCK; i++)
        if (!socks[i].events)
            s = &socks[i];
    if (!s) {
        pthread_mutex_unlock(&s_lock);
        return -1;
    }
    int connecting = s->fd == fd ? s->connecting : 0, err = s->connect_err;
    memset(s, 0, sizeof *s);
    s->fd = fd, s->hwnd = hwnd, s->msg = msg, s->events = events;
    s->read_armed = s->accept_armed = 1;
    s->connecting = connecting, s->connect_err = err;
    fcntl(fd, F_SETFL, fcntl(fd, F_GETFL) | O_NONBLOCK);
    if (!poller_started) {
        poller_stop = 0;
        poller_started = !pthread_create(&poller, NULL, poll_loop, NULL);
    }
    pthread_mutex_unlock(&s_lock);
    return 0;
}

int ws_connect(int fd, const struct sockaddr *addr, int len)
{
    int r = connect(fd, addr, len), err = r < 0 ? errno : 0;
    pthread_mutex_lock(&s_lock);
    struct async_sock *s = find(fd);
    if (s && err != EINPROGRESS) {
        s->connecting = 2, s->connect_err = err;
    } else if (s) {
        s->connecting = 1;
    }
    pthread_mutex_unlock(&s_lock);
    if (s) {
        errno = EWOULDBLOCK;
        return -1;              /* as WinSock: WSAEWOULDBLOCK, the outcome comes as FD_CONNECT */
    }
    errno = err;
    return r;
}

static void rearm(int fd, int accept_side)
{
    pthread_mutex_lock(&s_lock);
    struct async_sock *s = find(fd);
    if (s) {
        if (accept_side)
            s->accept_armed = 1;
        else
            s->read_armed = 1;
    }
    pthread_mutex_unlock(&s_lock);
}

int ws_recv(int fd, void *buf, int len, int flags)
{
    int r = recv(fd, buf, len, flags);
    rearm(fd, 0);
    return r;
}

int ws_accept(int fd, struct sockaddr *addr, int *len)
{
    socklen_t l = len ? *len : 0;
    int r = accept(fd, addr, len ? &l : NULL);
    if (len)
        *len = l;
    rearm(fd, 1);
    return r;
}

int closesocket(int fd)
{
    pthread_mutex_lock(&s_lock);
    struct async_sock *s = find(fd);
    if (s)
        memset(s, 0, sizeof *s);
    pthread_mutex_unlock(&s_lock);
    return close(fd);
}

/* Windows' 32-bit HOSTENT: the caller reads it and its lists through 32-bit pointers. */
int ws_gethostbyname(const char *name)
{
    static unsigned *mem;
    struct addrinfo hints = { .ai_family = AF_INET }, *res;
    if (getaddrinfo(name, NULL, &hints, &res) != 0)
        return 0;
    if (!mem)
        mem = mmap(NULL, 4096, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_32BIT, -1, 0);
    if (mem == MAP_FAILED)
        return mem = NULL, freeaddrinfo(res), 0;
    struct sockaddr_in *sin = (struct sockaddr_in *)res->ai_addr;
    memset(mem, 0, 64);
    strncpy((char *)(mem + 8), name, 255);
    mem[0] = (unsigned)(unsigned long)(mem + 8);   /* h_name */
    mem[1] = (unsigned)(unsigned long)(mem + 7);   /* h_aliases: an empty list */
    mem[2] = 2 | 4 << 16;                          /* h_addrtype AF_INET, h_length 4 */
    mem[3] = (unsigned)(unsigned long)(mem + 4);   /* h_addr_list: one address, then NULL */
    mem[4] = (unsigned)(unsigned long)(mem + 6);
    mem[6] = sin->sin_addr.s_addr;
    freeaddrinfo(res);
    return (int)(unsigned long)mem;
}
