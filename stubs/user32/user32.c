/*
 * Stand-in for Windows' user32 library, which these machines lack. Mono finds it as libuser32.so
 * beside the program for Declare ... Lib "user32". It holds SetParent only: it records the parent
 * given for a window and returns the parent that window had before (0 at first). It moves no
 * window.
 */
#include <stdint.h>

#define MAX_WINDOWS 256

static int64_t windows[MAX_WINDOWS];
static int64_t parents[MAX_WINDOWS];
static int window_count;

int64_t SetParent(int64_t child, int64_t parent)
{
    for (int i = 0; i < window_count; i++) {
        if (windows[i] == child) {
            int64_t previous = parents[i];
            parents[i] = parent;
            return previous;
        }
    }
    if (window_count < MAX_WINDOWS) {
        windows[window_count] = child;
        parents[window_count++] = parent;
    }
    return 0;
}
