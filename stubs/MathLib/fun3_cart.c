/* Stand-in for the maker's native MathLib.dll: decision trees (cart_*) of ModuleCART.vb. A plain
   stand-in for the maker's tree learner: nodes keep what the program sets; cart_Train grows a
   small binary tree (threshold splits x[i] <= v, least squared error for a real output, Gini for
   a class output) on the data of cart_SetData, within the limits of cart_SetLimitCondition.
   Node flag: 0 split node, 1 leaf (value in compareReal, class in compareClass). */
#include "fun3.h"

typedef struct node { uint8_t flag, cls, isClass; int32_t idx; double v; struct node *l, *r; } node_t;
typedef struct {
  int isClass, nReal, nClass, nflag, m, n, minCount, deep; volatile int stop;
  double split, minScore, *x, *y; int32_t *flag; node_t *root;
} cart_t;
static void node_free(node_t *p) { if (p) { node_free(p->l); node_free(p->r); free(p); } }
static void cart_fin(cart_t *t) { node_free(t->root); free(t->x); free(t->y); free(t->flag); }
API void *cart_CreateBaseCARTNode(int32_t isClass) { node_t *p = calloc(1, sizeof *p); p->isClass = isClass != 0; p->flag = 1; return p; }
API void cart_BaseNode_SetFlag(node_t *p, uint8_t f) { p->flag = f; }
API uint8_t cart_BaseNode_GetFlag(node_t *p) { return p->flag; }
API void cart_BaseNode_setLeftNode(node_t *p, node_t *l) { p->l = l; }
API void *cart_BaseNode_GetLeftNode(node_t *p) { return p->l; }
API void cart_BaseNode_SetRightNode(node_t *p, node_t *r) { p->r = r; }
API void *cart_BaseNode_GetRightNode(node_t *p) { return p->r; }
API void cart_BaseNode_SetCompareIndex(node_t *p, int32_t i) { p->idx = i; }
API int32_t cart_BaseNode_GetCompareIndex(node_t *p) { return p->idx; }
API void cart_BaseNode_SetCompareClass(node_t *p, uint8_t c) { p->cls = c; }
API uint8_t cart_BaseNode_GetCompareClass(node_t *p) { return p->cls; }
API void cart_BaseNode_SetCompareReal(node_t *p, double v) { p->v = v; }
API double cart_BaseNode_GetCompareReal(node_t *p) { return p->v; }
API void *cart_Create(void) { cart_t *t = NEW3(cart_t, cart_fin); t->minCount = 2; t->deep = 10; return t; }
API int32_t cart_isClass(cart_t *t) { return t->isClass; }
API void cart_SetRealNum(cart_t *t, int32_t n) { t->nReal = n; }
API int32_t cart_GetRealNum(cart_t *t) { return t->nReal; }
API void cart_SetClassNum(cart_t *t, int32_t n) { t->nClass = n; }
API int32_t cart_GetClassNum(cart_t *t) { return t->nClass; }
API void cart_SetRoot(cart_t *t, node_t *r) { if (t->root != r) node_free(t->root); t->root = r; if (r) t->isClass = r->isClass; }
API void *cart_GetRoot(cart_t *t) { return t->root; }
/* the VB side passes its Boolean flags as an array of 4-byte flags; this stand-in keeps the first */
API void cart_SetFlag(cart_t *t, const int32_t *f, int32_t n) { free(t->flag); t->flag = calloc(1, sizeof(int32_t)); t->flag[0] = n > 0 ? f[0] : 0; t->nflag = n; }
API int32_t cart_GetFlag(cart_t *t, int32_t *f) { if (f) f[0] = t->flag ? t->flag[0] : 0; return t->nflag; }
API double cart_Predict(cart_t *t, const double *x)
{
  node_t *p = t->root;
  while (p && p->flag == 0 && p->l && p->r) p = x[p->idx] <= p->v ? p->l : p->r;
  return p ? (p->isClass ? p->cls : p->v) : NAN;
}
/* the data come as two Data2D handles of fun.c (rows = samples, columns = variables) */
extern int32_t api_Data2D_GetRowNum(void *);
extern int32_t api_Data2D_GetColNum(void *);
extern void api_Data2D_GetValue(void *, double *);
API int32_t cart_SetData(cart_t *t, void *x, void *y, const int32_t *isClass, int32_t outClass)
{
  if (!x || !y) return 0;
  int m = api_Data2D_GetRowNum(x), n = api_Data2D_GetColNum(x);
  if (m < 1 || n < 1 || api_Data2D_GetRowNum(y) * api_Data2D_GetColNum(y) < m) return 0;
  free(t->x); free(t->y); t->x = malloc(sizeof(double) * m * n); t->y = malloc(sizeof(double) * api_Data2D_GetRowNum(y) * api_Data2D_GetColNum(y));
  api_Data2D_GetValue(x, t->x); api_Data2D_GetValue(y, t->y);
  t->m = m; t->n = n; t->isClass = outClass != 0;
  if (isClass) { cart_SetFlag(t, isClass, n); }
  t->nClass = t->flag && t->flag[0] ? n : 0; t->nReal = n - t->nClass;
  return m;
}
API void cart_Stop(cart_t *t) { t->stop = 1; }
API void cart_SetLimitCondition(cart_t *t, int32_t minCount, double split, double minScore, uint8_t deep)
{ t->minCount = minCount > 0 ? minCount : 1; t->split = split; t->minScore = minScore; t->deep = deep; }
static double impurity(const cart_t *t, const int *ix, int k, double *val)
{
  if (!t->isClass) {
    double s = 0, q = 0; for (int i = 0; i < k; i++) { s += t->y[ix[i]]; q += t->y[ix[i]] * t->y[ix[i]]; }
    *val = k ? s / k : 0; return k ? q - s * s / k : 0;
  }
  int c[256] = { 0 }, best = 0; double g = 1;
  for (int i = 0; i < k; i++) { int v = (int)t->y[ix[i]] & 255; if (++c[v] > c[best]) best = v; }
  for (int v = 0; v < 256; v++) if (c[v]) g -= (double)c[v] * c[v] / ((double)k * k);
  *val = best; return g * k;
}
static node_t *grow(cart_t *t, int *ix, int k, int depth)
{
  node_t *p = cart_CreateBaseCARTNode(t->isClass); double val, imp = impurity(t, ix, k, &val), dummy;
  p->v = val; p->cls = (uint8_t)val;
  if (t->stop || depth >= t->deep || k < 2 * t->minCount || imp <= t->minScore) return p;
  int bi = -1; double bv = 0, be = imp;
  int *l = malloc(sizeof(int) * k), *r = malloc(sizeof(int) * k);
  for (int j = 0; j < t->n; j++) for (int a = 0; a < k; a++) {
    double v = t->x[ix[a] * t->n + j]; int nl = 0, nr = 0;
    for (int i = 0; i < k; i++) { if (t->x[ix[i] * t->n + j] <= v) l[nl++] = ix[i]; else r[nr++] = ix[i]; }
    if (nl < t->minCount || nr < t->minCount) continue;
    double e = impurity(t, l, nl, &dummy) + impurity(t, r, nr, &dummy);
    if (e < be - t->split) { be = e; bi = j; bv = v; }
  }
  if (bi >= 0) {
    int nl = 0, nr = 0;
    for (int i = 0; i < k; i++) { if (t->x[ix[i] * t->n + bi] <= bv) l[nl++] = ix[i]; else r[nr++] = ix[i]; }
    p->flag = 0; p->idx = bi; p->v = bv;
    p->l = grow(t, l, nl, depth + 1); p->r = grow(t, r, nr, depth + 1);
  }
  free(l); free(r); return p;
}
API void cart_Train(cart_t *t)
{
  if (!t->x || t->m < 1) return;
  t->stop = 0; int *ix = malloc(sizeof(int) * t->m); for (int i = 0; i < t->m; i++) ix[i] = i;
  node_free(t->root); t->root = grow(t, ix, t->m, 0); free(ix);
}
