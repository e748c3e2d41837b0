/*
 * Stand-in for the Windows kernel32.dll, built as libkernel32.so for Mono on Linux.
 * It holds only the members that OBTARIX.IPC calls, and does their work between the
 * processes of this machine:
 *  - a named pipe "\\.\pipe\NAME" is a message-mode Unix socket (SOCK_SEQPACKET) in the
 *    abstract namespace; each message carries one leading byte, so that an empty message
 *    is told apart from a closed connection;
 *  - a named mapping, mutex, semaphore or event is a POSIX shared memory object. Each handle
 *    holds a shared flock on it: the object is made fresh when nobody holds it, and removed
 *    when its last handle is closed. Waits are futexes on the shared words.
 * Handles are small numbers of a table of this process, never 0 or -1, never reused.
 */
#define _GNU_SOURCE
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <linux/futex.h>
#include <stddef.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <sys/mman.h>
#include <sys/socket.h>
#include <sys/stat.h>
#include <sys/syscall.h>
#include <sys/un.h>
#include <time.h>
#include <unistd.h>

#define INVALID_HANDLE_VALUE ((intptr_t)-1)
#define WAIT_OBJECT_0 0
#define WAIT_TIMEOUT 0x102
#define WAIT_FAILED (-1)
#define MAX_HANDLES 65536

enum kind { PIPE = 1, MAPPING, MUTEX, SEMAPHORE, EVENT };

/* The shared words of a mutex (owner thread, recursion), a semaphore (count, maximum)
   or an event (pulse generation). */
struct sync { int32_t a, b; };

struct kobj {
    enum kind kind;
    volatile int closed;
    char name[256];
    int fd;                        /* shared memory object, or the pipe's owner socket */
    int listen_fd, conn_fd;        /* pipe: the listener while ConnectNamedPipe waits, the client */
    size_t size;                   /* mapping */
    struct sync *sync;             /* stays mapped after close, for a wait still running */
};

static struct kobj *table[MAX_HANDLES];
static int next_handle;
static pthread_mutex_t table_lock = PTHREAD_MUTEX_INITIALIZER;

struct view { void *addr; size_t len; struct view *next; };
static struct view *views;

static intptr_t add_handle(struct kobj *o)
{
    intptr_t h = INVALID_HANDLE_VALUE;
    pthread_mutex_lock(&table_lock);
    if (next_handle < MAX_HANDLES) {
        table[next_handle] = o;
        h = (intptr_t)(++next_handle) * 4;
    }
    pthread_mutex_unlock(&table_lock);
    return h;
}

/* The object of a handle, closed or not; NULL for a value that no handle has. */
static struct kobj *lookup(intptr_t h)
{
    return h > 0 && h % 4 == 0 && h / 4 <= MAX_HANDLES ? table[h / 4 - 1] : NULL;
}

static struct kobj *get_handle(intptr_t h, enum kind kind)
{
    struct kobj *o = lookup(h);
    return o && o->kind == kind && !o->closed ? o : NULL;
}

static struct kobj *new_obj(enum kind kind)
{
    struct kobj *o = calloc(1, sizeof *o);
    o->kind = kind;
    o->fd = o->listen_fd = o->conn_fd = -1;
    return o;
}

/* ---- named kernel objects ---- */

static int lock_namespace(void)
{
    int fd = shm_open("/k32.lock", O_RDWR | O_CREAT | O_CLOEXEC, 0666);
    if (fd >= 0) flock(fd, LOCK_EX);
    return fd;
}

static void unlock_namespace(int fd)
{
    if (fd >= 0) close(fd);
}

static void object_path(char *path, const char *name)
{
    char *p;
    snprintf(path, 256, "/k32.%s", name);
    for (p = path + 1; *p; p++)
        if (*p == '/') *p = '\\';
}

/* Opens the object NAME with a shared lock, made fresh (zeroed) when no handle holds it.
   Without create, an object that nobody holds does not exist. */
static struct kobj *open_named(enum kind kind, const char *name, size_t size, int create, int *fresh)
{
    char path[256];
    struct stat st;
    struct kobj *o;
    int lock, fd;

    if (!name) { errno = EINVAL; return NULL; }
    object_path(path, name);
    lock = lock_namespace();
    fd = shm_open(path, O_RDWR | O_CLOEXEC | (create ? O_CREAT : 0), 0666);
    *fresh = 0;
    if (fd >= 0 && flock(fd, LOCK_EX | LOCK_NB) == 0) {
        if (!create) {
            shm_unlink(path);
            close(fd);
            fd = -1;
            errno = ENOENT;
        } else {
            *fresh = 1;
            if (ftruncate(fd, 0) || ftruncate(fd, size)) { close(fd); fd = -1; }
        }
    } else if (fd >= 0 && fstat(fd, &st) == 0 && (size_t)st.st_size < size) {
        if (ftruncate(fd, size)) { close(fd); fd = -1; }
    }
    if (fd >= 0) flock(fd, LOCK_SH);
    unlock_namespace(lock);
    if (fd < 0) return NULL;

    o = new_obj(kind);
    o->fd = fd;
    o->size = size;
    snprintf(o->name, sizeof o->name, "%s", path);
    if (kind != MAPPING) {
        o->sync = mmap(NULL, sizeof(struct sync), PROT_READ | PROT_WRITE, MAP_SHARED, fd, 0);
        if (o->sync == MAP_FAILED) { close(fd); free(o); return NULL; }
    }
    return o;
}

static void close_named(struct kobj *o)
{
    int lock = lock_namespace();
    if (flock(o->fd, LOCK_EX | LOCK_NB) == 0) shm_unlink(o->name);
    close(o->fd);
    unlock_namespace(lock);
}

static intptr_t create_sync(enum kind kind, const char *name, int32_t a, int32_t b)
{
    int fresh;
    struct kobj *o = open_named(kind, name, sizeof(struct sync), 1, &fresh);
    if (!o) return 0;
    if (fresh) { o->sync->a = a; o->sync->b = b; }
    return add_handle(o);
}

static int futex(volatile int32_t *addr, int op, int32_t val, const struct timespec *ts)
{
    return syscall(SYS_futex, addr, op, val, ts, NULL, 0);
}

static long long now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000LL + ts.tv_nsec / 1000000;
}

/* ---- shared memory ---- */

intptr_t CreateFileMapping(intptr_t hFile, void *attributes, int protect, int sizeHigh, int sizeLow, const char *name)
{
    long page = sysconf(_SC_PAGESIZE);
    size_t size = ((size_t)(unsigned)sizeLow + page - 1) / page * page;
    int fresh;
    struct kobj *o;
    if (hFile != INVALID_HANDLE_VALUE || size == 0) { errno = EINVAL; return 0; }
    o = open_named(MAPPING, name, size, 1, &fresh);
    return o ? add_handle(o) : 0;
}

void *MapViewOfFile(intptr_t hMap, int access, int offsetHigh, int offsetLow, int bytes)
{
    struct kobj *o = get_handle(hMap, MAPPING);
    size_t len = bytes ? (size_t)(unsigned)bytes : o ? o->size : 0;
    struct view *v;
    void *addr;
    if (!o) return NULL;
    addr = mmap(NULL, len, PROT_READ | PROT_WRITE, MAP_SHARED, o->fd, (off_t)(unsigned)offsetLow);
    if (addr == MAP_FAILED) return NULL;
    v = malloc(sizeof *v);
    v->addr = addr;
    v->len = len;
    pthread_mutex_lock(&table_lock);
    v->next = views;
    views = v;
    pthread_mutex_unlock(&table_lock);
    return addr;
}

/* Unmaps only a view that MapViewOfFile gave; any other address fails. */
int UnmapViewOfFile(void *addr)
{
    struct view **p, *v = NULL;
    pthread_mutex_lock(&table_lock);
    for (p = &views; *p; p = &(*p)->next)
        if ((*p)->addr == addr) { v = *p; *p = v->next; break; }
    pthread_mutex_unlock(&table_lock);
    if (!v) { errno = EINVAL; return 0; }
    munmap(v->addr, v->len);
    free(v);
    return 1;
}

void RtlMoveMemory(void *destination, const void *source, int length)
{
    memmove(destination, source, (size_t)(unsigned)length);
}

void Sleep(int milliseconds)
{
    usleep((useconds_t)(unsigned)milliseconds * 1000);
}

/* ---- mutex, semaphore, event ---- */

intptr_t CreateMutexA(void *attributes, int initialOwner, const char *name)
{
    int32_t tid = (int32_t)syscall(SYS_gettid);
    return create_sync(MUTEX, name, initialOwner ? tid : 0, initialOwner ? 1 : 0);
}

int ReleaseMutex(intptr_t hMutex)
{
    struct kobj *o = get_handle(hMutex, MUTEX);
    if (!o || o->sync->a != (int32_t)syscall(SYS_gettid)) { errno = EPERM; return 0; }
    if (--o->sync->b == 0) {
        __atomic_store_n(&o->sync->a, 0, __ATOMIC_SEQ_CST);
        futex(&o->sync->a, FUTEX_WAKE, INT_MAX, NULL);
    }
    return 1;
}

intptr_t CreateSemaphoreA(void *attributes, int initialCount, int maximumCount, const char *name)
{
    if (initialCount < 0 || maximumCount < 1 || initialCount > maximumCount) { errno = EINVAL; return 0; }
    return create_sync(SEMAPHORE, name, initialCount, maximumCount);
}

intptr_t OpenSemaphoreA(int access, int inheritHandle, const char *name)
{
    int fresh;
    struct kobj *o = open_named(SEMAPHORE, name, sizeof(struct sync), 0, &fresh);
    return o ? add_handle(o) : 0;
}

int ReleaseSemaphore(intptr_t hSemaphore, int releaseCount, int *previousCount)
{
    struct kobj *o = get_handle(hSemaphore, SEMAPHORE);
    int32_t count;
    if (!o || releaseCount < 1) { errno = EINVAL; return 0; }
    do {
        count = __atomic_load_n(&o->sync->a, __ATOMIC_SEQ_CST);
        if (count + releaseCount > o->sync->b) { errno = EOVERFLOW; return 0; }
    } while (!__atomic_compare_exchange_n(&o->sync->a, &count, count + releaseCount, 0,
                                          __ATOMIC_SEQ_CST, __ATOMIC_SEQ_CST));
    if (previousCount) *previousCount = count;
    futex(&o->sync->a, FUTEX_WAKE, INT_MAX, NULL);
    return 1;
}

intptr_t CreateEvent(void *attributes, int manualReset, int initialState, const char *name)
{
    return create_sync(EVENT, name, 0, 0);
}

/* Wakes the threads that wait on the event now, in every process: they see the generation move. */
intptr_t PulseEvent(intptr_t hEvent)
{
    struct kobj *o = get_handle(hEvent, EVENT);
    if (!o) return 0;
    __atomic_add_fetch(&o->sync->a, 1, __ATOMIC_SEQ_CST);
    futex(&o->sync->a, FUTEX_WAKE, INT_MAX, NULL);
    return 1;
}

/* Takes a mutex (again, by the thread that owns it) or a semaphore count, or waits for a
   pulse of an event. A handle closed while it waits ends the wait with WAIT_FAILED. */
int WaitForSingleObject(intptr_t handle, int milliseconds)
{
    struct kobj *o = lookup(handle);
    int32_t tid = (int32_t)syscall(SYS_gettid), seen, start = 0;
    long long deadline = now_ms() + (unsigned)milliseconds;

    if (!o || !o->sync || o->closed) return WAIT_FAILED;
    if (o->kind == EVENT) start = __atomic_load_n(&o->sync->a, __ATOMIC_SEQ_CST);
    for (;;) {
        long long left = milliseconds == -1 ? 100 : deadline - now_ms();
        struct timespec ts;
        seen = __atomic_load_n(&o->sync->a, __ATOMIC_SEQ_CST);
        if (o->kind == MUTEX) {
            if (seen == tid) { o->sync->b++; return WAIT_OBJECT_0; }
            if (seen == 0 && __atomic_compare_exchange_n(&o->sync->a, &seen, tid, 0,
                                                         __ATOMIC_SEQ_CST, __ATOMIC_SEQ_CST)) {
                o->sync->b = 1;
                return WAIT_OBJECT_0;
            }
        } else if (o->kind == SEMAPHORE) {
            if (seen > 0 && __atomic_compare_exchange_n(&o->sync->a, &seen, seen - 1, 0,
                                                        __ATOMIC_SEQ_CST, __ATOMIC_SEQ_CST))
                return WAIT_OBJECT_0;
            if (seen > 0) continue;
        } else if (seen != start) {
            return WAIT_OBJECT_0;
        }
        if (o->closed) return WAIT_FAILED;
        if (left <= 0) return WAIT_TIMEOUT;
        if (left > 100) left = 100;    /* looks at o->closed now and then */
        ts.tv_sec = left / 1000;
        ts.tv_nsec = left % 1000 * 1000000;
        futex(&o->sync->a, FUTEX_WAIT, seen, &ts);
    }
}

/* ---- named pipes ---- */

/* The abstract socket address of a pipe; pipe names do not heed case. */
static socklen_t pipe_address(struct sockaddr_un *addr, const char *prefix, const char *name)
{
    int n, i;
    memset(addr, 0, sizeof *addr);
    addr->sun_family = AF_UNIX;
    n = snprintf(addr->sun_path + 1, sizeof addr->sun_path - 1, "%s%s", prefix, name ? name : "");
    if (!name || n >= (int)sizeof addr->sun_path - 1) { errno = ENAMETOOLONG; return 0; }
    for (i = 1; i <= n; i++)
        if (addr->sun_path[i] >= 'A' && addr->sun_path[i] <= 'Z') addr->sun_path[i] += 'a' - 'A';
    return offsetof(struct sockaddr_un, sun_path) + 1 + n;
}

static int send_message(int fd, const void *buffer, int length)
{
    char tag = 'M';
    struct iovec iov[2] = { { &tag, 1 }, { (void *)buffer, length > 0 ? (size_t)length : 0 } };
    struct msghdr msg = { .msg_iov = iov, .msg_iovlen = 2 };
    ssize_t n;
    do n = sendmsg(fd, &msg, MSG_NOSIGNAL); while (n < 0 && errno == EINTR);
    return n == (ssize_t)(1 + iov[1].iov_len);
}

/* The length of the message read, or -1 when the connection is closed or broken, or when
   the message does not fit the buffer (its rest is lost, as Windows' ERROR_MORE_DATA). */
static int receive_message(int fd, void *buffer, int length)
{
    char tag;
    struct iovec iov[2] = { { &tag, 1 }, { buffer, length > 0 ? (size_t)length : 0 } };
    struct msghdr msg = { .msg_iov = iov, .msg_iovlen = 2 };
    ssize_t n;
    do n = recvmsg(fd, &msg, 0); while (n < 0 && errno == EINTR);
    if (n >= 1 && (msg.msg_flags & MSG_TRUNC)) { errno = EMSGSIZE; return -1; }
    return n >= 1 ? (int)n - 1 : -1;
}

static void set_timeout(int fd, int milliseconds)
{
    struct timeval tv = { milliseconds / 1000, milliseconds % 1000 * 1000 };
    if (milliseconds <= 0) return;
    setsockopt(fd, SOL_SOCKET, SO_RCVTIMEO, &tv, sizeof tv);
    setsockopt(fd, SOL_SOCKET, SO_SNDTIMEO, &tv, sizeof tv);
}

/* The server end. Its owner socket keeps the name for this process while the handle lives. */
intptr_t CreateNamedPipe(const char *name, int openMode, int pipeMode, int maxInstances,
                         int outBufferSize, int inBufferSize, int defaultTimeout, void *attributes)
{
    struct sockaddr_un addr;
    socklen_t len = pipe_address(&addr, "k32pipe-owner:", name);
    struct kobj *o;
    int fd;
    if (!len) return INVALID_HANDLE_VALUE;
    fd = socket(AF_UNIX, SOCK_SEQPACKET | SOCK_CLOEXEC, 0);
    if (fd < 0) return INVALID_HANDLE_VALUE;
    if (bind(fd, (struct sockaddr *)&addr, len) < 0) { close(fd); return INVALID_HANDLE_VALUE; }
    o = new_obj(PIPE);
    o->fd = fd;
    snprintf(o->name, sizeof o->name, "%s", name);
    return add_handle(o);
}

/* Listens until one client connects; its message may come later. */
int ConnectNamedPipe(intptr_t hPipe, int overlapped)
{
    struct kobj *o = get_handle(hPipe, PIPE);
    struct sockaddr_un addr;
    socklen_t len;
    int listener, conn;
    if (!o || o->conn_fd >= 0) { errno = EBUSY; return 0; }
    len = pipe_address(&addr, "k32pipe:", o->name);
    listener = socket(AF_UNIX, SOCK_SEQPACKET | SOCK_CLOEXEC, 0);
    if (listener < 0) return 0;
    if (bind(listener, (struct sockaddr *)&addr, len) < 0 || listen(listener, 8) < 0) {
        close(listener);
        return 0;
    }
    pthread_mutex_lock(&table_lock);
    if (o->closed) { pthread_mutex_unlock(&table_lock); close(listener); return 0; }
    o->listen_fd = listener;
    pthread_mutex_unlock(&table_lock);

    do conn = accept4(listener, NULL, NULL, SOCK_CLOEXEC); while (conn < 0 && errno == EINTR && !o->closed);

    pthread_mutex_lock(&table_lock);
    o->listen_fd = -1;
    close(listener);
    if (conn >= 0 && o->closed) { close(conn); conn = -1; }
    o->conn_fd = conn;
    pthread_mutex_unlock(&table_lock);
    return conn >= 0;
}

int DisconnectNamedPipe(intptr_t hPipe)
{
    struct kobj *o = get_handle(hPipe, PIPE);
    if (!o) return 0;
    pthread_mutex_lock(&table_lock);
    if (o->conn_fd >= 0) close(o->conn_fd);
    o->conn_fd = -1;
    pthread_mutex_unlock(&table_lock);
    return 1;
}

/* The size of the message waiting, without taking it. */
int PeekNamedPipe(intptr_t hPipe, void *buffer, int bufferSize, int *bytesRead, int *totalBytesAvail, int *bytesLeftThisMessage)
{
    struct kobj *o = get_handle(hPipe, PIPE);
    char tag;
    ssize_t n;
    int size = 0;
    if (!o || o->conn_fd < 0) { errno = EPIPE; return 0; }
    n = recv(o->conn_fd, &tag, 1, MSG_PEEK | MSG_TRUNC | MSG_DONTWAIT);
    if (n == 0 || (n < 0 && errno != EAGAIN)) return 0;
    if (n > 0) size = (int)n - 1;
    if (bytesRead) *bytesRead = 0;
    if (totalBytesAvail) *totalBytesAvail = size;
    if (bytesLeftThisMessage) *bytesLeftThisMessage = size;
    return 1;
}

int ReadFile(intptr_t hFile, void *buffer, int bytesToRead, int *bytesRead, int overlapped)
{
    struct kobj *o = get_handle(hFile, PIPE);
    int n = o && o->conn_fd >= 0 ? receive_message(o->conn_fd, buffer, bytesToRead) : -1;
    if (bytesRead) *bytesRead = n > 0 ? n : 0;
    return n >= 0;
}

int WriteFile(intptr_t hFile, const void *buffer, int bytesToWrite, int *bytesWritten, int overlapped)
{
    struct kobj *o = get_handle(hFile, PIPE);
    int ok = o && o->conn_fd >= 0 && send_message(o->conn_fd, buffer, bytesToWrite);
    if (bytesWritten) *bytesWritten = ok ? bytesToWrite : 0;
    return ok;
}

int FlushFileBuffers(intptr_t hFile)
{
    return get_handle(hFile, PIPE) != NULL;
}

/* Connects, writes one message, reads the one reply and closes, within the timeout. */
int CallNamedPipe(const char *name, const void *inBuffer, int inBufferSize, void *outBuffer,
                  int outBufferSize, int *bytesRead, int timeout)
{
    struct sockaddr_un addr;
    socklen_t len = pipe_address(&addr, "k32pipe:", name);
    int fd, n = -1;
    if (bytesRead) *bytesRead = 0;
    if (!len) return 0;
    fd = socket(AF_UNIX, SOCK_SEQPACKET | SOCK_CLOEXEC, 0);
    if (fd < 0) return 0;
    set_timeout(fd, timeout);
    if (connect(fd, (struct sockaddr *)&addr, len) == 0 && send_message(fd, inBuffer, inBufferSize))
        n = receive_message(fd, outBuffer, outBufferSize);
    close(fd);
    if (n < 0) return 0;
    if (bytesRead) *bytesRead = n;
    return 1;
}

/* Whether a server end listens on the name now, read from the kernel's socket list. */
static int pipe_listening(const char *name)
{
    struct sockaddr_un addr;
    socklen_t len = pipe_address(&addr, "k32pipe:", name);
    char line[512], *path;
    unsigned flags;
    int found = 0;
    FILE *f;
    if (!len || !(f = fopen("/proc/net/unix", "r"))) return 0;
    addr.sun_path[0] = '@';
    while (!found && fgets(line, sizeof line, f)) {
        path = strchr(line, '@');
        if (path && sscanf(line, "%*s %*s %*s %x", &flags) == 1 && (flags & 0x10000) &&
            strncmp(path, addr.sun_path, len - offsetof(struct sockaddr_un, sun_path)) == 0 &&
            (path[len - offsetof(struct sockaddr_un, sun_path)] == '\n'))
            found = 1;
    }
    fclose(f);
    return found;
}

/* Waits until the name is served, without connecting to it. */
int WaitNamedPipe(const char *name, int timeout)
{
    long long deadline = now_ms() + (timeout > 0 ? timeout : 0);
    for (;;) {
        if (pipe_listening(name)) return 1;
        if (timeout != -1 && now_ms() >= deadline) { errno = ETIMEDOUT; return 0; }
        usleep(10000);
    }
}

/* ---- handles, memory ---- */

int CloseHandle(intptr_t handle)
{
    struct kobj *o = lookup(handle);
    pthread_mutex_lock(&table_lock);
    if (!o || o->closed) { pthread_mutex_unlock(&table_lock); errno = EBADF; return 0; }
    o->closed = 1;
    if (o->kind == PIPE) {
        if (o->listen_fd >= 0) shutdown(o->listen_fd, SHUT_RDWR);
        if (o->conn_fd >= 0) close(o->conn_fd);
        o->conn_fd = -1;
        close(o->fd);
    }
    pthread_mutex_unlock(&table_lock);
    if (o->kind != PIPE) close_named(o);
    return 1;
}

void *LocalFree(void *memory)
{
    free(memory);
    return NULL;
}
