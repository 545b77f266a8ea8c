/* Stand-in for the maker's native MathLib.dll: the stock store of ModuleFun4.vb (stock_*). A plain
   stand-in for the maker's stock data feed: it fetches nothing, it keeps in memory the stocks and
   daily rows the program gives it (stock_setData), searches them, and saves them to / loads them
   from the file the caller names. A stock's handle is its 1-based number in the store (the VB side
   also receives it through an Integer, stock_tryToGetStock). */
#include "fun3.h"
#include <pthread.h>

typedef struct { int32_t date; double v[9]; } srow_t;
typedef struct { uint8_t type; uint32_t code; char *name; int na, nr; int32_t *attr; srow_t *row; } stock_t;
static stock_t *S; static int NS;
static pthread_mutex_t SM = PTHREAD_MUTEX_INITIALIZER;
#define LOCK pthread_mutex_lock(&SM)
#define UNLOCK pthread_mutex_unlock(&SM)
static stock_t *st(void *h) { intptr_t i = (intptr_t)h; return i >= 1 && i <= NS ? &S[i - 1] : NULL; }
static intptr_t st_add(uint8_t type, uint32_t code)
{
  for (int i = 0; i < NS; i++) if (S[i].code == code && S[i].type == type) return i + 1;
  S = realloc(S, sizeof *S * (NS + 1)); memset(&S[NS], 0, sizeof *S);
  S[NS].type = type; S[NS].code = code; S[NS].name = strdup(""); return ++NS;
}
static int rcmp(const void *a, const void *b) { int32_t x = *(const int32_t *)a, y = *(const int32_t *)b; return x < y ? -1 : x > y; }
static int32_t ymd(int y, int m, int d) { return y * 10000 + m * 100 + d; }

API void stock_sort(void *h) { LOCK; stock_t *s = st(h); if (s) qsort(s->row, s->nr, sizeof(srow_t), rcmp); UNLOCK; }
API void stock_setName(void *h, const char *name) { LOCK; stock_t *s = st(h); if (s) keep3(&s->name, name); UNLOCK; }
API void stock_clearAttributeType(void *h) { LOCK; stock_t *s = st(h); if (s) s->na = 0; UNLOCK; }
API void stock_addAttributeType(void *h, int32_t tp)
{
  LOCK; stock_t *s = st(h); int i = 0;
  if (s) { for (; i < s->na && s->attr[i] != tp; i++); if (i == s->na) { s->attr = realloc(s->attr, sizeof(int32_t) * (s->na + 1)); s->attr[s->na++] = tp; } }
  UNLOCK;
}
API void stock_deleteAttributeType(void *h, int32_t tp)
{ LOCK; stock_t *s = st(h); if (s) for (int i = 0; i < s->na; i++) if (s->attr[i] == tp) { s->attr[i] = s->attr[--s->na]; break; } UNLOCK; }
static int find_date(stock_t *s, int32_t d)
{ for (int i = 0; i < s->nr; i++) if (s->row[i].date == d) return i; return -1; }
API int32_t stock_dateIsExist(void *h, int32_t y, int32_t m, int32_t d)
{ LOCK; stock_t *s = st(h); int r = s && find_date(s, ymd(y, m, d)) >= 0; UNLOCK; return r; }
API const char *stock_getStockName(void *h) { stock_t *s = st(h); return s ? s->name : ""; }
API uint32_t stock_getStockCode(void *h) { stock_t *s = st(h); return s ? s->code : 0; }
API uint8_t stock_getStockType(void *h) { stock_t *s = st(h); return s ? s->type : 255; }
API int32_t stock_deleteData(void *h, int32_t a, int32_t b)
{
  LOCK; stock_t *s = st(h); int ok = s && a >= 0 && a <= b && b < s->nr;
  if (ok) { memmove(s->row + a, s->row + b + 1, sizeof(srow_t) * (s->nr - b - 1)); s->nr -= b - a + 1; }
  UNLOCK; return ok;
}
API void stock_setData(void *h, int32_t y, int32_t m, int32_t d, double v0, double v1, double v2, double v3,
                       double v4, double v5, double v6, double v7, double v8)
{
  LOCK; stock_t *s = st(h);
  if (s) {
    int32_t dt = ymd(y, m, d); int i = find_date(s, dt);
    if (i < 0) { s->row = realloc(s->row, sizeof(srow_t) * (s->nr + 1)); i = s->nr++; }
    srow_t r = { dt, { v0, v1, v2, v3, v4, v5, v6, v7, v8 } }; s->row[i] = r;
    qsort(s->row, s->nr, sizeof(srow_t), rcmp);
  }
  UNLOCK;
}
API int32_t stock_getTimeRange(void *h, int32_t y1, int32_t m1, int32_t d1, int32_t y2, int32_t m2, int32_t d2, int32_t *out)
{
  LOCK; stock_t *s = st(h); int a = -1, b = -1, t1 = ymd(y1, m1, d1), t2 = ymd(y2, m2, d2);
  for (int i = 0; s && i < s->nr; i++) if (s->row[i].date >= t1 && s->row[i].date <= t2) { if (a < 0) a = i; b = i; }
  UNLOCK; if (a < 0) return 0;
  out[0] = a; out[1] = b; return 1;
}
API void stock_getData(void *h, uint8_t type, int32_t a, int32_t b, double *out)
{
  LOCK; stock_t *s = st(h);
  for (int i = a; s && i <= b && i < s->nr; i++) if (i >= 0) out[i - a] = type < 9 ? s->row[i].v[type] : (double)s->row[i].date;
  UNLOCK;
}
API int32_t stock_saveStock(const uint64_t *hs, int32_t n, const char *file)
{
  FILE *f = fopen(file, "wb"); if (!f) return 0;
  LOCK; int32_t cnt = 0;
  for (int i = 0; i < n; i++) if (st((void *)(uintptr_t)hs[i])) cnt++;
  fwrite("STK1", 1, 4, f); fwrite(&cnt, 4, 1, f);
  for (int i = 0; i < n; i++) {
    stock_t *s = st((void *)(uintptr_t)hs[i]); if (!s) continue;
    int32_t ln = strlen(s->name);
    fwrite(&s->type, 1, 1, f); fwrite(&s->code, 4, 1, f); fwrite(&ln, 4, 1, f); fwrite(s->name, 1, ln, f);
    fwrite(&s->na, 4, 1, f); fwrite(s->attr, 4, s->na, f); fwrite(&s->nr, 4, 1, f); fwrite(s->row, sizeof(srow_t), s->nr, f);
  }
  UNLOCK; return fclose(f) == 0;
}
API int32_t stock_loadStock(const char *file, uint64_t *out)
{
  FILE *f = fopen(file, "rb"); if (!f) return 0;
  char mg[4]; int32_t cnt = 0, got = 0;
  if (fread(mg, 1, 4, f) != 4 || memcmp(mg, "STK1", 4) || fread(&cnt, 4, 1, f) != 1) { fclose(f); return 0; }
  LOCK;
  for (int i = 0; i < cnt; i++) {
    uint8_t tp; uint32_t code; int32_t ln, na, nr;
    if (fread(&tp, 1, 1, f) != 1 || fread(&code, 4, 1, f) != 1 || fread(&ln, 4, 1, f) != 1 || ln < 0 || ln > 4096) break;
    char *nm = calloc(ln + 1, 1); if (fread(nm, 1, ln, f) != (size_t)ln) { free(nm); break; }
    stock_t *s = st((void *)st_add(tp, code)); free(s->name); s->name = nm;
    if (fread(&na, 4, 1, f) != 1 || na < 0) break;
    s->attr = realloc(s->attr, 4 * (na + 1)); s->na = fread(s->attr, 4, na, f);
    if (fread(&nr, 4, 1, f) != 1 || nr < 0) break;
    s->row = realloc(s->row, sizeof(srow_t) * (nr + 1)); s->nr = fread(s->row, sizeof(srow_t), nr, f);
    out[got++] = (uint64_t)(s - S + 1);
  }
  UNLOCK; fclose(f); return got;
}
API void *stock_getStock(uint8_t type, uint32_t code) { LOCK; intptr_t h = type <= 2 ? st_add(type, code) : 0; UNLOCK; return (void *)h; }
API int32_t stock_getAllStocks(int32_t num, uint64_t *out)
{ LOCK; for (int i = 0; out && i < num && i < NS; i++) out[i] = i + 1; int n = NS; UNLOCK; return n; }
API int32_t stock_tryToGetStock(uint32_t code, const char *name)
{
  uint32_t lead = code / 100000; uint8_t tp = lead == 6 || lead == 9 ? 0 : lead == 4 || lead == 8 ? 2 : 1;
  LOCK; intptr_t h = 0;
  for (int i = 0; i < NS && !h; i++) if (S[i].code == code) h = i + 1;
  if (!h) h = st_add(tp, code);
  if (name && *name) keep3(&S[h - 1].name, name);
  UNLOCK; return (int32_t)h;
}
API int32_t stock_getAllStockSize(void) { return NS; }
API int32_t stock_searchStockByName(const char *name, uint64_t *out)
{ LOCK; int n = 0; for (int i = 0; name && i < NS; i++) if (strstr(S[i].name, name)) out[n++] = i + 1; UNLOCK; return n; }
API int32_t stock_searchStockByCode(uint32_t code, uint64_t *out)
{ LOCK; int n = 0; for (int i = 0; i < NS; i++) if (S[i].code == code) out[n++] = i + 1; UNLOCK; return n; }
API int32_t stock_getAllAttributeType(int32_t *out, int32_t n)
{
  LOCK; int k = 0; int32_t *u = NULL;
  for (int i = 0; i < NS; i++) for (int j = 0; j < S[i].na; j++) {
    int q = 0; for (; q < k && u[q] != S[i].attr[j]; q++);
    if (q == k) { u = realloc(u, sizeof(int32_t) * (k + 1)); u[k++] = S[i].attr[j]; }
  }
  for (int i = 0; out && i < k && i < n; i++) out[i] = u[i];
  free(u); UNLOCK; return k;
}
API const char *stock_getAttributeTypeStr(int32_t tp)
{ static __thread char b[32]; snprintf(b, sizeof b, "%d", tp); return b; }
