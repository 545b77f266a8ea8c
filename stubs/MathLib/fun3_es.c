/* Stand-in for the maker's native MathLib.dll: formula search (api_ES_*, api_AutoES_*) of
   ModuleExpressSearch.vb. A plain stand-in for the maker's formula search engine: it does not
   search formula shapes; it fits y as a linear combination of the given x columns (plus a
   constant), choosing the columns by greedy forward selection with GSL least squares, and
   reports each chosen term as a result handle. */
#include "fun3.h"
#include <gsl/gsl_multifit.h>

typedef struct { double info[7]; int col; } esr_t;   /* searchType, yType, varNum, addY, mulY, squaredError, R */
typedef struct {
  int n, k, nres, maxVar, maxExpr; volatile int stop; uint64_t searched;
  double *X, *y, err, c0; esr_t **res;
} es_t;
static void es_fin(es_t *e) { for (int i = 0; i < e->nres; i++) free(e->res[i]); free(e->X); free(e->y); free(e->res); }
API void *api_AutoES_Create(void) { es_t *e = NEW3(es_t, es_fin); e->err = 1e300; return e; }
static void addcol(es_t *e, const double *x, int n, int reset)
{
  if (reset || e->n != n) { e->k = 0; e->n = n; }
  e->X = realloc(e->X, sizeof(double) * n * (e->k + 1)); memcpy(e->X + (size_t)n * e->k++, x, sizeof(double) * n);
}
API void api_AutoES_AddX(es_t *e, const double *x, int32_t n, int32_t first) { addcol(e, x, n, first); }
API void api_ES_AddOriginalData(es_t *e, const double *x, int32_t n) { addcol(e, x, n, 0); }
API void api_AutoES_SetY(es_t *e, const double *y, int32_t n) { free(e->y); e->y = dup3(y, n); e->n = n; }
API void api_AutoES_SetLimitCondition(es_t *e, int32_t varNum, int32_t exprNum, double er, int32_t cand) { e->maxVar = varNum; e->maxExpr = exprNum; }
API void api_AutoES_Stop(es_t *e) { e->stop = 1; }
API void api_ES_Stop(es_t *e) { e->stop = 1; }

/* least squares of y on the columns sel[0..m-1] and a constant; returns the squared error */
static double fit(const es_t *e, const double *y, const int *sel, int m, double *c)
{
  gsl_matrix *A = gsl_matrix_alloc(e->n, m + 1), *cv = gsl_matrix_alloc(m + 1, m + 1);
  gsl_vector *b = gsl_vector_alloc(e->n), *x = gsl_vector_alloc(m + 1);
  for (int i = 0; i < e->n; i++) {
    gsl_matrix_set(A, i, 0, 1); gsl_vector_set(b, i, y[i]);
    for (int j = 0; j < m; j++) gsl_matrix_set(A, i, j + 1, e->X[(size_t)sel[j] * e->n + i]);
  }
  double chi = 1e300; size_t rank;
  gsl_multifit_linear_workspace *w = gsl_multifit_linear_alloc(e->n, m + 1);
  if (!gsl_multifit_linear_tsvd(A, b, 1e-12, x, cv, &chi, &rank, w)) for (int j = 0; j <= m; j++) c[j] = gsl_vector_get(x, j);
  gsl_multifit_linear_free(w); gsl_matrix_free(A); gsl_matrix_free(cv); gsl_vector_free(b); gsl_vector_free(x);
  return isfinite(chi) ? chi : 1e300;
}
static void search(es_t *e, const double *y, int maxTerms, double type, double ytype)
{
  e->stop = 0; e->err = 1e300;
  for (int i = 0; i < e->nres; i++) free(e->res[i]);
  e->nres = 0;
  if (!y || e->n < 2 || e->k < 1) return;
  if (maxTerms < 1 || maxTerms > e->k) maxTerms = e->k;
  if (maxTerms > e->n - 1) maxTerms = e->n - 1;
  int *sel = calloc(maxTerms + 1, sizeof(int)), m = 0; double *c = calloc(maxTerms + 2, sizeof(double)), *best = calloc(maxTerms + 2, sizeof(double));
  double my = 0, sst = 0; for (int i = 0; i < e->n; i++) my += y[i] / e->n;
  for (int i = 0; i < e->n; i++) sst += (y[i] - my) * (y[i] - my);
  while (m < maxTerms && !e->stop) {
    int bj = -1; double be = e->err;
    for (int j = 0; j < e->k && !e->stop; j++) {
      int used = 0; for (int q = 0; q < m; q++) used |= sel[q] == j;
      if (used) continue;
      sel[m] = j; double s = fit(e, y, sel, m + 1, c); e->searched++;
      if (s < be) { be = s; bj = j; memcpy(best, c, sizeof(double) * (m + 2)); }
    }
    if (bj < 0) break;
    sel[m++] = bj; e->err = be;
  }
  e->c0 = m ? best[0] : my;
  e->res = realloc(e->res, sizeof(esr_t *) * (m + 1)); e->nres = m;
  for (int q = 0; q < m; q++) {
    esr_t *r = e->res[q] = calloc(1, sizeof(esr_t));
    double R = sst > 0 && e->err < sst ? sqrt(1 - e->err / sst) : 0;
    double in[7] = { type, ytype, sel[q] + 1, q ? 0 : best[0], best[q + 1], e->err, R };
    memcpy(r->info, in, sizeof in); r->col = sel[q];
  }
  free(sel); free(c); free(best);
}
API void api_AutoES_Search(es_t *e) { search(e, e->y, e->maxExpr, 0, 0); }
API void api_ES_Search(es_t *e, int32_t num, int32_t funtype, int32_t ytype)
{ /* without a y of its own, the last column added is the target and the others are the x */
  if (e->y) { search(e, e->y, num, funtype, ytype); return; }
  if (e->k < 2) return;
  e->k--; search(e, e->X + (size_t)e->n * e->k, num, funtype, ytype); e->k++;
}
API void api_AutoES_CalExpress(es_t *e, double *y)
{
  for (int i = 0; i < e->n; i++) {
    double s = e->c0; for (int q = 0; q < e->nres; q++) if (e->res[q]->col < e->k) s += e->res[q]->info[4] * e->X[(size_t)e->res[q]->col * e->n + i];
    y[i] = s;
  }
}
API int32_t api_AutoES_GetResult(es_t *e, double *info, double *h)
{
  int n = e->maxExpr > 0 && e->nres > e->maxExpr + 1 ? e->maxExpr + 1 : e->nres;
  for (int q = 0; q < n; q++) { info[q] = e->res[q]->info[4]; h[q] = (double)(uintptr_t)e->res[q]; }
  return n;
}
API void api_ES_GetResultInfo(esr_t *r, double *v) { memcpy(v, r->info, sizeof r->info); }
API uint64_t api_AutoES_GetSearchNum(es_t *e) { return e->searched; }
API uint64_t api_ES_GetSearchNum(es_t *e) { return e->searched; }
API double api_AutoES_GetError(es_t *e) { return e->err; }
API int32_t api_ES_GetResultNum(es_t *e) { return e->nres; }
API void *api_ES_GetResultByIndex(es_t *e, int32_t i, double *v)
{ if (i < 0 || i >= e->nres) return NULL; memcpy(v, e->res[i]->info, sizeof e->res[i]->info); return e->res[i]; }
API void *api_ES_GetBestResult(es_t *e, double *v)
{ /* the last term chosen closes the best fit; its record carries the fit's error */
  if (!e->nres) { v[0] = 255; return NULL; }
  memcpy(v, e->res[e->nres - 1]->info, sizeof e->res[0]->info); return e->res[e->nres - 1];
}
