/*
 * Stand-in for the Windows library User32.dll under Mono (not the Windows library): Mono reaches
 * it through the <dllmap> in Brivelin.PrilaZo.dll.config, where 022's User32Api declares the
 * calls. It holds only the calls the main program (008) makes on its start path and jobs, each
 * doing what Linux can do of it. Calls not here fail as before (EntryPointNotFoundException).
 */
#include <pthread.h>
#include <stdio.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* RegisterWindowMessage: registered messages lie in 0xC000..0xFFFF; one name (case-insensitive,
 * as on Windows) gives the same id for the life of the process, another name another id. Mono
 * passes the name as UTF-8 (the declaration has no CharSet, so the ANSI form). */
#define FIRST_MESSAGE 0xC000
#define LAST_MESSAGE 0xFFFF

static char *names[LAST_MESSAGE - FIRST_MESSAGE + 1];
static int count;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

int RegisterWindowMessage(const char *name)
{
	int id = 0;
	if (name == NULL || name[0] == '\0')
		return 0; /* Windows fails for an empty name */
	pthread_mutex_lock(&lock);
	for (int i = 0; i < count; i++) {
		if (strcasecmp(names[i], name) == 0) {
			id = FIRST_MESSAGE + i;
			break;
		}
	}
	if (id == 0 && count < LAST_MESSAGE - FIRST_MESSAGE + 1) {
		names[count] = strdup(name);
		if (names[count] != NULL)
			id = FIRST_MESSAGE + count++;
	}
	pthread_mutex_unlock(&lock);
	return id;
}

int RegisterWindowMessageA(const char *name) { return RegisterWindowMessage(name); }

/* SetFocus: Mono's Windows Forms keeps its own window handles, which no native library can
 * reach; the call fails as Windows does for a window it can't focus (returns no previous
 * window), and the callers go on with Mono's own focus. */
void *SetFocus(void *hwnd)
{
	(void)hwnd;
	return NULL;
}

/* MessageBeep: the system sound becomes the terminal's bell on the program's error output (007's
 * zoom past its limit and material tools beep). */
int MessageBeep(unsigned int type)
{
	(void)type;
	fputc('\a', stderr);
	fflush(stderr);
	return 1;
}
