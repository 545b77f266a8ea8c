/* Stand-in for the maker's native MathLib.dll: support vector machines (svm_*) of SVMModule.vb.
   A plain stand-in for the maker's SVM trainer: a small two-class trainer (simplified SMO) on the
   samples given, labels y of sign +/-1, with the kernels named in ClassSVM_c.SetType. The score is
   the share of training samples classified right. */
#include "fun3.h"

typedef struct {
  int type, dim, m, ny, iter, lp; volatile int stop; double o[3], C, b, score, limit;
  double *x, *y, *a, *w, *K;   /* x: m rows of dim; K: a precomputed m x m kernel (svm_setKernelData) */
} svm_t;
static void svm_fin(svm_t *s) { free(s->x); free(s->y); free(s->a); free(s->w); free(s->K); }
API void *svm_create(void) { svm_t *s = NEW3(svm_t, svm_fin); s->o[0] = s->o[1] = s->o[2] = 1; s->C = 1e6; s->iter = 1000; return s; }
API void svm_setXDim(svm_t *s, int32_t n) { s->dim = n; }
API void svm_setType(svm_t *s, int32_t t) { s->type = t; }
API int32_t svm_getType(svm_t *s) { return s->type; }
API void svm_setOther(svm_t *s, const double *v, double C) { memcpy(s->o, v, sizeof s->o); s->C = C; }
API void svm_getOther(svm_t *s, double *v) { memcpy(v, s->o, sizeof s->o); }
API void svm_setData(svm_t *s, const double *x, const double *y, int32_t m, int32_t n)
{ free(s->x); free(s->y); free(s->K); s->K = NULL; s->x = dup3(x, m * n); s->y = dup3(y, m); s->m = s->ny = m; s->dim = n; }
API void svm_setY(svm_t *s, const double *y, int32_t n) { free(s->y); s->y = dup3(y, n); s->ny = n; if (s->m > n) s->m = 0; free(s->K); s->K = NULL; }
API void svm_addX(svm_t *s, const double *x, int32_t n)
{ if (s->ny > 0 && s->m >= s->ny) s->m = 0;
  s->dim = n; s->x = realloc(s->x, sizeof(double) * n * (s->m + 1)); memcpy(s->x + (size_t)n * s->m++, x, sizeof(double) * n); }
API void svm_limit(svm_t *s, double sc, int32_t num, int32_t lp) { s->limit = sc; if (num > 0) s->iter = num; s->lp = lp; }
API int32_t svm_setKernelData(svm_t *s, const double *y, int32_t yn, const double *k, int32_t kn)
{
  if (yn != kn || yn < 1) return 0;
  free(s->y); free(s->K); s->y = dup3(y, yn); s->K = dup3(k, yn * kn); s->m = s->ny = yn; return 1;
}
static double kf(const svm_t *s, const double *u, const double *v)
{
  double d = 0, q = 0, g = s->o[0], c = s->o[1], p = s->o[2];
  for (int i = 0; i < s->dim; i++) { d += u[i] * v[i]; q += (u[i] - v[i]) * (u[i] - v[i]); }
  double r = sqrt(q);
  switch (s->type) {
  case 1: return exp(-g * q);
  case 2: return pow(g * d + c, p);
  case 3: return exp(-g * r);
  case 4: return tanh(g * d + c);
  case 5: return 1 - q / (q + c);
  case 6: return sqrt(q + c * c);
  case 7: return 1 / sqrt(q + c * c);
  case 8: return r < g ? 2 / M_PI * acos(r / g) - 2 / M_PI * r / g * sqrt(1 - r * r / (g * g)) : 0;
  case 9: return r < g ? 1 - 1.5 * r / g + 0.5 * pow(r / g, 3) : 0;
  case 10: return 1 / (1 + q / (g * g));
  default: return d;
  }
}
static double K(const svm_t *s, int i, int j) { return s->K ? s->K[i * s->m + j] : kf(s, s->x + i * s->dim, s->x + j * s->dim); }
static double fx(const svm_t *s, int i) { double f = s->b; for (int j = 0; j < s->m; j++) if (s->a[j]) f += s->a[j] * s->y[j] * K(s, j, i); return f; }
static double score(svm_t *s) { int ok = 0; for (int i = 0; i < s->m; i++) ok += (fx(s, i) >= 0) == (s->y[i] > 0); return s->m ? (double)ok / s->m : 0; }
API double svm_solve(svm_t *s)
{
  if (s->ny < s->m) s->m = s->ny;
  int m = s->m; if (m < 2 || !s->y || (!s->x && !s->K)) return 0;
  s->stop = 0; s->b = 0; free(s->a); s->a = calloc(m, sizeof(double));
  const double tol = 1e-6; unsigned seed = 1;
  for (int it = 0, still = 0; it < s->iter && still < 10 && !s->stop; it++) {
    int ch = 0;
    for (int i = 0; i < m; i++) {
      double Ei = fx(s, i) - s->y[i];
      if (!((s->y[i] * Ei < -tol && s->a[i] < s->C) || (s->y[i] * Ei > tol && s->a[i] > 0))) continue;
      int j = rand_r(&seed) % (m - 1); if (j >= i) j++;
      double Ej = fx(s, j) - s->y[j], ai = s->a[i], aj = s->a[j], L, H;
      if (s->y[i] != s->y[j]) { L = fmax(0, aj - ai); H = fmin(s->C, s->C + aj - ai); }
      else { L = fmax(0, ai + aj - s->C); H = fmin(s->C, ai + aj); }
      double eta = 2 * K(s, i, j) - K(s, i, i) - K(s, j, j);
      if (L >= H || eta >= 0) continue;
      double nj = fmin(H, fmax(L, aj - s->y[j] * (Ei - Ej) / eta));
      if (fabs(nj - aj) < 1e-9) continue;
      double ni = ai + s->y[i] * s->y[j] * (aj - nj);
      double b1 = s->b - Ei - s->y[i] * (ni - ai) * K(s, i, i) - s->y[j] * (nj - aj) * K(s, i, j);
      double b2 = s->b - Ej - s->y[i] * (ni - ai) * K(s, i, j) - s->y[j] * (nj - aj) * K(s, j, j);
      s->a[i] = ni; s->a[j] = nj; s->b = ni > 0 && ni < s->C ? b1 : nj > 0 && nj < s->C ? b2 : (b1 + b2) / 2; ch++;
    }
    still = ch ? 0 : still + 1;
    if (it % 10 == 0) { s->score = score(s); if (s->limit > 0 && s->score >= s->limit) break; }
  }
  if (s->x && s->dim > 0) {                                /* weights of the linear kernel */
    free(s->w); s->w = calloc(s->dim, sizeof(double));
    for (int j = 0; j < m; j++) for (int k = 0; k < s->dim; k++) s->w[k] += s->a[j] * s->y[j] * s->x[j * s->dim + k];
  }
  return s->score = score(s);
}
API void svm_stop(svm_t *s) { s->stop = 1; }
API double svm_getScore(svm_t *s) { return s->score; }
API double svm_predict(svm_t *s, const double *x, int32_t flag)
{
  double f = s->b;
  if (s->type == 0 && s->w && !s->a) for (int k = 0; k < s->dim; k++) f += s->w[k] * x[k];
  else for (int j = 0; s->a && s->x && j < s->m; j++) f += s->a[j] * s->y[j] * kf(s, s->x + j * s->dim, x);
  return flag ? (f >= 0 ? 1 : -1) : f;
}
API void svm_getA(svm_t *s, double *a) { for (int i = 0; i < s->m; i++) a[i] = s->a ? s->a[i] : 0; }
API void svm_getW(svm_t *s, double *w) { for (int i = 0; i < s->dim; i++) w[i] = s->w ? s->w[i] : 0; }
API void svm_getY(svm_t *s, double *y) { if (s->y) memcpy(y, s->y, sizeof(double) * s->m); }
API void svm_getX(svm_t *s, double *x, int32_t i) { if (s->x && i >= 0 && i < s->m) memcpy(x, s->x + i * s->dim, sizeof(double) * s->dim); }
API double svm_getB(svm_t *s) { return s->b; }
API void svm_setB(svm_t *s, double b) { s->b = b; }
API void svm_setA(svm_t *s, const double *a, int32_t n) { free(s->a); s->a = dup3(a, n); }
API void svm_setW(svm_t *s, const double *w, int32_t n) { free(s->w); s->w = dup3(w, n); s->dim = n; free(s->a); s->a = NULL; }
