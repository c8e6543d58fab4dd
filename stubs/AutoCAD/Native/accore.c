/* Stand-in for the host's native library accore.dll: the one entry point the plug-in calls,
 * acedPostCommand, hands the posted text to the host stand-in, which registers its handler when
 * it starts (Host/CommandLine.vb). Built into libaccore.so; WeltaVex.dll.config maps the
 * plug-in's accore.dll and the entry point's decorated names to it. */
#include <uchar.h>

static int (*post)(const char16_t *text);

void acad_set_post_command(int (*handler)(const char16_t *)) { post = handler; }

int acedPostCommand(const char16_t *text) { return post ? post(text) : 0; }
