/*
 * Stand-in for coredll.dll, the system DLL of Windows CE, which cannot be had here; built with gcc
 * into a shared library of that name beside the program. It holds only what MsgWnd and the
 * stand-ins of MessageWindow and of the printer's driver call: registered window messages, and
 * message windows that receive what is sent to HWND_BROADCAST.
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define HWND_BROADCAST 0xFFFF
#define FIRST_REGISTERED_MESSAGE 0xC000

typedef void (*WindowProcedure)(intptr_t hwnd, unsigned msg, intptr_t wParam, intptr_t lParam);

static char **message_names;
static unsigned message_count;
static WindowProcedure *windows;
static unsigned window_count;

/* Every caller of one name gets the same id. */
unsigned RegisterWindowMessage(const char *name)
{
	unsigned i;

	for (i = 0; i < message_count; i++)
		if (strcmp(message_names[i], name) == 0)
			return FIRST_REGISTERED_MESSAGE + i;
	message_names = realloc(message_names, (message_count + 1) * sizeof *message_names);
	message_names[message_count] = strdup(name);
	return FIRST_REGISTERED_MESSAGE + message_count++;
}

/* Registers a message window's procedure; returns the window's handle. */
intptr_t CreateMessageWindow(WindowProcedure procedure)
{
	windows = realloc(windows, (window_count + 1) * sizeof *windows);
	windows[window_count] = procedure;
	return ++window_count;
}

/* A message to HWND_BROADCAST is delivered to each message window at once, on the sender's thread. */
intptr_t SendMessage(intptr_t hwnd, unsigned msg, intptr_t wParam, intptr_t lParam)
{
	unsigned i;

	if (hwnd == HWND_BROADCAST)
		for (i = 0; i < window_count; i++)
			windows[i](i + 1, msg, wParam, lParam);
	return 0;
}
