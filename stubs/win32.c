/* Stand-in for the Windows DLLs user32 and kernel32: the few functions the palette calls, built
   into libuser32.so and libkernel32.so so that Mono finds them for Lib "user32" and Lib "kernel32".
   Keys go to a 256-byte key-state table, the clipboard keeps the block it is given and prints its
   text on standard output, and memory blocks come from the C heap. */
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define GMEM_ZEROINIT 0x40
#define KEYEVENTF_KEYUP 0x2

static unsigned char key_states[256];
static void *clipboard;

int SetForegroundWindow(void *hwnd) { return 1; }

int GetKeyboardState(unsigned char *states)
{
    memcpy(states, key_states, sizeof key_states);
    return 1;
}

/* A key-down toggles the key's low bit, as pressing a lock key does. */
void keybd_event(unsigned char vk, unsigned char scan, int flags, int extra)
{
    if (!(flags & KEYEVENTF_KEYUP))
        key_states[vk] ^= 1;
}

int OpenClipboard(void *hwnd) { return 1; }

int EmptyClipboard(void)
{
    free(clipboard);
    clipboard = NULL;
    return 1;
}

int CloseClipboard(void) { return 1; }

/* Takes the block as the clipboard's and prints its text, converted from code page 932. */
void *SetClipboardData(int format, void *data)
{
    char out[4096], *in = data, *to = out;
    size_t left = strlen(in), room = sizeof out - 1;
    iconv_t cd = iconv_open("UTF-8", "CP932");
    iconv(cd, &in, &left, &to, &room);
    iconv_close(cd);
    *to = '\0';
    clipboard = data;
    printf("Clipboard %s\n", out);
    fflush(stdout);
    return data;
}

void *GlobalAlloc(int flags, int bytes)
{
    return flags & GMEM_ZEROINIT ? calloc(1, bytes) : malloc(bytes);
}

void *GlobalLock(void *mem) { return mem; }

void *GlobalUnlock(void *mem) { return NULL; }

/* Mono hands the string over as UTF-8; an ANSI call on Japanese Windows writes code page 932. */
char *lstrcpyA(char *dest, const char *src)
{
    char *in = (char *)src, *to = dest;
    size_t left = strlen(src), room = left * 2;
    iconv_t cd = iconv_open("CP932", "UTF-8");
    iconv(cd, &in, &left, &to, &room);
    iconv_close(cd);
    *to = '\0';
    return dest;
}
