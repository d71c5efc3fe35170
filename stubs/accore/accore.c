/* Stand-in for the host's accore.dll colour functions that the add-in calls: the live
   drawing-window colours, held in memory and zero at start. App.dll.config maps the decorated
   entry points that NativeColors imports to these names. */
#include <stdbool.h>
#include <string.h>

static unsigned char colors[440], colorsEx[96], colorsEx2[116], colorsEx3[32];

bool acedGetCurrentColorsEx3(void *c, void *ex, void *ex2, void *ex3)
{
    memcpy(c, colors, sizeof colors);
    memcpy(ex, colorsEx, sizeof colorsEx);
    memcpy(ex2, colorsEx2, sizeof colorsEx2);
    memcpy(ex3, colorsEx3, sizeof colorsEx3);
    return true;
}

bool acedSetCurrentColorsEx3(const void *c, const void *ex, const void *ex2, const void *ex3)
{
    memcpy(colors, c, sizeof colors);
    memcpy(colorsEx, ex, sizeof colorsEx);
    memcpy(colorsEx2, ex2, sizeof colorsEx2);
    memcpy(colorsEx3, ex3, sizeof colorsEx3);
    return true;
}
