/*
 * Stand-in for the Windows DLL functions that RSSSubscribe and RSSAggregator call through
 * Declare/DllImport (kernel32, wininet, winmm, user32 and msvcrt's _controlfp). Windows DLLs
 * can't be had under Mono; each program's App.config maps those DLL names to this library with
 * <dllmap>. Only the called functions are here, with the argument types the callers declare.
 *
 * Named pipes: a pipe "\\.\pipe\NAME" is a Unix domain socket (SOCK_SEQPACKET, so each write is
 * one message) named NAME in one folder, $WINAPI_PIPE_DIR or else ~/.winapi-pipes.
 * ShowWindow and SetWindowPos act on the Windows Forms window behind the handle through Mono's
 * embedding API (the running mono exports it): Control.FromHandle(hwnd), then Visible or
 * Form.TopMost.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fenv.h>
#include <ifaddrs.h>
#include <net/if.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/socket.h>
#include <sys/stat.h>
#include <sys/un.h>
#include <time.h>
#include <unistd.h>

/* ---------- kernel32: named pipes ---------- */

#define MAX_PIPES 64
#define HANDLE_BASE 0x100

static struct pipe { int used, lfd, cfd; ino_t ino; char path[sizeof(((struct sockaddr_un *)0)->sun_path)]; } pipes[MAX_PIPES];
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

/* The socket address for "\\.\pipe\NAME"; 0 when the name doesn't fit. A server makes the folder. */
static int pipe_address(const char *name, struct sockaddr_un *sa, int server)
{
    const char *dir = getenv("WINAPI_PIPE_DIR"), *home = getenv("HOME"), *base = strrchr(name, '\\');
    char folder[sizeof sa->sun_path];
    if (dir && *dir) snprintf(folder, sizeof folder, "%s", dir);
    else snprintf(folder, sizeof folder, "%s/.winapi-pipes", home && *home ? home : "/tmp");
    base = base ? base + 1 : name;
    memset(sa, 0, sizeof *sa);
    sa->sun_family = AF_UNIX;
    if (server) mkdir(folder, 0700);
    return snprintf(sa->sun_path, sizeof sa->sun_path, "%s/%s", folder, base) < (int)sizeof sa->sun_path;
}

static struct pipe *get_pipe(int h)
{
    h -= HANDLE_BASE;
    return h >= 0 && h < MAX_PIPES && pipes[h].used ? &pipes[h] : NULL;
}

static long long now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000LL + ts.tv_nsec / 1000000;
}

/* Waits up to ms (-1: no limit) for fd to become ready; signals don't stretch the wait. */
static int wait_fd(int fd, short events, int ms)
{
    long long end = now_ms() + ms;
    struct pollfd p = { fd, events, 0 };
    int r;
    do {
        long long left = end - now_ms();
        r = poll(&p, 1, ms < 0 ? -1 : left > 0 ? (int)left : 0);
    } while (r < 0 && errno == EINTR);
    return r > 0;
}

int CreateNamedPipeA(const char *name, int openMode, int pipeMode, int maxInstances, int outSize,
                     int inSize, int defaultTimeOut, void *security)
{
    struct sockaddr_un sa;
    struct stat st;
    int fd, i;
    if (!pipe_address(name, &sa, 1) || (fd = socket(AF_UNIX, SOCK_SEQPACKET | SOCK_CLOEXEC, 0)) < 0) return -1;
    unlink(sa.sun_path);
    if (bind(fd, (struct sockaddr *)&sa, sizeof sa) < 0 || listen(fd, maxInstances > 0 ? maxInstances : 10) < 0
        || stat(sa.sun_path, &st) < 0) {
        close(fd);
        return -1;
    }
    pthread_mutex_lock(&lock);
    for (i = 0; i < MAX_PIPES && pipes[i].used; i++) ;
    if (i < MAX_PIPES) {
        pipes[i] = (struct pipe){ 1, fd, -1, st.st_ino, "" };
        strcpy(pipes[i].path, sa.sun_path);
    }
    pthread_mutex_unlock(&lock);
    if (i == MAX_PIPES) { close(fd); unlink(sa.sun_path); return -1; }
    return HANDLE_BASE + i;
}

/* Waits for a client, as the server's thread does between requests. Mono waits at its exit for
 * every thread to come back from native code, so the wait ends, failing, once Mono shuts down. */
int ConnectNamedPipe(int h, int overlapped)
{
    int (*shutting_down)(void) = (int (*)(void))dlsym(RTLD_DEFAULT, "mono_runtime_is_shutting_down");
    struct pipe *p = get_pipe(h);
    int fd, r;
    struct pollfd w;
    if (!p) return 0;
    if (p->cfd >= 0) return 1;
    w.fd = p->lfd; w.events = POLLIN; w.revents = 0;
    /* A signal ends a wait too (Mono sends them often while it stops threads at exit), so the
     * check is not starved by waits begun again. */
    while ((r = poll(&w, 1, 200)) <= 0)
        if ((r < 0 && errno != EINTR) || (shutting_down && shutting_down())) return 0;
    while ((fd = accept4(p->lfd, NULL, NULL, SOCK_CLOEXEC)) < 0 && errno == EINTR) ;
    if (fd < 0) return 0;
    p->cfd = fd;
    return 1;
}

int DisconnectNamedPipe(int h)
{
    struct pipe *p = get_pipe(h);
    if (!p || p->cfd < 0) return 0;
    close(p->cfd);
    p->cfd = -1;
    return 1;
}

int ReadFile(int h, unsigned char *buffer, int count, int *read, int overlapped)
{
    struct pipe *p = get_pipe(h);
    ssize_t r = -1;
    if (p && p->cfd >= 0)
        while ((r = recv(p->cfd, buffer, count, 0)) < 0 && errno == EINTR) ;
    if (read) *read = r > 0 ? (int)r : 0;
    return r > 0 || (r == 0 && count == 0);
}

int WriteFile(int h, const unsigned char *buffer, int count, int *written, int overlapped)
{
    struct pipe *p = get_pipe(h);
    ssize_t r = -1;
    if (p && p->cfd >= 0)
        while ((r = send(p->cfd, buffer, count, MSG_NOSIGNAL)) < 0 && errno == EINTR) ;
    if (written) *written = r > 0 ? (int)r : 0;
    return r >= 0;
}

/* A message is in the client's queue once send returns, so there is nothing to wait for. */
int FlushFileBuffers(int h)
{
    return get_pipe(h) != NULL;
}

int CloseHandle(int h)
{
    struct pipe *p = get_pipe(h);
    struct stat st;
    if (!p) return 0;
    if (p->cfd >= 0) close(p->cfd);
    close(p->lfd);
    if (stat(p->path, &st) == 0 && st.st_ino == p->ino) unlink(p->path);
    pthread_mutex_lock(&lock);
    p->used = 0;
    pthread_mutex_unlock(&lock);
    return 1;
}

/* Connects, writes one message, reads the reply and closes. Fails at once when no server has
 * the pipe, and when no reply comes within the timeout (NMPWAIT_WAIT_FOREVER = -1 waits). */
int CallNamedPipeA(const char *name, const unsigned char *in, int inSize, unsigned char *out, int outSize,
                   int *read, int timeOut)
{
    struct sockaddr_un sa;
    ssize_t r = -1;
    int fd, ok;
    if (read) *read = 0;
    if (timeOut == 0) timeOut = 50;
    if (!pipe_address(name, &sa, 0) || (fd = socket(AF_UNIX, SOCK_SEQPACKET | SOCK_CLOEXEC, 0)) < 0) return 0;
    while ((ok = connect(fd, (struct sockaddr *)&sa, sizeof sa)) < 0 && errno == EINTR) ;
    if (ok == 0 && send(fd, in, inSize, MSG_NOSIGNAL) >= 0 && wait_fd(fd, POLLIN, timeOut))
        while ((r = recv(fd, out, outSize, 0)) < 0 && errno == EINTR) ;
    close(fd);
    if (r <= 0) return 0;
    if (read) *read = (int)r;
    return 1;
}

/* ---------- wininet ---------- */

#define INTERNET_CONNECTION_LAN 0x02

/* TRUE with the LAN flag while a network interface is up and running. The loopback counts: the
 * feeds here are served on this machine. */
int InternetGetConnectedState(int *flags, int reserved)
{
    struct ifaddrs *list, *a;
    int up = 0;
    if (getifaddrs(&list) == 0) {
        for (a = list; a; a = a->ifa_next)
            if ((a->ifa_flags & (IFF_UP | IFF_RUNNING)) == (IFF_UP | IFF_RUNNING)) up = 1;
        freeifaddrs(list);
    }
    if (flags) *flags = up ? INTERNET_CONNECTION_LAN : 0;
    return up;
}

/* ---------- msvcrt ---------- */

/* _EM_* mask bits of the control word and the exceptions they mask; a set bit is a masked
 * exception. _EM_DENORMAL (0x80000) has no counterpart here and always reads as masked. */
static const struct { int em, fe; } em_bits[] = {
    { 0x10, FE_INVALID }, { 0x08, FE_DIVBYZERO }, { 0x04, FE_OVERFLOW }, { 0x02, FE_UNDERFLOW }, { 0x01, FE_INEXACT }
};

unsigned int _controlfp(unsigned int newValue, unsigned int mask)
{
    unsigned int word = 0x80000, i;
    for (i = 0; i < sizeof em_bits / sizeof *em_bits; i++)
        if (mask & em_bits[i].em) {
            if (newValue & em_bits[i].em) fedisableexcept(em_bits[i].fe);
            else feenableexcept(em_bits[i].fe);
        }
    for (i = 0; i < sizeof em_bits / sizeof *em_bits; i++)
        if (!(fegetexcept() & em_bits[i].fe)) word |= em_bits[i].em;
    return word;
}

/* ---------- winmm ---------- */

#define SND_FILENAME 0x20000

/* There is no sound device: TRUE where the sound file exists. */
int PlaySound(const char *name, int module, int flags)
{
    char path[4096], *c;
    if (!name || !(flags & SND_FILENAME) || snprintf(path, sizeof path, "%s", name) >= (int)sizeof path) return 0;
    for (c = path; *c; c++) if (*c == '\\') *c = '/';
    return access(path, R_OK) == 0;
}

/* ---------- user32: windows through Mono's embedding API ---------- */

typedef void *(*fn_image_loaded)(const char *);
typedef void *(*fn_class_from_name)(void *, const char *, const char *);
typedef void *(*fn_method_from_name)(void *, const char *, int);
typedef void *(*fn_virtual_method)(void *, void *);
typedef void *(*fn_isinst)(void *, void *);
typedef void *(*fn_invoke)(void *, void *, void **, void **);

/* Calls SETTER (a property setter of CLASS, e.g. Control.set_Visible) with VALUE on the control
 * whose window handle is HWND. Returns 0 when the handle is no such control of this process. */
static int set_on_control(void *hwnd, const char *class, const char *setter, unsigned char value)
{
    fn_image_loaded image_loaded = (fn_image_loaded)dlsym(RTLD_DEFAULT, "mono_image_loaded");
    fn_class_from_name class_from_name = (fn_class_from_name)dlsym(RTLD_DEFAULT, "mono_class_from_name");
    fn_method_from_name method_from_name = (fn_method_from_name)dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
    fn_virtual_method virtual_method = (fn_virtual_method)dlsym(RTLD_DEFAULT, "mono_object_get_virtual_method");
    fn_isinst isinst = (fn_isinst)dlsym(RTLD_DEFAULT, "mono_object_isinst");
    fn_invoke invoke = (fn_invoke)dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
    void *image, *control_class, *klass, *from_handle, *method, *control, *exc = NULL, *args[1];
    if (!image_loaded || !class_from_name || !method_from_name || !virtual_method || !isinst || !invoke
        || !(image = image_loaded("System.Windows.Forms"))
        || !(control_class = class_from_name(image, "System.Windows.Forms", "Control"))
        || !(klass = class_from_name(image, "System.Windows.Forms", class))
        || !(from_handle = method_from_name(control_class, "FromHandle", 1))
        || !(method = method_from_name(klass, setter, 1)))
        return 0;
    args[0] = &hwnd;
    control = invoke(from_handle, NULL, args, &exc);
    if (exc || !control || !isinst(control, klass)) return 0;
    args[0] = &value;
    invoke(virtual_method(control, method), control, args, &exc);
    return exc == NULL;
}

#define SW_HIDE 0
#define HWND_TOPMOST (-1)
#define HWND_NOTOPMOST (-2)

int ShowWindow(void *hwnd, int cmdShow)
{
    return set_on_control(hwnd, "Control", "set_Visible", cmdShow != SW_HIDE);
}

/* Only the z-order is acted on: HWND_TOPMOST and HWND_NOTOPMOST set Form.TopMost. */
int SetWindowPos(void *hwnd, int insertAfter, int x, int y, int cx, int cy, int flags)
{
    if (insertAfter != HWND_TOPMOST && insertAfter != HWND_NOTOPMOST) return 1;
    return set_on_control(hwnd, "Form", "set_TopMost", insertAfter == HWND_TOPMOST);
}

/* ---------- user32: mouse hook and keys (no such device here) ---------- */

int SetWindowsHookEx(int idHook, void *hookProc, void *module, int threadId)
{
    return 1;
}

int UnhookWindowsHookEx(int hook)
{
    return 1;
}

int CallNextHookEx(int hook, int code, int wParam, void *lParam)
{
    return 0;
}

int GetAsyncKeyState(int key)
{
    return 0;
}

/* ---------- user32: idle time and desktops ---------- */

struct last_input_info { int cbSize, dwTime; };

/* The user counts as active now (dwTime is the tick count, as Environment.TickCount reads it). */
struct last_input_info GetLastInputInfo(struct last_input_info *info)
{
    if (info) info->dwTime = (int)(uint32_t)now_ms();
    return info ? *info : (struct last_input_info){ 0, 0 };
}

/* One desktop, "Default", which is both the thread's and the input desktop. */
#define DESKTOP_HANDLE 0x200
#define UOI_NAME 2

int GetThreadDesktop(int threadId)
{
    return DESKTOP_HANDLE;
}

int OpenInputDesktop(int flags, int inherit, int access)
{
    return DESKTOP_HANDLE;
}

int GetUserObjectInformationA(int h, int index, unsigned char *info, int length, int *needed)
{
    static const char name[] = "Default";
    if (needed) *needed = sizeof name;
    if (h != DESKTOP_HANDLE || index != UOI_NAME || length < (int)sizeof name || !info) return 0;
    memcpy(info, name, sizeof name);
    return 1;
}

int CloseDesktop(int h)
{
    return h == DESKTOP_HANDLE;
}
