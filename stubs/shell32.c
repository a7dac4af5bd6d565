/* Stand-in for shell32.dll, which Linux lacks: a P/Invoke target must be native, so this is C. */
#include <string.h>
#include <unistd.h>

int ShellExecuteA(int hwnd, const char *verb, const char *file, const char *params, const char *dir, int show)
{
    const char *p = params ? params : "";
    char buf[strlen(p) + 1], *out = buf, *argv[strlen(p) + 2];
    int argc = 0, quoted;

    if (access(file, F_OK)) return 2;  /* SE_ERR_FNF */
    if (access(file, X_OK)) return 31; /* SE_ERR_NOASSOC */
    argv[argc++] = (char *)file;
    for (;;) {
        while (*p == ' ') p++;
        if (!*p) break;
        argv[argc++] = out;
        for (quoted = 0; *p && (quoted || *p != ' '); p++)
            if (*p == '"') quoted = !quoted; else *out++ = *p;
        *out++ = 0;
    }
    argv[argc] = 0;
    if (fork() == 0) {
        execv(file, argv);
        _exit(127);
    }
    return 42;
}
