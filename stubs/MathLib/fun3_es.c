/* Stand-in for the maker's native MathLib.dll: formula search (api_ES_*, api_AutoES_*) of
   ModuleExpressSearch.vb. A plain stand-in for the maker's formula search engine: it does not
   search formula shapes.
   - AutoES fits y as a linear combination of the given x columns (plus a constant), choosing the
     columns by greedy forward selection with GSL least squares, and reports each chosen term as a
     result handle.
   - ES fits the transformed y, T(y), by one rational shape F = (c0 + sum a_j t_j) / (1 + sum b_j t_j)
     with varNum numerator columns chosen greedily and 0, 1 or 2 of them (search types Fractional1,
     2, 3) also in the denominator. The fit is linear least squares on T*(1 + sum b t) = c0 + sum a t,
     reweighted by 1/D^2 for up to the solver's loop count (the solver's error and eps end it
     early). The best candidates of the last column choice (at most limitCandidateNum) that meet the
     squared-error or correlation limit become results; the best one is always kept. The bird
     (swarm) parameters are kept on the handle but this stand-in has no swarm to use them. */
#include "fun3.h"
#include <gsl/gsl_multifit.h>
#include <gsl/gsl_statistics.h>

typedef struct { double c; int i; } term_t;         /* coefficient and column (-1: the constant 1) */
typedef struct { double info[7]; int col, na, nb; term_t t[]; } esr_t; /* searchType, yType, varNum, addY, mulY, squaredError, R; numerator then denominator terms */
typedef struct {
  int n, k, nres, maxVar, maxExpr, fresh, cand, bird[3], solIter, solLoop; volatile int stop; uint64_t searched;
  double *X, *y, err, c0, limErr, limR, solEr, solEps; esr_t **res, *best;
} es_t;
static esr_t *newres(int na, int nb)
{ esr_t *r = calloc(1, sizeof(esr_t) + sizeof(term_t) * (na + nb)); r->na = na; r->nb = nb; return r; }
static void clearres(es_t *e)
{ for (int i = 0; i < e->nres; i++) free(e->res[i]); e->nres = 0; free(e->best); e->best = NULL; }
static void es_fin(es_t *e) { clearres(e); free(e->X); free(e->y); free(e->res); }
API void *api_AutoES_Create(void) { es_t *e = NEW3(es_t, es_fin); e->err = 1e300; return e; }
API void *api_ES_Create(void)
{ es_t *e = api_AutoES_Create(); e->cand = 1; e->limErr = 1e300; e->solLoop = 16; e->solEps = 1e-9; return e; }
API void *api_ES_Clone(es_t *s)
{ /* the data, limits and parameters; no results */
  es_t *e = api_ES_Create(); if (!s) return e;
  memcpy(&e->n, &s->n, offsetof(es_t, stop)); e->nres = 0;
  e->limErr = s->limErr; e->limR = s->limR; e->solEr = s->solEr; e->solEps = s->solEps;
  e->X = s->X ? dup3(s->X, s->n * s->k) : NULL; e->y = s->y ? dup3(s->y, s->n) : NULL;
  return e;
}
static void addcol(es_t *e, const double *x, int n, int reset)
{
  if (reset || e->n != n) { e->k = 0; e->n = n; }
  e->X = realloc(e->X, sizeof(double) * n * (e->k + 1)); memcpy(e->X + (size_t)n * e->k++, x, sizeof(double) * n);
}
API void api_AutoES_AddX(es_t *e, const double *x, int32_t n, int32_t first) { addcol(e, x, n, first); }
API void api_ES_AddOriginalData(es_t *e, const double *x, int32_t n) { addcol(e, x, n, 0); }
/* api_ES_SetY closes a data set: the next api_ES_AddX starts the columns afresh */
API void api_ES_AddX(es_t *e, const double *x, int32_t n) { addcol(e, x, n, e->fresh); e->fresh = 0; }
API void api_AutoES_SetY(es_t *e, const double *y, int32_t n) { free(e->y); e->y = dup3(y, n); e->n = n; }
API void api_ES_SetY(es_t *e, const double *y, int32_t n) { api_AutoES_SetY(e, y, n); e->fresh = 1; }
API void api_AutoES_SetLimitCondition(es_t *e, int32_t varNum, int32_t exprNum, double er, int32_t cand) { e->maxVar = varNum; e->maxExpr = exprNum; }
API void api_ES_SetLimitCondition(es_t *e, double squaredError, double correlationR, int32_t cand)
{ e->limErr = squaredError; e->limR = correlationR; e->cand = cand > 0 ? cand : 1; }
API void api_ES_SetBirdParam(es_t *e, int32_t iterSum, int32_t birdNum, uint8_t repeatNum)
{ e->bird[0] = iterSum; e->bird[1] = birdNum; e->bird[2] = repeatNum; }
API void api_ES_SetSolverParam(es_t *e, int32_t iterSum, int32_t loopNum, double er, double eps)
{ e->solIter = iterSum; e->solLoop = loopNum; e->solEr = er; e->solEps = eps; }
API void api_AutoES_Stop(es_t *e) { e->stop = 1; }
API void api_ES_Stop(es_t *e) { e->stop = 1; }

/* least squares of b on the p columns of the n x p row-major A (rows scaled by sqrt(w) if w) */
static double lsq(const double *A, const double *b, const double *w, int n, int p, double *c)
{
  gsl_matrix *M = gsl_matrix_alloc(n, p), *cv = gsl_matrix_alloc(p, p);
  gsl_vector *v = gsl_vector_alloc(n), *x = gsl_vector_alloc(p);
  for (int i = 0; i < n; i++) {
    double s = w ? sqrt(w[i]) : 1; gsl_vector_set(v, i, s * b[i]);
    for (int j = 0; j < p; j++) gsl_matrix_set(M, i, j, s * A[(size_t)i * p + j]);
  }
  double chi = 1e300; size_t rank;
  gsl_multifit_linear_workspace *ws = gsl_multifit_linear_alloc(n, p);
  if (!gsl_multifit_linear_tsvd(M, v, 1e-12, x, cv, &chi, &rank, ws)) for (int j = 0; j < p; j++) c[j] = gsl_vector_get(x, j);
  else chi = 1e300;
  gsl_multifit_linear_free(ws); gsl_matrix_free(M); gsl_matrix_free(cv); gsl_vector_free(v); gsl_vector_free(x);
  return isfinite(chi) ? chi : 1e300;
}
#define XC(e, j, i) ((e)->X[(size_t)(j) * (e)->n + (i)])
/* least squares of y on the columns sel[0..m-1] and a constant; returns the squared error */
static double fit(const es_t *e, const double *y, const int *sel, int m, double *c)
{
  double *A = malloc(sizeof(double) * e->n * (m + 1));
  for (int i = 0; i < e->n; i++) { A[(size_t)i * (m + 1)] = 1; for (int j = 0; j < m; j++) A[(size_t)i * (m + 1) + j + 1] = XC(e, sel[j], i); }
  double s = lsq(A, y, NULL, e->n, m + 1, c); free(A); return s;
}
static void search(es_t *e, const double *y, int maxTerms, double type, double ytype)
{
  e->stop = 0; e->err = 1e300;
  clearres(e);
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
    esr_t *r = e->res[q] = newres(1, 1);   /* the term mulY * t(col) + addY */
    double R = sst > 0 && e->err < sst ? sqrt(1 - e->err / sst) : 0;
    double in[7] = { type, ytype, sel[q] + 1, q ? 0 : best[0], best[q + 1], e->err, R };
    memcpy(r->info, in, sizeof in); r->col = sel[q];
    r->t[0] = (term_t){ 1, sel[q] }; r->t[1] = (term_t){ 1, -1 };
  }
  free(sel); free(c); free(best);
}
API void api_AutoES_Search(es_t *e) { search(e, e->y, e->maxExpr, 0, 0); }

/* the y transforms T of ES_ZoomYType_E and their inverses */
static double zoom(int t, double y)
{
  switch (t) {
  case 1: return exp(y); case 2: return log(y); case 3: return sqrt(y); case 4: return log(y / (1 - y));
  case 100: return asin(y); case 101: return acos(y); case 102: return atanh(y);
  }
  return y;
}
static double unzoom(int t, double g)
{
  switch (t) {
  case 1: return log(g); case 2: return exp(g); case 3: return g * g; case 4: return 1 / (1 + exp(-g));
  case 100: return sin(g); case 101: return cos(g); case 102: return tanh(g);
  }
  return g;
}
/* F of a result at row i: numerator over denominator */
static double frac(const es_t *e, const esr_t *r, int i)
{
  double s[2] = { 0, 0 };
  for (int q = 0; q < r->na + r->nb; q++) {
    int j = r->t[q].i; if (j >= e->k) return NAN;
    s[q >= r->na] += r->t[q].c * (j < 0 ? 1 : XC(e, j, i));
  }
  return s[0] / s[1];
}
/* the rational fit of T by the m terms (column col[t], in the denominator when den[t]); c gets
   c0 and one coefficient per term; returns the squared error of T - F */
static double ffit(es_t *e, const double *T, const int *col, const int *den, int m, double *c)
{
  int n = e->n, p = 1 + m, nb = 0, loops;
  for (int t = 0; t < m; t++) nb += den[t];
  loops = nb ? (e->solLoop > 0 ? e->solLoop : 1) : 1;
  if (nb && e->solIter > 0 && e->solIter < loops) loops = e->solIter;
  double *A = malloc(sizeof(double) * n * p), *w = malloc(sizeof(double) * n), *cc = malloc(sizeof(double) * p), best = 1e300, prev = 1e300;
  for (int i = 0; i < n; i++) {
    double *a = A + (size_t)i * p; a[0] = 1; w[i] = 1;
    for (int t = 0; t < m; t++) a[1 + t] = (den[t] ? -T[i] : 1) * XC(e, col[t], i);
  }
  for (int it = 0; it < loops && !e->stop; it++) {
    if (lsq(A, T, w, n, p, cc) >= 1e300) break;
    e->searched++;
    double s = 0;
    for (int i = 0; i < n && s < 1e300; i++) {
      double N = cc[0], D = 1;
      for (int t = 0; t < m; t++) *(den[t] ? &D : &N) += cc[1 + t] * XC(e, col[t], i);
      if (fabs(D) < 1e-12) s = 1e300; else { s += (T[i] - N / D) * (T[i] - N / D); w[i] = 1 / (D * D); }
    }
    if (!isfinite(s)) s = 1e300;
    if (s < best) { best = s; memcpy(c, cc, sizeof(double) * p); }
    if (s >= 1e300 || best <= e->solEr || fabs(prev - s) <= e->solEps * s) break;
    prev = s;
  }
  free(A); free(w); free(cc);
  return best;
}
typedef struct { double err; int j, d; double *c; } cand_t;
static int candcmp(const void *a, const void *b) { return cmp3(&((const cand_t *)a)->err, &((const cand_t *)b)->err); }
static esr_t *mkres(es_t *e, const double *T, const int *col, const int *den, int m, const double *c, double err, int type, int yt)
{
  int nb = 0, na = 1; for (int t = 0; t < m; t++) nb += den[t];
  esr_t *r = newres(1 + m - nb, 1 + nb);
  r->t[0] = (term_t){ c[0], -1 }; r->t[1 + m - nb] = (term_t){ 1, -1 }; r->col = col[0];
  for (int t = 0, d = 1; t < m; t++) r->t[den[t] ? 1 + m - nb + d++ : na++] = (term_t){ c[1 + t], col[t] };
  double *f = malloc(sizeof(double) * e->n);
  for (int i = 0; i < e->n; i++) f[i] = frac(e, r, i);
  double R = gsl_stats_correlation(T, 1, f, 1, e->n); free(f);
  double in[7] = { type, yt, m, 0, 1, err, isfinite(R) ? R : 0 };
  memcpy(r->info, in, sizeof in);
  return r;
}
/* greedy choice of varNum terms, each a column in the numerator or (at most 0, 1, 2 of them by
   the search type) in the denominator */
static void esearch(es_t *e, const double *y, int varNum, int type, int yt)
{ /* a job's handle is searched once: a stop that came before its thread began still holds */
  clearres(e);
  if (!y || e->n < 2 || e->k < 1) return;
  int n = e->n, s = type == 1 ? 1 : type == 2 ? 2 : 0, m = varNum < 1 ? 1 : varNum > 2 * e->k ? 2 * e->k : varNum;
  if (1 + m > n) m = n - 1;
  double *T = malloc(sizeof(double) * n);
  for (int i = 0; i < n; i++) if (!isfinite(T[i] = zoom(yt, y[i]))) { free(T); return; }
  int *col = calloc(m, sizeof(int)), *den = calloc(m, sizeof(int)), nc = 0, nden = 0;
  cand_t *cd = calloc(2 * e->k, sizeof(cand_t)); double *c = malloc(sizeof(double) * (m + 1));
  for (int q = 0; q < m && !e->stop; q++) {
    int bj = -1, bd = 0; double be = 1e300;
    for (int j = 0; j < e->k && !e->stop; j++) for (int d = 0; d <= (nden < s); d++) {
      int used = 0; for (int u = 0; u < q; u++) used |= col[u] == j && den[u] == d;
      if (used) continue;
      col[q] = j; den[q] = d; double er = ffit(e, T, col, den, q + 1, c);
      if (er < be) { be = er; bj = j; bd = d; }
      if (q == m - 1 && er < 1e300) { cd[nc++] = (cand_t){ er, j, d, c }; c = malloc(sizeof(double) * (m + 1)); }
    }
    if (bj < 0) { nc = 0; break; }
    col[q] = bj; den[q] = bd; nden += bd;
  }
  qsort(cd, nc, sizeof(cand_t), candcmp);
  esr_t **rs = malloc(sizeof(esr_t *) * (nc + 1)); int nr = 0;
  for (int q = 0; q < nc; q++) {
    col[m - 1] = cd[q].j; den[m - 1] = cd[q].d;
    esr_t *r = mkres(e, T, col, den, m, cd[q].c, cd[q].err, type, yt);
    if (!q) { esr_t *b = newres(r->na, r->nb); memcpy(b, r, sizeof(esr_t) + sizeof(term_t) * (r->na + r->nb)); __atomic_store_n(&e->best, b, __ATOMIC_RELEASE); }
    if (nr < e->cand && (r->info[5] <= e->limErr || r->info[6] >= e->limR)) rs[nr++] = r; else free(r);
  }
  for (int q = 0; q < 2 * e->k; q++) free(cd[q].c);
  free(e->res); e->res = rs; __atomic_store_n(&e->nres, nr, __ATOMIC_RELEASE);   /* published last: a poller sees none before */
  free(T); free(col); free(den); free(cd); free(c);
}
API void api_ES_Search(es_t *e, int32_t num, int32_t funtype, int32_t ytype)
{ /* without a y of its own, the last column added is the target and the others are the x */
  if (e->y) { esearch(e, e->y, num, funtype, ytype); return; }
  if (e->k < 2) return;
  e->k--; esearch(e, e->X + (size_t)e->n * e->k, num, funtype, ytype); e->k++;
}
/* the result's y on the rows of this handle: y = T^-1(mulY * F + addY) */
API void api_ES_CalExpress(es_t *e, esr_t *r, double *y)
{
  for (int i = 0; i < e->n; i++) y[i] = r ? unzoom((int)r->info[1], r->info[4] * frac(e, r, i) + r->info[3]) : NAN;
}
/* the fraction's terms: max(varNum, 1) + 1 slots each for a, aIndex (numerator) and b, bIndex
   (denominator); index -1 is the constant 1, a zero coefficient an unused slot */
API void api_ES_GetResultForTwoIndex(esr_t *r, double *a, int32_t *ai, double *b, int32_t *bi)
{
  if (!r) return;
  int v = (int)r->info[2], slots = (v > 1 ? v : 1) + 1;
  for (int q = 0; q < slots; q++) {
    a[q] = q < r->na ? r->t[q].c : 0; ai[q] = q < r->na ? r->t[q].i : -1;
    b[q] = q < r->nb ? r->t[r->na + q].c : 0; bi[q] = q < r->nb ? r->t[r->na + q].i : -1;
  }
}
API void api_AutoES_CalExpress(es_t *e, double *y)
{
  for (int i = 0; i < e->n; i++) {
    double s = e->c0; for (int q = 0; q < e->nres; q++) if (e->res[q]->col < e->k) s += e->res[q]->info[4] * XC(e, e->res[q]->col, i);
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
{ /* ES: the best fit of the search; AutoES: the last term chosen closes the fit and carries its error */
  esr_t *r = e->best ? e->best : e->nres ? e->res[e->nres - 1] : NULL;
  if (!r) { v[0] = 255; return NULL; }
  memcpy(v, r->info, sizeof r->info); return r;
}
