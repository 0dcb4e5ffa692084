/* Stand-in for WBTRV32.DLL, the Btrieve record manager's BTRCALL entry, so the suite's data layer
 * runs on Linux under Mono. Own code written from its callers (002_PribeVio BtrvTable): it keeps each
 * table in a small file of its own (see save()), all records in memory, and finds records by linear
 * scans in key order. Paths come Windows-style (backslashes, drive letter, any letter case) and are
 * resolved on this file system. The kernel32 INI profile functions live beside it in kernel32ini.c. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <dirent.h>
#include <sys/stat.h>
#include <pthread.h>

enum { ST_OK = 0, ST_BADOP = 1, ST_IO = 2, ST_NOTOPEN = 3, ST_NOTFOUND = 4, ST_DUP = 5, ST_BADKEY = 6,
       ST_NOPOS = 8, ST_EOF = 9, ST_NOFILE = 12, ST_SHORT = 22, ST_SPEC = 24, ST_RO = 46, ST_EXISTS = 59 };
enum { F_DUP = 0x1, F_SEG = 0x10, F_DESC = 0x40, F_NOCASE = 0x400 };
#define MAGIC "BTS1"
#define PB_MAGIC 0x53425442u

typedef struct { uint16_t pos, len, flags; uint8_t type, keyno; } Seg; /* pos 0-based */
typedef struct { uint32_t id; uint16_t len; unsigned char *d; } Rec;
typedef struct BFile {
  char path[4096]; int refs;
  uint16_t reclen, pagesize, fflags, nseg; Seg seg[120];
  uint32_t nextid, nrec, cap; Rec *rec;
  struct timespec mtime; off_t size; struct BFile *next;
} BFile;
typedef struct { uint32_t magic; BFile *f; int key, cur, mode; uint32_t id; unsigned char *img; } Handle;
static BFile *files;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER; /* one call at a time, as threads share the files */

static uint32_t rd(const unsigned char *p, int n) { uint32_t v = 0; while (n--) v = v << 8 | p[n]; return v; }
static void wr(unsigned char *p, uint32_t v, int n) { while (n--) { *p++ = v & 0xff; v >>= 8; } }

/* Windows path -> this file system: backslashes to slashes, drive letter dropped (as MONO_IOMAP does),
 * each component matched case-insensitively when the exact name does not exist. */
void btrv_resolve_path(const char *in, char *out, size_t outsz) {
  char buf[4096], cur[4096] = "", *tok, *save = NULL; struct stat st;
  snprintf(buf, sizeof buf, "%s", in);
  for (char *p = buf; *p; p++) if (*p == '\\') *p = '/';
  char *s = buf;
  if (isalpha((unsigned char)s[0]) && s[1] == ':') s += 2;
  int abs = s[0] == '/';
  for (tok = strtok_r(s, "/", &save); tok; tok = strtok_r(NULL, "/", &save)) {
    if (!strcmp(tok, ".")) continue;
    char cand[4096]; const char *name = tok;
    snprintf(cand, sizeof cand, "%s%s%s", cur, (abs || *cur) ? "/" : "", tok);
    if (stat(cand, &st) != 0) {
      DIR *d = opendir(*cur ? cur : (abs ? "/" : ".")); struct dirent *e;
      while (d && (e = readdir(d))) if (!strcasecmp(e->d_name, tok)) { name = e->d_name; break; }
      snprintf(cand, sizeof cand, "%s%s%s", cur, (abs || *cur) ? "/" : "", name);
      if (d) closedir(d);
    }
    snprintf(cur, sizeof cur, "%s", cand);
  }
  snprintf(out, outsz, "%s", *cur ? cur : (abs ? "/" : "."));
}

/* One segment of a key, compared by its extended type. */
static int cmpseg(const Seg *s, const unsigned char *a, const unsigned char *b) {
  int r = 0, n = s->len;
  switch (s->type) {
  case 1: case 15: { /* signed little-endian integer, autoincrement */
    int64_t x = 0, y = 0;
    for (int i = n - 1; i >= 0; i--) { x = x * 256 + a[i]; y = y * 256 + b[i]; }
    if (n < 8) { int64_t m = (int64_t)1 << (8 * n - 1); x = (x ^ m) - m; y = (y ^ m) - m; }
    r = (x > y) - (x < y); break; }
  case 2: { double x, y; /* float */
    if (n == 4) { float fx, fy; memcpy(&fx, a, 4); memcpy(&fy, b, 4); x = fx; y = fy; }
    else { memcpy(&x, a, 8); memcpy(&y, b, 8); }
    r = (x > y) - (x < y); break; }
  case 3: r = (int)(rd(a + 2, 2) * 512 + a[1] * 32 + a[0]) - (int)(rd(b + 2, 2) * 512 + b[1] * 32 + b[0]); break; /* date d,m,yy */
  case 4: case 14: { uint32_t x = rd(a, n > 4 ? 4 : n), y = rd(b, n > 4 ? 4 : n); r = (x > y) - (x < y); break; } /* time, unsigned */
  default: /* strings: byte-wise */
    for (int i = 0; i < n && !r; i++) {
      int ca = a[i], cb = b[i];
      if (s->flags & F_NOCASE) { ca = toupper(ca); cb = toupper(cb); }
      r = ca - cb;
    }
  }
  if (r) r = r > 0 ? 1 : -1;
  return (s->flags & F_DESC) ? -r : r;
}

static int keyfirst(BFile *f, int key) { /* index of the key's first segment, -1 if none */
  for (int i = 0, k = 0; i < f->nseg; k++) {
    if (f->seg[i].keyno == key) return i;
    while (i < f->nseg && (f->seg[i].flags & F_SEG)) i++;
    i++;
  }
  return -1;
}
static int keylen(BFile *f, int s0) { int n = 0; do n += f->seg[s0].len; while (f->seg[s0++].flags & F_SEG); return n; }
/* Compares key `s0` of a (a record, or a key buffer when akey) with b (a record). */
static int cmpkey(BFile *f, int s0, const unsigned char *a, int akey, const unsigned char *b) {
  int off = 0, i = s0, r;
  do {
    const Seg *s = &f->seg[i];
    if ((r = cmpseg(s, akey ? a + off : a + s->pos, b + s->pos))) return r;
    off += s->len;
  } while (f->seg[i++].flags & F_SEG);
  return 0;
}
static void copykey(BFile *f, int s0, const unsigned char *rec, unsigned char *kb, int kl) {
  int off = 0, i = s0;
  do { const Seg *s = &f->seg[i]; for (int j = 0; j < s->len && off < kl; j++) kb[off++] = rec[s->pos + j]; }
  while (f->seg[i++].flags & F_SEG);
}

static int save(BFile *f) {
  /* "BTS1", record length, page size, file flags, segment count, next id, record count (LE),
   * then 8 bytes per segment (position 0-based, length, flags, type, key number),
   * then per record: id (4), length (2), data. */
  FILE *fp = fopen(f->path, "wb"); unsigned char h[20]; struct stat st;
  if (!fp) return ST_IO;
  memcpy(h, MAGIC, 4); wr(h + 4, f->reclen, 2); wr(h + 6, f->pagesize, 2); wr(h + 8, f->fflags, 2);
  wr(h + 10, f->nseg, 2); wr(h + 12, f->nextid, 4); wr(h + 16, f->nrec, 4); fwrite(h, 1, 20, fp);
  for (int i = 0; i < f->nseg; i++) {
    Seg *s = &f->seg[i]; wr(h, s->pos, 2); wr(h + 2, s->len, 2); wr(h + 4, s->flags, 2); h[6] = s->type; h[7] = s->keyno;
    fwrite(h, 1, 8, fp);
  }
  for (uint32_t i = 0; i < f->nrec; i++) { wr(h, f->rec[i].id, 4); wr(h + 4, f->rec[i].len, 2); fwrite(h, 1, 6, fp); fwrite(f->rec[i].d, 1, f->rec[i].len, fp); }
  if (fclose(fp)) return ST_IO;
  if (stat(f->path, &st) == 0) { f->mtime = st.st_mtim; f->size = st.st_size; }
  return ST_OK;
}

/* An insert only appends its record and rewrites the two counters of the header. */
static int append(BFile *f, Rec *r) {
  FILE *fp = fopen(f->path, "r+b"); unsigned char h[8]; struct stat st;
  if (!fp) return ST_IO;
  wr(h, f->nextid, 4); wr(h + 4, f->nrec, 4);
  fseek(fp, 12, SEEK_SET); fwrite(h, 1, 8, fp);
  wr(h, r->id, 4); wr(h + 4, r->len, 2);
  fseek(fp, 0, SEEK_END); fwrite(h, 1, 6, fp); fwrite(r->d, 1, r->len, fp);
  if (fclose(fp)) return ST_IO;
  if (stat(f->path, &st) == 0) { f->mtime = st.st_mtim; f->size = st.st_size; }
  return ST_OK;
}

static void freerecs(BFile *f) { for (uint32_t i = 0; i < f->nrec; i++) free(f->rec[i].d); free(f->rec); f->rec = NULL; f->nrec = f->cap = 0; }

static int load(BFile *f) {
  FILE *fp = fopen(f->path, "rb"); unsigned char h[20]; struct stat st; int ok = 0;
  if (!fp) return ST_NOFILE;
  freerecs(f);
  if (fread(h, 1, 20, fp) == 20 && !memcmp(h, MAGIC, 4)) {
    f->reclen = rd(h + 4, 2); f->pagesize = rd(h + 6, 2); f->fflags = rd(h + 8, 2); f->nseg = rd(h + 10, 2);
    f->nextid = rd(h + 12, 4); uint32_t n = rd(h + 16, 4); ok = f->nseg <= 120;
    for (int i = 0; ok && i < f->nseg; i++) {
      ok = fread(h, 1, 8, fp) == 8;
      f->seg[i] = (Seg){ rd(h, 2), rd(h + 2, 2), rd(h + 4, 2), h[6], h[7] };
    }
    f->rec = calloc(n + 1, sizeof(Rec)); f->cap = n + 1;
    for (uint32_t i = 0; ok && i < n; i++) {
      Rec *r = &f->rec[i];
      ok = fread(h, 1, 6, fp) == 6;
      if (ok) { r->id = rd(h, 4); r->len = rd(h + 4, 2); r->d = malloc(r->len + 1); ok = fread(r->d, 1, r->len, fp) == r->len; f->nrec++; }
    }
  }
  if (fstat(fileno(fp), &st) == 0) { f->mtime = st.st_mtim; f->size = st.st_size; }
  fclose(fp);
  return ok ? ST_OK : ST_IO;
}

/* Another process (or another open) may have written the file: reload when it changed on disk. */
static void sync(BFile *f) {
  struct stat st;
  if (stat(f->path, &st) == 0 && (st.st_size != f->size || st.st_mtim.tv_sec != f->mtime.tv_sec || st.st_mtim.tv_nsec != f->mtime.tv_nsec)) load(f);
}

static int findid(BFile *f, uint32_t id) { for (uint32_t i = 0; i < f->nrec; i++) if (f->rec[i].id == id) return i; return -1; }

/* Record order on a key: key value, then id (insertion order among duplicates). */
static int cmprec(BFile *f, int s0, const Rec *a, const Rec *b) {
  int r = cmpkey(f, s0, a->d, 0, b->d);
  return r ? r : (a->id > b->id) - (a->id < b->id);
}

/* dir > 0: the first record after probe; dir < 0: the last record before it. probe is a record
 * image with id (useid) or a key buffer; eq also accepts an equal key. */
static int seek(BFile *f, int s0, const unsigned char *probe, int iskey, uint32_t id, int useid, int dir, int eq) {
  int best = -1;
  for (uint32_t i = 0; i < f->nrec; i++) {
    int c = -cmpkey(f, s0, probe, iskey, f->rec[i].d);
    if (!c && useid) c = (f->rec[i].id > id) - (f->rec[i].id < id);
    if (!(dir > 0 ? (c > 0 || (eq && !c)) : (c < 0 || (eq && !c)))) continue;
    if (best < 0 || cmprec(f, s0, &f->rec[i], &f->rec[best]) * dir < 0) best = i;
  }
  return best;
}

static int dupcheck(BFile *f, const unsigned char *d, uint32_t self) {
  for (int i = 0; i < f->nseg; ) {
    int s0 = i, dup = f->seg[i].flags & F_DUP;
    while (i < f->nseg && (f->seg[i].flags & F_SEG)) i++;
    i++;
    if (dup) continue;
    for (uint32_t j = 0; j < f->nrec; j++)
      if (f->rec[j].id != self && !cmpkey(f, s0, d, 0, f->rec[j].d)) return ST_DUP;
  }
  return ST_OK;
}

/* Autoincrement key segments (type 15) holding 0 get the highest value in the file plus one, also
 * handed back in the caller's data buffer. */
static void autoinc(BFile *f, unsigned char *d, unsigned char *data, int dl) {
  for (int i = 0; i < f->nseg; i++) {
    Seg *s = &f->seg[i]; int n = s->len > 4 ? 4 : s->len; uint32_t max = 0;
    if (s->type != 15 || rd(d + s->pos, n)) continue;
    for (uint32_t j = 0; j < f->nrec; j++) if (f->rec[j].len >= s->pos + n && rd(f->rec[j].d + s->pos, n) > max) max = rd(f->rec[j].d + s->pos, n);
    wr(d + s->pos, max + 1, n); if (s->pos + n <= dl) wr(data + s->pos, max + 1, n);
  }
}

static void setcur(Handle *h, int key, Rec *r) {
  h->cur = 1; h->id = r->id; if (key >= 0) h->key = key;
  free(h->img); h->img = malloc(h->f->reclen > r->len ? h->f->reclen : r->len); memcpy(h->img, r->d, r->len);
}

static int give(Handle *h, int idx, int key, unsigned char *data, uint16_t *dl, unsigned char *kb, int kl) {
  Rec *r = &h->f->rec[idx]; int s0 = keyfirst(h->f, key), st = ST_OK, n = r->len;
  if (n > *dl) { n = *dl; st = ST_SHORT; }
  memcpy(data, r->d, n); *dl = n;
  if (kb && s0 >= 0) copykey(h->f, s0, r->d, kb, kl);
  setcur(h, key, r);
  return st;
}

static int create(unsigned char *spec, int len, const char *path, int keynum) {
  BFile f; struct stat st; int nseg = 0;
  memset(&f, 0, sizeof f);
  if (len < 16) return ST_SPEC;
  snprintf(f.path, sizeof f.path, "%s", path);
  if (keynum == -1 && stat(path, &st) == 0) return ST_EXISTS;
  f.reclen = rd(spec, 2); f.pagesize = rd(spec + 2, 2); f.fflags = rd(spec + 10, 2); f.nextid = 1;
  for (int k = 0, nk = rd(spec + 4, 2); k < nk; k++) {
    int s0 = nseg;
    do {
      unsigned char *p = spec + 16 + 16 * nseg;
      if (nseg >= 120 || 16 + 16 * (nseg + 1) > len) return ST_SPEC;
      f.seg[nseg] = (Seg){ rd(p, 2) - 1, rd(p + 2, 2), rd(p + 4, 2), p[10], (f.fflags & 0x400) ? p[14] : k };
    } while (f.seg[nseg++].flags & F_SEG);
    for (int i = s0; i < nseg; i++) f.seg[i].keyno = f.seg[s0].keyno;
  }
  f.nseg = nseg;
  return save(&f);
}

static int16_t call(uint16_t op, unsigned char *pb, unsigned char *data, uint16_t *dl, unsigned char *kb, int16_t kl, int16_t keynum) {
  Handle *h = NULL; BFile *f; char path[4096]; int i, s0; uint16_t zero = 0;
  if (!dl) dl = &zero;
  op %= 100; /* lock biases */
  if (op == 19 || op == 20 || op == 21) return ST_OK; /* transactions */
  if (op == 0 || op == 14) {
    char name[4096]; /* the path ends at a null or a blank, whatever the key length says */
    snprintf(name, sizeof name, "%s", kb ? (char *)kb : "");
    for (i = strlen(name); i > 0 && name[i - 1] == ' '; ) name[--i] = 0;
    btrv_resolve_path(name, path, sizeof path);
    if (op == 14) return create(data, *dl, path, keynum);
    if (!pb) return ST_BADOP;
    for (f = files; f && strcmp(f->path, path); f = f->next);
    if (!f) {
      f = calloc(1, sizeof *f); snprintf(f->path, sizeof f->path, "%s", path);
      if ((i = load(f))) { freerecs(f); free(f); return i; }
      f->next = files; files = f;
    } else sync(f);
    f->refs++;
    h = calloc(1, sizeof *h); h->magic = PB_MAGIC; h->f = f; h->mode = keynum;
    memset(pb, 0, 128); memcpy(pb, &h, sizeof h); wr(pb + 16, PB_MAGIC, 4);
    return ST_OK;
  }
  if (!pb || rd(pb + 16, 4) != PB_MAGIC) return ST_NOTOPEN;
  memcpy(&h, pb, sizeof h);
  if (!h || h->magic != PB_MAGIC) return ST_NOTOPEN;
  f = h->f; sync(f);
  switch (op) {
  case 1: /* Close */
    if (--f->refs == 0) { BFile **pp = &files; while (*pp != f) pp = &(*pp)->next; *pp = f->next; freerecs(f); free(f); }
    free(h->img); h->magic = 0; free(h); memset(pb, 0, 128);
    return ST_OK;
  case 15: { /* Stat */
    unsigned char out[16 + 16 * 120]; int n = 16 + 16 * f->nseg, nk = 0;
    memset(out, 0, sizeof out);
    for (i = 0; i < f->nseg; i++) {
      unsigned char *p = out + 16 + 16 * i; Seg *s = &f->seg[i];
      wr(p, s->pos + 1, 2); wr(p + 2, s->len, 2); wr(p + 4, s->flags, 2); p[10] = s->type; p[14] = s->keyno;
      if (!(s->flags & F_SEG)) nk++;
    }
    wr(out, f->reclen, 2); wr(out + 2, f->pagesize, 2); wr(out + 4, nk, 2); wr(out + 6, f->nrec, 4); wr(out + 10, f->fflags, 2);
    if (n > *dl) return ST_SHORT;
    memcpy(data, out, n); *dl = n;
    return ST_OK; }
  case 2: case 3: { /* Insert, Update */
    int n = *dl, idx = -1; Rec r;
    if (h->mode == -2) return ST_RO;
    if (op == 3 && (!h->cur || (idx = findid(f, h->id)) < 0)) return ST_NOPOS;
    if (!(f->fflags & 1)) n = f->reclen; /* fixed-length file */
    r.d = calloc(1, (n > f->reclen ? n : f->reclen) + 1); memcpy(r.d, data, n); r.len = n;
    if (op == 2) autoinc(f, r.d, data, *dl);
    if ((i = dupcheck(f, r.d, op == 3 ? h->id : 0))) { free(r.d); return i; }
    if (op == 2) {
      if (f->nrec + 1 > f->cap) { f->cap = f->cap * 2 + 8; f->rec = realloc(f->rec, f->cap * sizeof(Rec)); }
      r.id = f->nextid++; idx = f->nrec++; f->rec[idx] = r;
    } else { r.id = h->id; free(f->rec[idx].d); f->rec[idx] = r; }
    setcur(h, -1, &f->rec[idx]);
    if (kb && keynum >= 0 && (s0 = keyfirst(f, keynum)) >= 0) copykey(f, s0, r.d, kb, kl);
    return op == 2 ? append(f, &f->rec[idx]) : save(f); }
  case 4: /* Delete: the record stays the logical position for Get Next/Previous */
    if (h->mode == -2) return ST_RO;
    if (!h->cur || (i = findid(f, h->id)) < 0) return ST_NOPOS;
    free(f->rec[i].d); memmove(f->rec + i, f->rec + i + 1, (f->nrec - i - 1) * sizeof(Rec)); f->nrec--;
    return save(f);
  case 22: /* Get Position */
    if (!h->cur || findid(f, h->id) < 0) return ST_NOPOS;
    if (*dl < 4) return ST_SHORT;
    wr(data, h->id, 4); *dl = 4;
    return ST_OK;
  case 23: /* Get Direct */
    if ((i = findid(f, rd(data, 4))) < 0) return 43;
    return give(h, i, keynum, data, dl, kb, kl);
  }
  if (op < 5 || op > 13) return ST_BADOP;
  if ((s0 = keyfirst(f, keynum)) < 0) return ST_BADKEY;
  switch (op) {
  case 6: case 7: /* Get Next, Get Previous from the current record */
    if (!h->cur) return ST_NOPOS;
    i = seek(f, s0, h->img, 0, h->id, 1, op == 6 ? 1 : -1, 0);
    return i < 0 ? ST_EOF : give(h, i, keynum, data, dl, kb, kl);
  case 12: case 13: /* Get First, Get Last */
    i = -1;
    for (uint32_t j = 0; j < f->nrec; j++) if (i < 0 || cmprec(f, s0, &f->rec[j], &f->rec[i]) * (op == 12 ? 1 : -1) < 0) i = j;
    return i < 0 ? ST_EOF : give(h, i, keynum, data, dl, kb, kl);
  default: { /* 5 Equal, 8 Greater, 9 GE, 10 Less, 11 LE: key value in the key buffer */
    static unsigned char key[65536]; int n = keylen(f, s0), m = kl > 0 && kl < n ? kl : n;
    if (!kb) return ST_BADKEY;
    memset(key, 0, n); memcpy(key, kb, m);
    i = -1;
    if (op == 5 || op == 9) { i = seek(f, s0, key, 1, 0, 0, 1, 1); if (i >= 0 && cmpkey(f, s0, key, 1, f->rec[i].d)) i = op == 9 ? i : -1; }
    if (i < 0 && op == 8) i = seek(f, s0, key, 1, 0, 0, 1, 0);
    if (i < 0 && (op == 10 || op == 11)) i = seek(f, s0, key, 1, 0, 0, -1, op == 11);
    return i < 0 ? (op == 5 ? ST_NOTFOUND : ST_EOF) : give(h, i, keynum, data, dl, kb, kl); }
  }
}

int16_t BTRCALL(uint16_t op, unsigned char *pb, unsigned char *data, uint16_t *dl, unsigned char *kb, int16_t kl, int16_t keynum) {
  pthread_mutex_lock(&lock);
  int16_t st = call(op, pb, data, dl, kb, kl, keynum);
  pthread_mutex_unlock(&lock);
  return st;
}
