/* Stand-in for kernel32's INI profile functions (GetPrivateProfileStringW/A,
 * WritePrivateProfileStringW, GetProfileStringW, WriteProfileStringW) on Linux under Mono. Own code:
 * reads and writes INI files for real, sections and keys case-insensitive, the Windows path resolved
 * on this file system as the Btrieve stand-in does. Files are read as UTF-8 (bytes that are not UTF-8
 * as Latin-1) and written as UTF-8 with CRLF lines. A file name without a folder, and win.ini of the
 * profile functions, live in the folder named by the environment variable WINDIR (else $HOME). */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

void btrv_resolve_path(const char *in, char *out, size_t outsz);

static void inipath(const char *file, char *out, size_t sz) {
  char buf[4096]; const char *dir = getenv("WINDIR");
  if (!dir || !*dir) dir = getenv("HOME");
  if (!strchr(file, '/') && !strchr(file, '\\') && !strchr(file, ':')) { snprintf(buf, sizeof buf, "%s/%s", dir ? dir : ".", file); file = buf; }
  btrv_resolve_path(file, out, sz);
}

static char *slurp(const char *path) {
  FILE *fp = fopen(path, "rb"); long n; char *s;
  if (!fp) return NULL;
  fseek(fp, 0, SEEK_END); n = ftell(fp); fseek(fp, 0, SEEK_SET);
  s = malloc(n + 1); n = fread(s, 1, n, fp); s[n] = 0; fclose(fp);
  if (n >= 3 && !memcmp(s, "\xEF\xBB\xBF", 3)) memmove(s, s + 3, n - 2);
  return s;
}

/* Splits text into lines (in place, without line ends). */
static int split(char *s, char ***out) {
  int n = 0, cap = 16; char **l = malloc(cap * sizeof *l);
  while (s && *s) {
    char *e = strchr(s, '\n');
    if (n == cap) l = realloc(l, (cap *= 2) * sizeof *l);
    l[n++] = s;
    if (e) { *e = 0; s = e + 1; } else s = NULL;
    if (n && *l[n - 1] && l[n - 1][strlen(l[n - 1]) - 1] == '\r') l[n - 1][strlen(l[n - 1]) - 1] = 0;
  }
  *out = l; return n;
}

static char *trim(char *s, int *len) { int n; while (isspace((unsigned char)*s)) s++; n = strlen(s); while (n && isspace((unsigned char)s[n - 1])) n--; *len = n; return s; }
/* Section header "[name]": its name. */
static char *section(char *l, int *n) {
  char *s = trim(l, n), *e;
  if (*s != '[' || !(e = memchr(s, ']', *n))) return NULL;
  s++; while (s < e && isspace((unsigned char)*s)) s++; while (e > s && isspace((unsigned char)e[-1])) e--;
  *n = e - s; return s;
}
/* "key = value": the key, and the value trimmed and unquoted. */
static char *keyval(char *l, int *kn, char **v, int *vn) {
  char *k = l, *eq = strchr(l, '=');
  while (isspace((unsigned char)*k)) k++;
  if (!eq || *k == ';' || *k == '[') return NULL;
  *kn = eq - k; while (*kn && isspace((unsigned char)k[*kn - 1])) (*kn)--;
  *v = eq + 1; while (isspace((unsigned char)**v)) (*v)++;
  *vn = strlen(*v); while (*vn && isspace((unsigned char)(*v)[*vn - 1])) (*vn)--;
  if (*vn >= 2 && ((**v == '"' && (*v)[*vn - 1] == '"') || (**v == '\'' && (*v)[*vn - 1] == '\''))) { (*v)++; *vn -= 2; }
  return k;
}
static int same(const char *a, int an, const char *b) { return (int)strlen(b) == an && !strncasecmp(a, b, an); }

typedef struct { char *s; int n, cap; } Buf;
static void put(Buf *b, const char *s, int n) {
  if (b->n + n + 1 > b->cap) b->s = realloc(b->s, b->cap = (b->n + n + 1) * 2);
  memcpy(b->s + b->n, s, n); b->n += n; b->s[b->n] = 0;
}

/* The answer as UTF-8: a value, or a list of names each ended by a null (*list set). */
static Buf iniget(const char *file, const char *app, const char *key, const char *def, int *list) {
  char path[4096], *text, **l, *name, *k, *v; int n, i, nn, kn, vn, in = 0, found = 0; Buf b = { NULL, 0, 0 };
  inipath(file, path, sizeof path);
  text = slurp(path); n = split(text, &l); put(&b, "", 0);
  *list = !app || !key;
  for (i = 0; i < n && !found; i++) {
    if ((name = section(l[i], &nn))) {
      in = app && same(name, nn, app);
      if (!app) { put(&b, name, nn); put(&b, "", 1); }
    } else if (in && (k = keyval(l[i], &kn, &v, &vn))) {
      if (!key) { put(&b, k, kn); put(&b, "", 1); }
      else if (same(k, kn, key)) { put(&b, v, vn); found = 1; }
    }
  }
  if (!*list && !found && def) { int dn; char *d = strdup(def), *t = trim(d, &dn); put(&b, t, dn); free(d); }
  free(l); free(text);
  return b;
}

static int iniwrite(const char *file, const char *app, const char *key, const char *val) {
  char path[4096], *text, **l, *name, *k, *v; int n, i, nn, kn, vn, sec = -1, end = -1, hit = -1, last = -1;
  FILE *fp;
  if (!app) return 0;
  inipath(file, path, sizeof path);
  text = slurp(path); n = split(text, &l);
  for (i = 0; i < n; i++) {
    if ((name = section(l[i], &nn))) { if (sec >= 0 && end < 0) end = i; if (sec < 0 && same(name, nn, app)) sec = last = i; }
    else if (sec >= 0 && end < 0) {
      if (*trim(l[i], &nn)) last = i;
      if (key && hit < 0 && (k = keyval(l[i], &kn, &v, &vn)) && same(k, kn, key)) hit = i;
    }
  }
  if (sec >= 0 && end < 0) end = n;
  if (!(fp = fopen(path, "wb"))) { free(l); free(text); return 0; }
  for (i = 0; i < n; i++) {
    if (!key && i >= sec && i < end) continue; /* whole section removed */
    if (i == hit) { if (val) fprintf(fp, "%s=%s\r\n", key, val); continue; }
    fprintf(fp, "%s\r\n", l[i]);
    if (i == last && hit < 0 && key && val) fprintf(fp, "%s=%s\r\n", key, val);
  }
  if (sec < 0 && key && val) fprintf(fp, "[%s]\r\n%s=%s\r\n", app, key, val);
  free(l); free(text);
  return fclose(fp) == 0;
}

static int utf8len(const unsigned char *p, int n) { /* length of a valid UTF-8 sequence, 0 if none */
  int len = p[0] < 0x80 ? 1 : p[0] >= 0xC2 && p[0] <= 0xDF ? 2 : p[0] >= 0xE0 && p[0] <= 0xEF ? 3 : p[0] >= 0xF0 && p[0] <= 0xF4 ? 4 : 0;
  if (len > n) return 0;
  for (int j = 1; j < len; j++) if ((p[j] & 0xC0) != 0x80) return 0;
  return len;
}

/* Copies the answer into the caller's buffer of size bytes the way Windows does (a list ends with
 * two nulls), whole characters only, and returns the number of characters copied. */
static int answer(Buf b, int list, char *dst, int size) {
  Buf u = { NULL, 0, 0 }; int i, len, lim, r = 0;
  put(&u, "", 0);
  for (i = 0; i < b.n; i += len) /* text that is not UTF-8 is taken as Latin-1 */
    if ((len = utf8len((unsigned char *)b.s + i, b.n - i))) put(&u, b.s + i, len);
    else { unsigned char c = b.s[i]; char o[2] = { (char)(0xC0 | c >> 6), (char)(0x80 | (c & 0x3F)) }; put(&u, o, 2); len = 1; }
  free(b.s);
  if (size <= 0 || !dst) { free(u.s); return 0; }
  lim = list ? (u.n + 1 <= size ? u.n : size - 2) : (u.n < size - 1 ? u.n : size - 1);
  if (lim < 0) lim = 0;
  while (lim > 0 && lim < u.n && ((unsigned char)u.s[lim] & 0xC0) == 0x80) lim--;
  memcpy(dst, u.s, lim); dst[lim] = 0;
  if (list && lim + 1 < size) dst[lim + 1] = 0;
  for (i = 0; i < lim; i++) { unsigned char c = u.s[i]; r += (c & 0xC0) != 0x80; r += c >= 0xF0; }
  free(u.s);
  return r;
}

static char *utf8(const uint16_t *w) { /* UTF-16 (W functions' inputs) -> UTF-8 */
  Buf b = { NULL, 0, 0 }; char o[4];
  if (!w) return NULL;
  put(&b, "", 0);
  for (; *w; w++) {
    uint32_t c = *w; int n;
    if (c >= 0xD800 && c < 0xDC00 && w[1] >= 0xDC00 && w[1] < 0xE000) { c = 0x10000 + ((c - 0xD800) << 10) + (w[1] - 0xDC00); w++; }
    if (c < 0x80) { o[0] = c; n = 1; }
    else if (c < 0x800) { o[0] = 0xC0 | c >> 6; o[1] = 0x80 | (c & 0x3F); n = 2; }
    else if (c < 0x10000) { o[0] = 0xE0 | c >> 12; o[1] = 0x80 | ((c >> 6) & 0x3F); o[2] = 0x80 | (c & 0x3F); n = 3; }
    else { o[0] = 0xF0 | c >> 18; o[1] = 0x80 | ((c >> 12) & 0x3F); o[2] = 0x80 | ((c >> 6) & 0x3F); o[3] = 0x80 | (c & 0x3F); n = 4; }
    put(&b, o, n);
  }
  return b.s;
}

/* The A function's strings come as UTF-8 (Mono's ANSI). The W functions' inputs come as UTF-16
 * (UIni marshals them LPWStr), but their returned-string buffer, a VB Declare's String (VBByRefStr),
 * Mono hands over and reads back as UTF-8 whatever the charset: it is filled as UTF-8 and the count
 * returned is in characters, as the caller cuts the string by it. */
int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *ret, int size, const char *file) {
  int list; Buf b = iniget(file ? file : "win.ini", app, key, def, &list);
  return answer(b, list, ret, size);
}

int GetPrivateProfileStringW(const uint16_t *app, const uint16_t *key, const uint16_t *def, char *ret, int size, const uint16_t *file) {
  char *a = utf8(app), *k = utf8(key), *d = utf8(def), *f = utf8(file);
  int r = GetPrivateProfileStringA(a, k, d, ret, size, f);
  free(a); free(k); free(d); free(f);
  return r;
}

int WritePrivateProfileStringW(const uint16_t *app, const uint16_t *key, const uint16_t *val, const uint16_t *file) {
  char *a = utf8(app), *k = utf8(key), *v = utf8(val), *f = utf8(file);
  int r = iniwrite(f ? f : "win.ini", a, k, v);
  free(a); free(k); free(v); free(f);
  return r;
}

int GetProfileStringW(const uint16_t *app, const uint16_t *key, const uint16_t *def, char *ret, int size) {
  return GetPrivateProfileStringW(app, key, def, ret, size, NULL);
}

int WriteProfileStringW(const uint16_t *app, const uint16_t *key, const uint16_t *val) {
  return WritePrivateProfileStringW(app, key, val, NULL);
}
