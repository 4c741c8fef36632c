/* Stand-in for the Windows kernel32.dll under Mono on Linux (libkernel32.so in out/): only the
   functions that the licence client and the mailslot classes call (014 and 004 _______/API.vb,
   014 _______/Components.vb).

   A mailslot is a Unix datagram socket bound in Linux's abstract namespace under the address
   "\0mailslot\<name>", so it works between processes on this machine, keeps message boundaries and
   goes away with the process that made it, even when that process is killed. "\\.\mailslot\name",
   "\\*\mailslot\name" and any other server name all mean this machine; names are case-insensitive.
   CreateMailslot of a name already served fails (ERROR_ALREADY_EXISTS); CreateFile of a name that
   nobody serves fails (ERROR_FILE_NOT_FOUND). The reading handle moves waiting messages into its
   own queue, so GetMailslotInfo gives the exact next size and message count.

   Errors are Win32 codes left in errno, which Mono returns as the last Win32 error of a Declare.

   Built with gcc into out/ by stubs/pslicsrvr/pslicsrvr.vbproj (target BuildKernel32). A program
   sends "kernel32.dll" here with <dllmap dll="i:kernel32.dll" target="libkernel32.so"/> in its
   .exe.config (Mono's own config maps that name elsewhere); "kernel32" is found beside it as is. */
#define _GNU_SOURCE
#include <sys/socket.h>
#include <sys/un.h>
#include <sys/stat.h>
#include <poll.h>
#include <errno.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stddef.h>
#include <stdint.h>
#include <ctype.h>
#include <time.h>
#include <unistd.h>
#include <pthread.h>

#define EXPORT __attribute__((visibility("default")))
#define INVALID_HANDLE_VALUE ((intptr_t)-1)
#define MAILSLOT_NO_MESSAGE (-1)
#define MAILSLOT_WAIT_FOREVER (-1)
#define WRITE_TIMEOUT_SECONDS 10

#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_GEN_FAILURE 31
#define ERROR_INVALID_PARAMETER 87
#define ERROR_SEM_TIMEOUT 121
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_INVALID_NAME 123
#define ERROR_ALREADY_EXISTS 183

typedef struct message {
    struct message *next;
    int size;
    char data[];
} message;

typedef struct slot {
    int fd;
    int reader;
    int max_message_size;
    int read_timeout;
    int count;
    message *head, *tail;
    pthread_mutex_t lock;
} slot;

static int fail(int error)
{
    errno = error;
    return 0;
}

/* "\\server\mailslot\[path\]name" to the socket address "\0mailslot\[path\]name", in lower case. */
static int slot_address(const char *name, struct sockaddr_un *address, socklen_t *length)
{
    const char *p;
    size_t n, i;

    if (!name || strncmp(name, "\\\\", 2) || !(p = strchr(name + 2, '\\')) || strncasecmp(p, "\\mailslot\\", 10) || !p[10])
        return fail(ERROR_INVALID_NAME);
    p += 10;
    n = strlen(p);
    if (n + 10 > sizeof address->sun_path)
        return fail(ERROR_INVALID_NAME);
    memset(address, 0, sizeof *address);
    address->sun_family = AF_UNIX;
    memcpy(address->sun_path + 1, "mailslot\\", 9);
    for (i = 0; i < n; i++)
        address->sun_path[10 + i] = (char)tolower((unsigned char)p[i]);
    *length = (socklen_t)(offsetof(struct sockaddr_un, sun_path) + 10 + n);
    return 1;
}

static intptr_t open_slot(const char *name, int reader, int max_message_size, int read_timeout)
{
    struct sockaddr_un address;
    socklen_t length;
    int fd, size = 64 * 1024 * 1024;
    struct timeval timeout = { WRITE_TIMEOUT_SECONDS, 0 };
    slot *s;

    if (!slot_address(name, &address, &length))
        return INVALID_HANDLE_VALUE;
    fd = socket(AF_UNIX, SOCK_DGRAM | SOCK_CLOEXEC, 0);
    if (fd < 0)
        return fail(ERROR_GEN_FAILURE), INVALID_HANDLE_VALUE;
    if (reader ? bind(fd, (struct sockaddr *)&address, length) : connect(fd, (struct sockaddr *)&address, length)) {
        close(fd);
        return fail(reader ? ERROR_ALREADY_EXISTS : ERROR_FILE_NOT_FOUND), INVALID_HANDLE_VALUE;
    }
    if (!reader) {
        /* The largest message is the send buffer (capped by net.core.wmem_max); a reader that
           leaves its queue full makes a write fail after the timeout instead of hanging. */
        setsockopt(fd, SOL_SOCKET, SO_SNDBUF, &size, sizeof size);
        setsockopt(fd, SOL_SOCKET, SO_SNDTIMEO, &timeout, sizeof timeout);
    }
    s = calloc(1, sizeof *s);
    if (!s) {
        close(fd);
        return fail(ERROR_GEN_FAILURE), INVALID_HANDLE_VALUE;
    }
    s->fd = fd;
    s->reader = reader;
    s->max_message_size = max_message_size;
    s->read_timeout = read_timeout;
    pthread_mutex_init(&s->lock, NULL);
    return (intptr_t)s;
}

static slot *handle_slot(intptr_t handle)
{
    return handle == 0 || handle == INVALID_HANDLE_VALUE ? NULL : (slot *)handle;
}

/* Moves every message waiting on the socket into the handle's queue. Called with the lock held. */
static void take_waiting(slot *s)
{
    ssize_t size;
    message *m;

    while ((size = recv(s->fd, NULL, 0, MSG_PEEK | MSG_TRUNC | MSG_DONTWAIT)) >= 0) {
        m = malloc(sizeof *m + (size_t)size);
        if (!m)
            return;
        m->size = (int)recv(s->fd, m->data, (size_t)size, MSG_DONTWAIT);
        m->next = NULL;
        if (s->tail)
            s->tail->next = m;
        else
            s->head = m;
        s->tail = m;
        s->count++;
    }
}

EXPORT intptr_t CreateMailslot(const char *name, int max_message_size, int read_timeout, void *security)
{
    (void)security;
    return open_slot(name, 1, max_message_size, read_timeout);
}

/* Opens the writing end of a mailslot; other files are not stood in for. */
EXPORT intptr_t CreateFile(const char *name, int access, int share, void *security, int disposition, int flags, intptr_t template_file)
{
    (void)access, (void)share, (void)security, (void)disposition, (void)flags, (void)template_file;
    return open_slot(name, 0, 0, 0);
}

EXPORT int GetMailslotInfo(intptr_t handle, int *max_message_size, int *next_size, int *message_count, int *read_timeout)
{
    slot *s = handle_slot(handle);

    if (!s || !s->reader)
        return fail(ERROR_INVALID_HANDLE);
    pthread_mutex_lock(&s->lock);
    take_waiting(s);
    if (max_message_size)
        *max_message_size = s->max_message_size;
    if (next_size)
        *next_size = s->head ? s->head->size : MAILSLOT_NO_MESSAGE;
    if (message_count)
        *message_count = s->count;
    if (read_timeout)
        *read_timeout = s->read_timeout;
    pthread_mutex_unlock(&s->lock);
    return 1;
}

/* Reads the next whole message, waiting for one as long as the read timeout says. */
EXPORT int ReadFile(intptr_t handle, void *buffer, int size, int *read, void *overlapped)
{
    slot *s = handle_slot(handle);
    message *m;
    struct timespec now, end;
    struct pollfd p;
    int wait = 0;

    (void)overlapped;
    if (read)
        *read = 0;
    if (!s || !s->reader)
        return fail(ERROR_INVALID_HANDLE);
    clock_gettime(CLOCK_MONOTONIC, &end);
    end.tv_sec += s->read_timeout / 1000;
    end.tv_nsec += (long)(s->read_timeout % 1000) * 1000000L;
    for (;;) {
        pthread_mutex_lock(&s->lock);
        take_waiting(s);
        if ((m = s->head) != NULL)
            break;
        pthread_mutex_unlock(&s->lock);
        if (s->read_timeout != MAILSLOT_WAIT_FOREVER) {
            clock_gettime(CLOCK_MONOTONIC, &now);
            wait = (int)((end.tv_sec - now.tv_sec) * 1000 + (end.tv_nsec - now.tv_nsec) / 1000000L);
            if (wait <= 0)
                return fail(ERROR_SEM_TIMEOUT);
        }
        p.fd = s->fd;
        p.events = POLLIN;
        poll(&p, 1, s->read_timeout == MAILSLOT_WAIT_FOREVER ? -1 : wait);
    }
    if (m->size > size) {
        pthread_mutex_unlock(&s->lock);
        return fail(ERROR_INSUFFICIENT_BUFFER);
    }
    s->head = m->next;
    if (!s->head)
        s->tail = NULL;
    s->count--;
    pthread_mutex_unlock(&s->lock);
    memcpy(buffer, m->data, (size_t)m->size);
    if (read)
        *read = m->size;
    free(m);
    return 1;
}

/* Sends the buffer as one message. */
EXPORT int WriteFile(intptr_t handle, const void *buffer, int size, int *written, void *overlapped)
{
    slot *s = handle_slot(handle);
    ssize_t sent;

    (void)overlapped;
    if (written)
        *written = 0;
    if (!s || s->reader)
        return fail(ERROR_ACCESS_DENIED);
    while ((sent = send(s->fd, buffer, (size_t)size, MSG_NOSIGNAL)) < 0 && errno == EINTR)
        ;
    if (sent < 0)
        return fail(errno == EAGAIN ? ERROR_SEM_TIMEOUT : ERROR_GEN_FAILURE);
    if (written)
        *written = (int)sent;
    return 1;
}

EXPORT int CloseHandle(intptr_t handle)
{
    slot *s = handle_slot(handle);
    message *m;

    if (!s)
        return fail(ERROR_INVALID_HANDLE);
    close(s->fd);
    while ((m = s->head) != NULL) {
        s->head = m->next;
        free(m);
    }
    pthread_mutex_destroy(&s->lock);
    free(s);
    return 1;
}

/* Linux file systems keep no 8.3 names, so an existing path is its own short form, as on a Windows
   volume with short names turned off. */
EXPORT int GetShortPathNameA(const char *long_path, char *short_path, int size)
{
    struct stat st;
    size_t n;

    if (!long_path)
        return fail(ERROR_INVALID_PARAMETER);
    if (stat(long_path, &st))
        return fail(ERROR_FILE_NOT_FOUND);
    n = strlen(long_path);
    if (!short_path || size < 0 || (size_t)size <= n)
        return (int)n + 1;
    memcpy(short_path, long_path, n + 1);
    return (int)n;
}
