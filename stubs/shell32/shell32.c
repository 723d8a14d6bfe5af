/* Stand-in for the Windows shell32.dll, holding only FindExecutable as QuickLinkTool calls it.
   Built into libshell32.so, which Mono loads for "shell32.dll". The program associated with an
   extension comes from the environment: SHELL32_ASSOC_<EXT>, e.g. SHELL32_ASSOC_GHP for .ghp.
   Returns 2 when the file is not in the directory, 31 when no program is associated, and
   otherwise writes the program's path in Windows form into result and returns 42. */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

intptr_t FindExecutable(const char *file, const char *directory, char *result)
{
    char path[4096], name[64] = "SHELL32_ASSOC_";
    const char *ext = strrchr(file, '.'), *program;
    size_t i, n = strlen(name);

    snprintf(path, sizeof path, "%s/%s", directory, file);
    if (access(path, F_OK) != 0)
        return 2;
    for (i = 1; ext != NULL && ext[i] != '\0' && n < sizeof name - 1; i++)
        name[n++] = (char)toupper((unsigned char)ext[i]);
    name[n] = '\0';
    program = getenv(name);
    if (ext == NULL || program == NULL || *program == '\0')
        return 31;
    for (i = 0; program[i] != '\0' && i < 259; i++)
        result[i] = program[i] == '/' ? '\\' : program[i];
    result[i] = '\0';
    return 42;
}
