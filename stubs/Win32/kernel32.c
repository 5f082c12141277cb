/* Stand-in for the Windows kernel32.dll functions the programs declare: OutputDebugStringA and GetComputerNameA. */
#include <stdio.h>
#include <string.h>
#include <unistd.h>

/* The debugger output goes to standard error. */
void OutputDebugStringA(const char *text)
{
    if (!text)
        return;
    size_t n = strlen(text);
    fputs(text, stderr);
    if (n == 0 || text[n - 1] != '\n')
        fputc('\n', stderr);
    fflush(stderr);
}

/* The host name without its domain. On success *size is the length written without the NUL;
 * when the buffer is too small, 0 is returned and *size is the room needed. */
int GetComputerNameA(char *buffer, int *size)
{
    char name[256];
    if (!size || gethostname(name, sizeof name) != 0)
        return 0;
    name[sizeof name - 1] = 0;
    name[strcspn(name, ".")] = 0;
    int n = (int)strlen(name);
    if (!buffer || *size <= n) {
        *size = n + 1;
        return 0;
    }
    memcpy(buffer, name, (size_t)n + 1);
    *size = n;
    return 1;
}
