/*
 * Stand-in for the Windows library kernel32.dll under Mono (not the Windows library): Mono reaches
 * it through the <dllmap> in Brivelin.PrilaZo.dll.config, where 022's Kernel32Api declares the
 * calls. It holds the named-pipe calls of 022's ManagedPipe (the main program's listener for
 * files another program hands over, 025's preview its sender). A Windows named pipe becomes a FIFO
 * in the file system (the pipe name as a path, relative to the folder the programs start in).
 * ManagedPipe wraps the handles in FileStreams, and Mono's FileStream takes only handles its own
 * file layer made, so the FIFO is opened through Mono's File.Open (the embedding API), and the
 * stream leaves its handle to ManagedPipe, which alone closes it. The server
 * end is opened for reading and writing, so it opens at once and reads wait for the next client's
 * line, as ConnectNamedPipe waits for the next client. RtlMoveMemory copies memory. A critical section (025's render lock) is a
 * recursive mutex, kept behind the structure's first field. Calls not
 * here fail as before
 * (EntryPointNotFoundException).
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <pthread.h>
#include <stdlib.h>
#include <stdint.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/types.h>

typedef void *(*get_corlib_fn)(void);
typedef void *(*class_from_name_fn)(void *image, const char *ns, const char *name);
typedef void *(*method_from_name_fn)(void *klass, const char *name, int params);
typedef void *(*domain_get_fn)(void);
typedef void *(*string_new_fn)(void *domain, const char *text);
typedef void *(*runtime_invoke_fn)(void *method, void *obj, void **params, void **exc);
typedef void *(*object_unbox_fn)(void *obj);

#define INVALID_HANDLE ((intptr_t)-1)
#define ERROR_FILE_NOT_FOUND 2

/* File.Open(path, mode, access, share) through Mono; the stream's handle, or -1. */
static intptr_t mono_open(const char *path, int mode, int access, int share)
{
	get_corlib_fn get_corlib = (get_corlib_fn)dlsym(RTLD_DEFAULT, "mono_get_corlib");
	class_from_name_fn class_from_name = (class_from_name_fn)dlsym(RTLD_DEFAULT, "mono_class_from_name");
	method_from_name_fn method_from_name = (method_from_name_fn)dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
	domain_get_fn domain_get = (domain_get_fn)dlsym(RTLD_DEFAULT, "mono_domain_get");
	string_new_fn string_new = (string_new_fn)dlsym(RTLD_DEFAULT, "mono_string_new");
	runtime_invoke_fn runtime_invoke = (runtime_invoke_fn)dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
	object_unbox_fn object_unbox = (object_unbox_fn)dlsym(RTLD_DEFAULT, "mono_object_unbox");
	if (!get_corlib || !class_from_name || !method_from_name || !domain_get || !string_new ||
	    !runtime_invoke || !object_unbox)
		return INVALID_HANDLE;

	void *corlib = get_corlib();
	void *file_class = class_from_name(corlib, "System.IO", "File");
	void *stream_class = class_from_name(corlib, "System.IO", "FileStream");
	if (!file_class || !stream_class)
		return INVALID_HANDLE;
	void *open = method_from_name(file_class, "Open", 4);
	void *get_handle = method_from_name(stream_class, "get_Handle", 0);
	if (!open || !get_handle)
		return INVALID_HANDLE;

	void *exc = NULL;
	void *args[4] = { string_new(domain_get(), path), &mode, &access, &share };
	void *stream = runtime_invoke(open, NULL, args, &exc);
	if (exc != NULL || stream == NULL)
		return INVALID_HANDLE;
	void *boxed = runtime_invoke(get_handle, stream, NULL, &exc);
	if (exc != NULL || boxed == NULL)
		return INVALID_HANDLE;
	intptr_t handle = *(intptr_t *)object_unbox(boxed);

	/* The handle is ManagedPipe's now: the stream and its SafeFileHandle neither close nor
	 * flush it when they are collected or the process ends. */
	void *gc_class = class_from_name(corlib, "System", "GC");
	void *safe_class = class_from_name(corlib, "System.Runtime.InteropServices", "SafeHandle");
	void *suppress = gc_class ? method_from_name(gc_class, "SuppressFinalize", 1) : NULL;
	void *get_safe = method_from_name(stream_class, "get_SafeFileHandle", 0);
	void *set_invalid = safe_class ? method_from_name(safe_class, "SetHandleAsInvalid", 0) : NULL;
	void *safe = get_safe ? runtime_invoke(get_safe, stream, NULL, &exc) : NULL;
	if (!suppress || !set_invalid || safe == NULL)
		return INVALID_HANDLE;
	void *sargs[1] = { stream };
	runtime_invoke(suppress, NULL, sargs, &exc);
	runtime_invoke(set_invalid, safe, NULL, &exc);
	return handle;
}

/* FileMode.Open = 3; FileAccess.Write = 2, ReadWrite = 3; FileShare.ReadWrite = 3 */
intptr_t CreateNamedPipe(const char *name, uint32_t openMode, uint32_t pipeMode, uint32_t maxInstances,
			 uint32_t outBufferSize, uint32_t inBufferSize, uint32_t defaultTimeOut, void *security)
{
	struct stat st;
	if (name == NULL || name[0] == '\0')
		return INVALID_HANDLE;
	if (stat(name, &st) != 0 && mkfifo(name, 0600) != 0)
		return INVALID_HANDLE;
	if (stat(name, &st) != 0 || !S_ISFIFO(st.st_mode))
		return INVALID_HANDLE;
	return mono_open(name, 3, 3, 3);
}
intptr_t CreateNamedPipeA(const char *n, uint32_t a, uint32_t b, uint32_t c, uint32_t d, uint32_t e, uint32_t f, void *g)
{
	return CreateNamedPipe(n, a, b, c, d, e, f, g);
}

/* The server end is open for reading and writing: a client's line waits in the FIFO. */
int ConnectNamedPipe(intptr_t pipe, void *overlapped) { return pipe != INVALID_HANDLE; }
int DisconnectNamedPipe(intptr_t pipe) { return pipe != INVALID_HANDLE; }

/* The client end of a pipe: only an existing FIFO (OPEN_EXISTING), opened for writing. */
intptr_t CreateFile(const char *name, uint32_t access, uint32_t share, void *security, uint32_t disposition,
		    uint32_t flags, void *templ)
{
	struct stat st;
	if (name == NULL || stat(name, &st) != 0 || !S_ISFIFO(st.st_mode)) {
		errno = ERROR_FILE_NOT_FOUND;
		return INVALID_HANDLE;
	}
	return mono_open(name, 3, 2, 3);
}
intptr_t CreateFileA(const char *n, uint32_t a, uint32_t b, void *c, uint32_t d, uint32_t e, void *f)
{
	return CreateFile(n, a, b, c, d, e, f);
}

/* RtlMoveMemory: copies a block (022's ImageListUtils copies bitmap bits with it). */
void RtlMoveMemory(void *dest, const void *src, int size)
{
	if (dest != NULL && src != NULL && size > 0)
		memmove(dest, src, (size_t)size);
}

/* Critical sections: a recursive pthread mutex, its pointer kept in the first field (DebugInfo). */
void InitializeCriticalSection(pthread_mutex_t **section)
{
	pthread_mutexattr_t attr;
	pthread_mutex_t *mutex = malloc(sizeof *mutex);
	pthread_mutexattr_init(&attr);
	pthread_mutexattr_settype(&attr, PTHREAD_MUTEX_RECURSIVE);
	pthread_mutex_init(mutex, &attr);
	pthread_mutexattr_destroy(&attr);
	*section = mutex;
}
void EnterCriticalSection(pthread_mutex_t **section) { pthread_mutex_lock(*section); }
void LeaveCriticalSection(pthread_mutex_t **section) { pthread_mutex_unlock(*section); }
void DeleteCriticalSection(pthread_mutex_t **section)
{
	pthread_mutex_destroy(*section);
	free(*section);
	*section = NULL;
}
