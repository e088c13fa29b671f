/* Stand-in for coredll.dll, Windows CE's system library: the calls SimpleOS makes, answered for
 * this machine. CreateProcess starts the program for real; the window calls find no Windows CE
 * taskbar here. */
#include <stdio.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

static int is_assembly(const char *path)
{
    char head[2] = {0, 0};
    FILE *f = fopen(path, "rb");
    if (f == NULL) return 0;
    size_t n = fread(head, 1, 2, f);
    fclose(f);
    return n == 2 && head[0] == 'M' && head[1] == 'Z';
}

int CreateProcess(const char *image, const char *cmdline, void *processAttributes, void *threadAttributes,
                  int inheritHandles, int creationFlags, void *environment, void *currentDir,
                  unsigned char *reserved, int *processInfo)
{
    char path[4096], args[4096], *argv[256];
    int argc = 0, fd[2];
    pid_t child, started = 0;

    snprintf(path, sizeof path, "%s", image ? image : "");
    for (char *c = path; *c; c++) if (*c == '\\') *c = '/';
    if (access(path, F_OK) != 0) return 0;

    if (is_assembly(path)) argv[argc++] = "mono";
    argv[argc++] = path;
    snprintf(args, sizeof args, "%s", cmdline ? cmdline : "");
    for (char *word = strtok(args, " \t"); word && argc < 255; word = strtok(NULL, " \t")) argv[argc++] = word;
    argv[argc] = NULL;

    if (pipe(fd) != 0) return 0;
    child = fork();
    if (child == 0) {
        /* The program is started by a grandchild, so that it is nobody's zombie when it ends. */
        pid_t grandchild = fork();
        if (grandchild == 0) {
            close(fd[0]);
            close(fd[1]);
            setsid();
            execvp(argv[0], argv);
            _exit(127);
        }
        if (write(fd[1], &grandchild, sizeof grandchild) < 0) _exit(1);
        _exit(0);
    }
    close(fd[1]);
    if (child < 0 || read(fd[0], &started, sizeof started) != sizeof started) started = 0;
    close(fd[0]);
    if (child > 0) waitpid(child, NULL, 0);
    if (started <= 0) return 0;
    if (processInfo) {
        processInfo[0] = started;
        processInfo[1] = started;
        processInfo[2] = started;
        processInfo[3] = started;
    }
    return 1;
}

/* No window of this machine is a Windows CE taskbar. */
void *FindWindow(const char *className, const char *windowName) { return NULL; }
int ShowWindow(void *window, int command) { return 0; }
int EnableWindow(void *window, int enable) { return 0; }
