/* Stand-in for User32.dll's MessageBox, which Linux does not have. Mono loads it as
   libUser32.so for the map editor's [DllImport("User32.dll")]; it writes the caption and the
   text to standard error and answers OK (1). */
#include <stdio.h>

int MessageBox(int owner, const char *text, const char *caption, int type)
{
    (void)owner;
    (void)type;
    fprintf(stderr, "%s: %s\n", caption, text);
    fflush(stderr);
    return 1;
}
