/* Stand-in for the maker's native MathLib.dll: the time model (tmodel_*) and the piecewise
   polynomial fit (piecePoly_*) of ModuleFun4.vb. The time model keeps observed and predicted values
   and their derivatives, which the program's callback fills row by row; the piecewise polynomial is
   an equality-constrained least-squares fit (smoothness at the breakpoints, fixed values), solved
   with GSL's SVD. */
#include "fun3.h"
#include <gsl/gsl_linalg.h>

/* ---- time model ---- */
typedef void (*done_fn)(int32_t);
typedef struct { done_fn f; int r, c, v, nd; double *obs, *pre, *dif; } tm_t;
static void tm_fin(tm_t *t) { free(t->obs); free(t->pre); free(t->dif); }
API void *tmodel_create(void) { return NEW3(tm_t, tm_fin); }
API void tmodel_setFun(tm_t *t, done_fn f) { t->f = f; }
API void tmodel_compute(tm_t *t, int32_t n)
{ if (!t->f) return; if (n >= 0) { if (n < t->r) t->f(n); } else for (int i = 0; i < t->r; i++) t->f(i); }
API void tmodel_setObservedValue(tm_t *t, const double *d, int32_t r, int32_t c)
{ free(t->obs); t->obs = dup3(d, r * c); if (t->r != r || t->c != c) { t->r = r; t->c = c; free(t->pre); t->pre = calloc(r * c + 1, sizeof(double)); } }
#define IN(t, i, j) ((i) >= 0 && (j) >= 0 && (i) < (t)->r && (j) < (t)->c && (t)->pre)
API int32_t tmodel_setPredictedValue(tm_t *t, int32_t i, int32_t j, double v) { if (!IN(t, i, j)) return 0; t->pre[i * t->c + j] = v; return 1; }
API double tmodel_getPredictedValue(tm_t *t, int32_t i, int32_t j) { return IN(t, i, j) ? t->pre[i * t->c + j] : NAN; }
#define DIN(t, i, j, k) (IN(t, i, j) && (t)->dif && (k) >= 0 && (k) < (t)->v)
API int32_t tmodel_setDiff(tm_t *t, int32_t i, int32_t j, int32_t k, double v) { if (!DIN(t, i, j, k)) return 0; t->dif[(i * t->c + j) * t->v + k] = v; return 1; }
API int32_t tmodel_addDiff(tm_t *t, int32_t i, int32_t j, int32_t k, double v) { if (!DIN(t, i, j, k)) return 0; t->dif[(i * t->c + j) * t->v + k] += v; return 1; }
API double tmodel_getDiff(tm_t *t, int32_t i, int32_t j, int32_t k) { return DIN(t, i, j, k) ? t->dif[(i * t->c + j) * t->v + k] : NAN; }
API int32_t tmodel_setDim(tm_t *t, int32_t r, int32_t c, int32_t v, uint8_t needDiff)
{
  if (r < 1 || c < 1 || v < 0) return 0;
  if (t->r != r || t->c != c) { free(t->obs); t->obs = NULL; }
  t->r = r; t->c = c; t->v = v; t->nd = needDiff;
  free(t->pre); t->pre = calloc(r * c, sizeof(double));
  free(t->dif); t->dif = needDiff ? calloc((size_t)r * c * (v ? v : 1), sizeof(double)) : NULL;
  return 1;
}
API void tmodel_getOptimizerDim(tm_t *t, int32_t *en, int32_t *vn) { *en = t->r * t->c; *vn = t->v; }
API void tmodel_getDiffInfo(tm_t *t, double *er, double *diff)   /* residuals and their Jacobian */
{
  int n = t->r * t->c;
  for (int i = 0; i < n; i++) er[i] = t->pre[i] - (t->obs ? t->obs[i] : 0);
  if (t->dif) memcpy(diff, t->dif, sizeof(double) * n * t->v);
}
API void tmodel_setDiffZero(tm_t *t) { if (t->dif) memset(t->dif, 0, sizeof(double) * t->r * t->c * t->v); }
API double tmodel_calcError(tm_t *t)
{
  double s = 0; if (!t->pre) return NAN;
  for (int i = 0; i < t->r * t->c; i++) { double d = t->pre[i] - (t->obs ? t->obs[i] : 0); s += d * d; }
  return s;
}

/* ---- piecewise polynomial: segment i (i = 0..nb) is y = sum_j a[i][j] x^j for b[i-1] <= x < b[i] ---- */
typedef struct { int n, d; double x, y; } fix_t;
typedef struct {
  int deg, nb, dn, ok, np, nf; double *b, *a, *x, *y, err; fix_t *fx; char *s;
} pp_t;
static void pp_fin(pp_t *p) { free(p->b); free(p->a); free(p->x); free(p->y); free(p->fx); free(p->s); }
API void *piecePoly_create(void) { pp_t *p = NEW3(pp_t, pp_fin); p->err = 1e300; return p; }
API void piecePoly_setOptData(pp_t *p, const double *x, const double *y, int32_t n)
{ free(p->x); free(p->y); p->x = dup3(x, n); p->y = dup3(y, n); p->np = n; }
static int seg(const pp_t *p, double x) { int i = 0; while (i < p->nb && x >= p->b[i]) i++; return i; }
/* d-th derivative of x^j, as coefficient times x^(j-d) */
static double dpow(double x, int j, int d) { if (d > j) return 0; double c = 1; for (int k = 0; k < d; k++) c *= j - k; return c * pow(x, j - d); }
API uint8_t piecePoly_init(pp_t *p, int32_t deg, int32_t nb, int32_t dn, const double *b)
{
  if (deg < 0 || nb < 0 || dn < -1) return 1;
  for (int i = 0; i < p->nf; i++) if (p->fx[i].n > deg) return 2;
  int nu = (nb + 1) * (deg + 1), nc = nb * (dn + 1 > deg + 1 ? deg + 1 : dn + 1) + p->nf;
  if (nc > nu) return 2;
  free(p->b); p->b = dup3(b, nb); p->nb = nb; p->deg = deg; p->dn = dn;
  int sorted = 1; for (int i = 1; i < nb; i++) if (b[i] < b[i - 1]) sorted = 0;
  qsort(p->b, nb, sizeof(double), cmp3);
  free(p->a); p->a = calloc(nu, sizeof(double)); p->ok = 1; p->err = 1e300;
  return sorted ? 0 : 3;
}
API void piecePoly_setOptB(pp_t *p, const double *b)
{ if (p->ok && p->nb) { memcpy(p->b, b, sizeof(double) * p->nb); qsort(p->b, p->nb, sizeof(double), cmp3); } }
API double piecePoly_runOptSolver(pp_t *p)
{
  if (!p->ok || p->np < 1) return 1e300;
  int m = p->deg + 1, nu = (p->nb + 1) * m, kc = p->dn + 1 > m ? m : p->dn + 1, nc = p->nb * kc + p->nf, N = nu + nc;
  gsl_matrix *K = gsl_matrix_calloc(N, N), *V = gsl_matrix_alloc(N, N);
  gsl_vector *r = gsl_vector_calloc(N), *s = gsl_vector_alloc(N), *w = gsl_vector_alloc(N), *z = gsl_vector_alloc(N);
  for (int k = 0; k < p->np; k++) {                      /* normal equations X'X a = X'y */
    int i = seg(p, p->x[k]);
    for (int j = 0; j < m; j++) {
      double xj = pow(p->x[k], j);
      *gsl_vector_ptr(r, i * m + j) += xj * p->y[k];
      for (int l = 0; l < m; l++) *gsl_matrix_ptr(K, i * m + j, i * m + l) += xj * pow(p->x[k], l);
    }
  }
  int c = nu;
  for (int i = 0; i < p->nb; i++) for (int d = 0; d < kc; d++, c++)   /* smoothness at breakpoint i */
    for (int j = 0; j < m; j++) {
      double v = dpow(p->b[i], j, d);
      gsl_matrix_set(K, c, i * m + j, v); gsl_matrix_set(K, c, (i + 1) * m + j, -v);
      gsl_matrix_set(K, i * m + j, c, v); gsl_matrix_set(K, (i + 1) * m + j, c, -v);
    }
  for (int f = 0; f < p->nf; f++, c++) {                  /* fixed derivative values */
    int i = seg(p, p->fx[f].x);
    for (int j = 0; j < m; j++) { double v = dpow(p->fx[f].x, j, p->fx[f].n); gsl_matrix_set(K, c, i * m + j, v); gsl_matrix_set(K, i * m + j, c, v); }
    gsl_vector_set(r, c, p->fx[f].y);
  }
  gsl_linalg_SV_decomp(K, V, s, w);
  double smax = gsl_vector_get(s, 0);
  for (int i = 0; i < N; i++) if (gsl_vector_get(s, i) < smax * 1e-13) gsl_vector_set(s, i, 0);
  gsl_linalg_SV_solve(K, V, s, r, z);
  for (int i = 0; i < nu; i++) p->a[i] = gsl_vector_get(z, i);
  gsl_matrix_free(K); gsl_matrix_free(V); gsl_vector_free(r); gsl_vector_free(s); gsl_vector_free(w); gsl_vector_free(z);
  double e = 0;
  for (int k = 0; k < p->np; k++) { int i = seg(p, p->x[k]); double y = 0; for (int j = m - 1; j >= 0; j--) y = y * p->x[k] + p->a[i * m + j]; e += (y - p->y[k]) * (y - p->y[k]); }
  return p->err = e;
}
/* rows: segments, b[i] = left end of segment i (b[0] = -inf), columns: coefficients of x^0..x^deg */
API void piecePoly_setParams(pp_t *p, const double *a, const double *b, int32_t row, int32_t col)
{
  if (row < 1 || col < 1) return;
  p->nb = row - 1; p->deg = col - 1; p->ok = 1; if (p->dn < -1) p->dn = -1;
  free(p->b); p->b = dup3(b + 1, p->nb); free(p->a); p->a = dup3(a, row * col);
}
API int32_t piecePoly_getParams(pp_t *p, double *a, double *b, int32_t *row, int32_t *col)
{
  if (!p->ok) { *row = *col = 0; return 0; }
  *row = p->nb + 1; *col = p->deg + 1;
  if (a && b) { memcpy(a, p->a, sizeof(double) * *row * *col); b[0] = -HUGE_VAL; memcpy(b + 1, p->b, sizeof(double) * p->nb); }
  return 1;
}
API int32_t piecePoly_diffX(pp_t *p, const double *x, double *y, int32_t n, int32_t dn)
{
  if (!p->ok || dn < 0) return 0;
  int m = p->deg + 1;
  for (int k = 0; k < n; k++) { int i = seg(p, x[k]); double s = 0; for (int j = 0; j < m; j++) s += p->a[i * m + j] * dpow(x[k], j, dn); y[k] = s; }
  return 1;
}
API int32_t piecePoly_calcY(pp_t *p, const double *x, double *y, int32_t n) { return piecePoly_diffX(p, x, y, n, 0); }
static void poly_str(char *o, size_t sz, const double *a, int m)
{
  size_t l = 0; int any = 0; o[0] = 0;
  for (int j = 0; j < m && l < sz; j++) {
    if (a ? a[j] == 0 : 0) continue;
    if (a) l += snprintf(o + l, sz - l, any ? "%+.10g" : "%.10g", a[j]);
    else l += snprintf(o + l, sz - l, any ? "+a_{%d}" : "a_{%d}", j);
    if (j && l < sz) l += snprintf(o + l, sz - l, j == 1 ? "x" : "x^{%d}", j);
    any = 1;
  }
  if (!any) snprintf(o, sz, "0");
}
static const char *cases(pp_t *p, int nb, int deg, int coef)
{
  size_t sz = 256 + (size_t)(nb + 1) * (deg + 1) * 48, l; char *o = malloc(sz), *t = malloc(sz);
  l = snprintf(o, sz, "f(x)=\\begin{cases}");
  for (int i = 0; i <= nb; i++) {
    poly_str(t, sz, coef ? p->a + i * (deg + 1) : NULL, deg + 1);
    if (!coef) { char *u = malloc(sz); snprintf(u, sz, "%s", t); size_t q = 0; t[0] = 0;  /* segment index in names */
      for (char *c = u; *c && q + 8 < sz; c++) { if (c[0] == '_' && c[1] == '{') { q += snprintf(t + q, sz - q, "_{%d,", i); c++; } else t[q++] = *c, t[q] = 0; }
      free(u); }
    l += snprintf(o + l, sz - l, "%s,&", t);
    if (nb == 0) l += snprintf(o + l, sz - l, "x\\in\\mathbb{R}");
    else if (coef) l += i == 0 ? snprintf(o + l, sz - l, "x<%.10g", p->b[0]) : i == nb ? snprintf(o + l, sz - l, "x\\ge%.10g", p->b[nb - 1])
                            : snprintf(o + l, sz - l, "%.10g\\le x<%.10g", p->b[i - 1], p->b[i]);
    else l += i == 0 ? snprintf(o + l, sz - l, "x<b_{1}") : i == nb ? snprintf(o + l, sz - l, "x\\ge b_{%d}", nb)
                     : snprintf(o + l, sz - l, "b_{%d}\\le x<b_{%d}", i, i + 1);
    if (i < nb) l += snprintf(o + l, sz - l, "\\\\");
  }
  snprintf(o + l, sz - l, "\\end{cases}");
  keep3(&p->s, o); free(o); free(t); return p->s;
}
API const char *piecePoly_getResult(pp_t *p) { return p->ok ? cases(p, p->nb, p->deg, 1) : keep3(&p->s, ""); }
API const char *piecePoly_getModel(pp_t *p, int32_t row, int32_t col) { return row >= 0 && col >= 0 ? cases(p, row, col, 0) : keep3(&p->s, ""); }
API int32_t piecePoly_getOptParam(pp_t *p, double *range)
{
  if (!p->ok) return -1;
  double lo = HUGE_VAL, hi = -HUGE_VAL;
  for (int k = 0; k < p->np; k++) { if (p->x[k] < lo) lo = p->x[k]; if (p->x[k] > hi) hi = p->x[k]; }
  if (p->np) { range[0] = lo; range[1] = hi; }
  return p->nb;
}
API void piecePoly_clearFixed(pp_t *p) { p->nf = 0; }
API void piecePoly_addFixed(pp_t *p, int32_t n, double x, double y)
{ p->fx = realloc(p->fx, sizeof(fix_t) * (p->nf + 1)); p->fx[p->nf++] = (fix_t){ n, 0, x, y }; }
API int32_t piecePoly_deleteFixed(pp_t *p, int32_t n, double x, double y)
{
  for (int i = 0; i < p->nf; i++) if (p->fx[i].n == n && p->fx[i].x == x && p->fx[i].y == y) { p->fx[i] = p->fx[--p->nf]; return 1; }
  return 0;
}
