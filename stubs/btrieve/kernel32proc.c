/* Stand-in for kernel32's CreateProcess (ANSI), which 003's cmdUpdateDoctors.ExecutarPrograma calls to
 * run a file that an update downloaded. The program named (its Windows path resolved on this file
 * system as the Btrieve stand-in does) is started with the words of the command line as its arguments
 * ("..." keeps spaces in one word) and left running; PROCESS_INFORMATION gets its process id. Windows
 * runs a downloaded program as it is, so the file is given its owner's execute bit first. */
#include <spawn.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

extern char **environ;
void btrv_resolve_path(const char *in, char *out, size_t outsz);

typedef struct { void *hProcess, *hThread; uint32_t dwProcessId, dwThreadId; } PROCESS_INFORMATION;

int CreateProcess(const char *app, const char *cmdline, void *pa, void *ta, int inherit, uint32_t flags,
                  void *env, const char *cwd, void *si, PROCESS_INFORMATION *pi) {
  char path[4096], *line, *argv[64], *p, *w; int n = 0, q; pid_t pid; struct stat st;
  if (!app) return 0;
  btrv_resolve_path(app, path, sizeof path);
  if (stat(path, &st) != 0) return 0;
  if (!(st.st_mode & S_IXUSR)) chmod(path, st.st_mode | S_IXUSR);
  line = strdup(cmdline ? cmdline : "");
  argv[n++] = path;
  for (p = line; *p && n < 63;) {
    while (*p == ' ' || *p == '\t') p++;
    if (!*p) break;
    argv[n++] = w = p;
    for (q = 0; *p && (q || (*p != ' ' && *p != '\t')); p++) if (*p == '"') q = !q; else *w++ = *p;
    if (*p) p++;
    *w = 0;
  }
  argv[n] = NULL;
  q = posix_spawn(&pid, path, NULL, NULL, argv, environ);
  free(line);
  if (q) return 0;
  if (pi) { memset(pi, 0, sizeof *pi); pi->dwProcessId = (uint32_t)pid; }
  return 1;
}
