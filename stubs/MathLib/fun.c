/* Stand-in for the maker's native MathLib.dll: the functions that ModuleFun.vb declares, apart
   from the scalar special functions (fun_special.c) and the fraction and high-precision numbers
   (fun_hp.c): handles, Data2D tables, text files, statistics and normality tests, smoothing,
   polynomials, linear equations, lending rate, FFT, integration, ODE45, TSP and shortest paths.
   Polynomial coefficients run from the highest power down (a0*x^n + ... + an). */
#include "mathlib.h"
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <float.h>
#include <gsl/gsl_statistics.h>
#include <gsl/gsl_sort.h>
#include <gsl/gsl_cdf.h>
#include <gsl/gsl_poly.h>
#include <gsl/gsl_fft_complex.h>
#include <gsl/gsl_integration.h>
#include <gsl/gsl_odeiv2.h>
#include <gsl/gsl_multifit.h>
#include <gsl/gsl_linalg.h>

/* ---------- handles ---------- */
typedef struct hnd { uint64_t magic; struct hnd *prev, *next; void (*fin)(void *); } hnd;
#define HMAGIC 0x4d4c48414e444c45ull
#define HSZ ((sizeof(hnd) + 15) & ~(size_t)15)
static hnd head = {0, &head, &head, 0};
void *ml_handle(size_t size, void (*fin)(void *)) {
  hnd *h = calloc(1, HSZ + size);
  h->magic = HMAGIC; h->fin = fin;
  h->next = head.next; h->prev = &head; head.next->prev = h; head.next = h;
  return (char *)h + HSZ;
}
API void api_FreeHandle(void *p) {
  if (!p) return;
  for (hnd *h = head.next; h != &head; h = h->next)
    if ((char *)h + HSZ == (char *)p) {
      if (h->fin) h->fin(p);
      h->prev->next = h->next; h->next->prev = h->prev; h->magic = 0; free(h);
      return;
    }
}
API void api_FreeAllHandle(void) { while (head.next != &head) api_FreeHandle((char *)head.next + HSZ); }
API void api_copy(double *a, double *b, int32_t n) { memmove(b, a, sizeof(double) * (n > 0 ? n : 0)); }

/* ---------- Data2D ---------- */
typedef struct { int32_t r, c; double *v; } d2;
static void d2_fin(void *p) { free(((d2 *)p)->v); }
API void *api_Data2D_Create(int32_t m, int32_t n) {
  if (m < 0 || n < 0) return NULL;
  d2 *d = ml_handle(sizeof(d2), d2_fin);
  d->r = m; d->c = n; d->v = calloc((size_t)m * n + 1, sizeof(double));
  return d;
}
API int32_t api_Data2D_GetRowNum(d2 *d) { return d ? d->r : 0; }
API int32_t api_Data2D_GetColNum(d2 *d) { return d ? d->c : 0; }
API void api_Data2D_SetRowValue(d2 *d, int32_t i, double *v) { if (i >= 0 && i < d->r) memcpy(d->v + (size_t)i * d->c, v, sizeof(double) * d->c); }
API void api_Data2D_GetRowValue(d2 *d, int32_t i, double *v) { if (i >= 0 && i < d->r) memcpy(v, d->v + (size_t)i * d->c, sizeof(double) * d->c); }
API void api_Data2D_GetColValue(d2 *d, int32_t j, double *v) { if (j >= 0 && j < d->c) for (int i = 0; i < d->r; i++) v[i] = d->v[(size_t)i * d->c + j]; }
API void api_Data2D_SetValue(d2 *d, double *v) { memcpy(d->v, v, sizeof(double) * d->r * d->c); }
API void api_Data2D_GetValue(d2 *d, double *v) { memcpy(v, d->v, sizeof(double) * d->r * d->c); }
API void api_Data2D_GetMinMax(d2 *d, double *mn, double *mx) {
  size_t n = (size_t)d->r * d->c;
  *mn = n ? d->v[0] : NAN; *mx = *mn;
  for (size_t i = 1; i < n; i++) { if (d->v[i] < *mn) *mn = d->v[i]; if (d->v[i] > *mx) *mx = d->v[i]; }
}

/* ---------- text files ---------- */
/* a text file has no NUL byte in its first 5000 bytes (the very last byte read is not checked) */
API int32_t file_fileIsTXT(const char *path) {
  FILE *f = fopen(path, "rb");
  if (!f) return 0;
  unsigned char b[5000];
  size_t n = fread(b, 1, sizeof b, f);
  fclose(f);
  for (size_t i = 0; i + 1 < n; i++) if (!b[i]) return 0;
  return 1;
}
/* winToUbuntu 1: CRLF -> LF; 0: lone LF -> CRLF */
API int32_t file_transTxT(const char *src, const char *dst, uint8_t winToUbuntu) {
  FILE *f = fopen(src, "rb"), *g;
  if (!f) return 0;
  if (!(g = fopen(dst, "wb"))) { fclose(f); return 0; }
  int c, prev = 0;
  while ((c = fgetc(f)) != EOF) {
    if (winToUbuntu) {
      if (prev == '\r' && c != '\n') fputc('\r', g);
      if (c != '\r') fputc(c, g);
    } else {
      if (c == '\n' && prev != '\r') fputc('\r', g);
      fputc(c, g);
    }
    prev = c;
  }
  if (winToUbuntu && prev == '\r') fputc('\r', g);
  fclose(f);
  return fclose(g) == 0;
}

/* ---------- statistics ---------- */
static double *sorted(const double *x, int n) { double *s = malloc(sizeof(double) * (n > 0 ? n : 1)); memcpy(s, x, sizeof(double) * n); gsl_sort(s, 1, n); return s; }
API double data_calcDataMean(double *x, int32_t n) { return gsl_stats_mean(x, 1, n); }
API double data_calcDataMedian(double *x, int32_t n) { double *s = sorted(x, n), r = gsl_stats_median_from_sorted_data(s, 1, n); free(s); return r; }
API double data_calcDataStd(double *x, int32_t n) { return gsl_stats_sd(x, 1, n); }
API double data_calcDataSkewness(double *x, int32_t n) { return gsl_stats_skew(x, 1, n); }
/* excess kurtosis (0 for a normal sample) */
API double data_calcDataKurtosis(double *x, int32_t n) { return gsl_stats_kurtosis(x, 1, n); }
API double data_calcMeanAngle(double *x, int32_t n) {
  double s = 0, c = 0;
  for (int i = 0; i < n; i++) { s += sin(x[i]); c += cos(x[i]); }
  return atan2(s, c);
}
/* Jarque-Bera: returns the p-value (chi-square, 2 degrees of freedom) */
API double data_normTestByJarqueBera(double *x, int32_t n) {
  double m = gsl_stats_mean(x, 1, n), m2 = 0, m3 = 0, m4 = 0;
  for (int i = 0; i < n; i++) { double d = x[i] - m; m2 += d * d; m3 += d * d * d; m4 += d * d * d * d; }
  m2 /= n; m3 /= n; m4 /= n;
  double S = m3 / pow(m2, 1.5), K = m4 / (m2 * m2), jb = n / 6.0 * (S * S + (K - 3) * (K - 3) / 4);
  return exp(-jb / 2);
}
/* Anderson-Darling with estimated mean and sd: returns the p-value (D'Agostino-Stephens) */
API double data_normTestByAndersonDarling(double *x, int32_t n) {
  double *s = sorted(x, n), m = gsl_stats_mean(s, 1, n), sd = gsl_stats_sd(s, 1, n), a = 0;
  for (int i = 0; i < n; i++)
    a += (2 * i + 1) * (log(gsl_cdf_ugaussian_P((s[i] - m) / sd)) + log(gsl_cdf_ugaussian_Q((s[n - 1 - i] - m) / sd)));
  free(s);
  a = (-n - a / n) * (1 + 0.75 / n + 2.25 / ((double)n * n));
  if (a >= 0.6) return exp(1.2937 - 5.709 * a + 0.0186 * a * a);
  if (a >= 0.34) return exp(0.9177 - 4.279 * a - 1.38 * a * a);
  if (a >= 0.2) return 1 - exp(-8.318 + 42.796 * a - 59.938 * a * a);
  return 1 - exp(-13.436 + 101.14 * a - 223.73 * a * a);
}
/* Shapiro-Wilk (Royston 1995), or Shapiro-Francia (Royston 1993) when isSF */
API int32_t data_normTestByShapiroWilk(double *x, int32_t n, double *p, double *W, double *U, double *sig, uint8_t isSF) {
  if (n < 3) return 0;
  double *s = sorted(x, n), *m = malloc(sizeof(double) * n), *a = malloc(sizeof(double) * n), ssq = 0, mean = gsl_stats_mean(s, 1, n), ss = 0, num = 0;
  for (int i = 0; i < n; i++) { m[i] = gsl_cdf_ugaussian_Pinv((i + 1 - 0.375) / (n + 0.25)); ssq += m[i] * m[i]; ss += (s[i] - mean) * (s[i] - mean); }
  double mu, sg, w, z, u = 1 / sqrt(n), ln = log(n);
  if (isSF) {
    for (int i = 0; i < n; i++) num += m[i] * s[i];
    w = num * num / (ssq * ss);
    double v = log(ln);
    mu = -1.2725 + 1.0521 * (v - ln); sg = 1.0308 - 0.26758 * (v + 2 / ln);
    z = (log(1 - w) - mu) / sg; *p = gsl_cdf_ugaussian_Q(z);
  } else {
    double an = m[n - 1] / sqrt(ssq) + 0.221157 * u - 0.147981 * u * u - 2.071190 * pow(u, 3) + 4.434685 * pow(u, 4) - 2.706056 * pow(u, 5), phi;
    if (n > 5) {
      double an1 = m[n - 2] / sqrt(ssq) + 0.042981 * u - 0.293762 * u * u - 1.752461 * pow(u, 3) + 5.682633 * pow(u, 4) - 3.582633 * pow(u, 5);
      phi = (ssq - 2 * m[n - 1] * m[n - 1] - 2 * m[n - 2] * m[n - 2]) / (1 - 2 * an * an - 2 * an1 * an1);
      for (int i = 0; i < n; i++) a[i] = m[i] / sqrt(phi);
      a[n - 2] = an1; a[1] = -an1;
    } else {
      phi = (ssq - 2 * m[n - 1] * m[n - 1]) / (1 - 2 * an * an);
      for (int i = 0; i < n; i++) a[i] = m[i] / sqrt(phi);
    }
    a[n - 1] = an; a[0] = -an;
    if (n == 3) a[0] = -(a[2] = sqrt(0.5)), a[1] = 0;
    for (int i = 0; i < n; i++) num += a[i] * s[i];
    w = num * num / ss;
    if (w > 1) w = 1;
    if (n == 3) {
      *p = 6 / M_PI * (asin(sqrt(w)) - asin(sqrt(0.75))); if (*p < 0) *p = 0;
      mu = 0; sg = 1; z = gsl_cdf_ugaussian_Qinv(*p);
    } else {
      double y;
      if (n <= 11) {
        double g = 0.459 * n - 2.273;
        y = -log(g - log(1 - w));
        mu = 0.5440 - 0.39978 * n + 0.025054 * n * n - 0.0006714 * pow(n, 3);
        sg = exp(1.3822 - 0.77857 * n + 0.062767 * n * n - 0.0020322 * pow(n, 3));
      } else {
        y = log(1 - w);
        mu = -1.5861 - 0.31082 * ln - 0.083751 * ln * ln + 0.0038915 * pow(ln, 3);
        sg = exp(-0.4803 - 0.082676 * ln + 0.0030302 * ln * ln);
      }
      z = (y - mu) / sg; *p = gsl_cdf_ugaussian_Q(z);
    }
  }
  *W = w; *U = z; *sig = sg;
  free(s); free(m); free(a);
  return 1;
}

/* ---------- curves and smoothing ---------- */
/* cubic Hermite curve from p1 to p2 with end tangents n1, n2: outPointNum points of dataDim values */
API void data_calcSmoothLineIn2Point(double *p1, double *p2, double *n1, double *n2, int32_t dim, int32_t np, double *out) {
  for (int i = 0; i < np; i++) {
    double t = np > 1 ? (double)i / (np - 1) : 0, t2 = t * t, t3 = t2 * t;
    double h00 = 2 * t3 - 3 * t2 + 1, h10 = t3 - 2 * t2 + t, h01 = -2 * t3 + 3 * t2, h11 = t3 - t2;
    for (int k = 0; k < dim; k++) out[i * dim + k] = h00 * p1[k] + h10 * n1[k] + h01 * p2[k] + h11 * n2[k];
  }
}
/* Weighted moving average down each column of a row x col table (row-major), repeated smoothNum
   times. Window half-width = radius rows (radius < 0: about row/50, at least 1); the kernel is
   1 - (d/(R+1))^weight; x holds one weight per row unless it is a single 0 or 2e300 slot (then
   col is the whole length and every row weighs 1). */
API void api_DataSmooth(double *data, double *x, double radius, double weight, int32_t smoothNum, int32_t row, int32_t col) {
  int noW = (x[0] == 0 || x[0] >= 1e300) && row > 0 && col % row == 0 && col >= row;
  int nc = noW ? col / row : col, R = radius < 0 ? (row / 50 > 1 ? row / 50 : 1) : (int)lround(radius);
  if (weight <= 0) weight = 2;
  double *t = malloc(sizeof(double) * (row > 0 ? row : 1));
  for (int it = 0; it < (smoothNum > 0 ? smoothNum : 1); it++)
    for (int j = 0; j < nc; j++) {
      for (int i = 0; i < row; i++) {
        double s = 0, ws = 0;
        for (int k = i - R; k <= i + R; k++) {
          if (k < 0 || k >= row) continue;
          double w = (1 - pow(fabs((double)(k - i)) / (R + 1), weight)) * (noW ? 1 : x[k]);
          s += w * data[(size_t)k * nc + j]; ws += w;
        }
        t[i] = ws != 0 ? s / ws : data[(size_t)i * nc + j];
      }
      for (int i = 0; i < row; i++) data[(size_t)i * nc + j] = t[i];
    }
  free(t);
}
/* asymmetric sine of amplitude A about the level s: the rising half-wave lasts wl, the falling wr
   (period wl + wr), t = 0 at the trough */
API void math_calcUnsymSin(double A, double s, double wl, double wr, double *t, double *y, int32_t n) {
  double T = wl + wr;
  for (int i = 0; i < n; i++) {
    double u = fmod(t[i], T); if (u < 0) u += T;
    y[i] = s - A * cos(u < wl ? M_PI * u / wl : M_PI * (1 + (u - wl) / wr));
  }
}

/* ---------- polynomials and equations ---------- */
API void math_polyValue(double *a, double *x, double *y, int32_t an, int32_t xn) {
  for (int i = 0; i < xn; i++) { double s = 0; for (int k = 0; k < an; k++) s = s * x[i] + a[k]; y[i] = s; }
}
/* least squares fit of degree aSize-1; returns the residual sum of squares */
API double math_polyFit(double *x, double *y, double *a, int32_t n, int32_t an) {
  if (n < 1 || an < 1) return NAN;
  gsl_matrix *X = gsl_matrix_alloc(n, an), *cov = gsl_matrix_alloc(an, an);
  gsl_vector *Y = gsl_vector_alloc(n), *c = gsl_vector_alloc(an);
  for (int i = 0; i < n; i++) { double p = 1; for (int k = an - 1; k >= 0; k--) { gsl_matrix_set(X, i, k, p); p *= x[i]; } gsl_vector_set(Y, i, y[i]); }
  gsl_multifit_linear_workspace *w = gsl_multifit_linear_alloc(n, an);
  double chi = NAN;
  gsl_multifit_linear(X, Y, c, cov, &chi, w);
  for (int k = 0; k < an; k++) a[k] = gsl_vector_get(c, k);
  gsl_multifit_linear_free(w); gsl_matrix_free(X); gsl_matrix_free(cov); gsl_vector_free(Y); gsl_vector_free(c);
  return chi;
}
API int32_t math_solvePolyRoot(double *a, int32_t n, double *re, double *im) {
  int s = 0;
  while (s < n && a[s] == 0) s++;
  int deg = n - s - 1;
  if (deg < 1) return 0;
  double *c = malloc(sizeof(double) * (deg + 1)), *z = malloc(sizeof(double) * 2 * deg);
  for (int k = 0; k <= deg; k++) c[k] = a[n - 1 - k];
  gsl_poly_complex_workspace *w = gsl_poly_complex_workspace_alloc(deg + 1);
  int ok = gsl_poly_complex_solve(c, deg + 1, w, z) == 0;
  gsl_poly_complex_workspace_free(w);
  for (int k = 0; ok && k < deg; k++) { re[k] = z[2 * k]; im[k] = z[2 * k + 1]; }
  free(c); free(z);
  return ok ? deg : 0;
}
/* A X = B for an m x n matrix A (least squares through SVD when not square); X is n x bn */
static int lsq(const double *a, int m, int n, const double *b, int bn, double *x) {
  if (m < 1 || n < 1) return 0;
  int r = m > n ? m : n;
  gsl_matrix *A = gsl_matrix_calloc(r, n), *V = gsl_matrix_alloc(n, n);
  gsl_vector *S = gsl_vector_alloc(n), *wk = gsl_vector_alloc(n), *B = gsl_vector_calloc(r), *X = gsl_vector_alloc(n);
  for (int i = 0; i < m; i++) for (int j = 0; j < n; j++) gsl_matrix_set(A, i, j, a[i * n + j]);
  int ok = gsl_linalg_SV_decomp(A, V, S, wk) == 0;
  double tol = gsl_vector_get(S, 0) * 1e-13 * r;
  for (int j = 0; j < n; j++) if (gsl_vector_get(S, j) < tol) gsl_vector_set(S, j, 0);
  for (int c = 0; ok && c < bn; c++) {
    for (int i = 0; i < m; i++) gsl_vector_set(B, i, b[i * bn + c]);
    gsl_linalg_SV_solve(A, V, S, B, X);
    for (int j = 0; j < n; j++) x[j * bn + c] = gsl_vector_get(X, j);
  }
  gsl_matrix_free(A); gsl_matrix_free(V); gsl_vector_free(S); gsl_vector_free(wk); gsl_vector_free(B); gsl_vector_free(X);
  return ok;
}
API int32_t math_solveLineEqu(double *a, int32_t ar, int32_t ac, double *b, int32_t br, int32_t bc, double *x) {
  return br == ar && lsq(a, ar, ac, b, bc, x);
}
API void api_solveLineEquation(double *a, double *b, int32_t am, int32_t an, int32_t bn, double *x) { lsq(a, am, an, b, bn, x); }
/* position from distances to known 3D points: weighted Gauss-Newton on sum w (|x-p|-d)^2,
   with step halving */
static double pose_cost(const double *P, const double *d, const double *w, int n, const double *x) {
  double c = 0;
  for (int i = 0; i < n; i++) {
    double r = sqrt(pow(x[0] - P[3 * i], 2) + pow(x[1] - P[3 * i + 1], 2) + pow(x[2] - P[3 * i + 2], 2)) - d[i];
    c += w[i] * r * r;
  }
  return c;
}
API void pose_locationBy3D(double *P, double *d, double *w, int32_t n, double *xyz) {
  double x[3] = {0, 0, 0}, ws = 0;
  for (int i = 0; i < n; i++) { for (int k = 0; k < 3; k++) x[k] += w[i] * P[3 * i + k]; ws += w[i]; }
  for (int k = 0; k < 3; k++) x[k] = ws ? x[k] / ws : 0;
  x[2] += 1e-3;
  for (int it = 0; it < 200; it++) {
    double J[9] = {0}, g[3] = {0}, dx[3], c0 = pose_cost(P, d, w, n, x), t = 1, y[3];
    for (int i = 0; i < n; i++) {
      double v[3], r = 0;
      for (int k = 0; k < 3; k++) { v[k] = x[k] - P[3 * i + k]; r += v[k] * v[k]; }
      r = sqrt(r); if (r < 1e-300) continue;
      for (int k = 0; k < 3; k++) v[k] /= r;
      for (int k = 0; k < 3; k++) { g[k] += w[i] * v[k] * (r - d[i]); for (int l = 0; l < 3; l++) J[3 * k + l] += w[i] * v[k] * v[l]; }
    }
    if (!lsq(J, 3, 3, g, 1, dx)) break;
    do { for (int k = 0; k < 3; k++) y[k] = x[k] - t * dx[k]; t /= 2; } while (pose_cost(P, d, w, n, y) > c0 && t > 1e-10);
    double s = fabs(x[0] - y[0]) + fabs(x[1] - y[1]) + fabs(x[2] - y[2]);
    memcpy(x, y, sizeof x);
    if (s < 1e-14 * (1 + fabs(x[0]) + fabs(x[1]) + fabs(x[2]))) break;
  }
  memcpy(xyz, x, sizeof x);
}
/* (hyper)sphere through m points of dimension n: |p|^2 = 2 c.p + k by least squares;
   c gets the centre and then the radius, which is also returned (-1 on failure) */
API double math_supersphereFit(double *data, int32_t m, int32_t n, double *c) {
  double *A = malloc(sizeof(double) * m * (n + 1)), *b = malloc(sizeof(double) * m), r = -1;
  for (int i = 0; i < m; i++) {
    b[i] = 0;
    for (int k = 0; k < n; k++) { A[i * (n + 1) + k] = 2 * data[i * n + k]; b[i] += data[i * n + k] * data[i * n + k]; }
    A[i * (n + 1) + n] = 1;
  }
  if (lsq(A, m, n + 1, b, 1, c)) {
    double s = c[n];
    for (int k = 0; k < n; k++) s += c[k] * c[k];
    if (s >= 0) r = c[n] = sqrt(s);
  }
  free(A); free(b);
  return r;
}
/* yearly rate r with sum_i a_i (1+r)^(n+1-year_i) = s (deposits at the start of each year,
   s at the start of year n+1); NaN when no rate fits */
static double lend_f(int *yr, double *a, int k, int n, double r) { double v = 0; for (int i = 0; i < k; i++) v += a[i] * pow(1 + r, n + 1 - yr[i]); return v; }
API double math_lendingRate(int32_t *yr, double *a, double s, int32_t k, int32_t n) {
  double lo = -1 + 1e-12, hi = 1;
  int inc = lend_f(yr, a, k, n, hi) > lend_f(yr, a, k, n, lo);
  while ((lend_f(yr, a, k, n, hi) < s) == inc && hi < 1e6) hi *= 2;
  if ((lend_f(yr, a, k, n, lo) < s) != inc || (lend_f(yr, a, k, n, hi) < s) == inc) return NAN;
  for (int i = 0; i < 200; i++) { double m = (lo + hi) / 2; if ((lend_f(yr, a, k, n, m) < s) == inc) lo = m; else hi = m; }
  return (lo + hi) / 2;
}

/* ---------- FFT ---------- */
static void fft(double *z, size_t n, size_t stride, int inv) {
  gsl_fft_complex_wavetable *t = gsl_fft_complex_wavetable_alloc(n);
  gsl_fft_complex_workspace *w = gsl_fft_complex_workspace_alloc(n);
  if (inv) gsl_fft_complex_inverse(z, stride, n, t, w); else gsl_fft_complex_forward(z, stride, n, t, w);
  gsl_fft_complex_wavetable_free(t); gsl_fft_complex_workspace_free(w);
}
static void fft1(double *x, int xn, double *y, int yn, double *rx, double *ry, int inv) {
  if (xn < 1) return;
  double *z = malloc(sizeof(double) * 2 * xn);
  for (int i = 0; i < xn; i++) { z[2 * i] = x[i]; z[2 * i + 1] = i < yn ? y[i] : 0; }
  fft(z, xn, 1, inv);
  for (int i = 0; i < xn; i++) { rx[i] = z[2 * i]; ry[i] = z[2 * i + 1]; }
  free(z);
}
API void data_FFT(double *x, int32_t xn, double *y, int32_t yn, double *rx, double *ry) { fft1(x, xn, y, yn, rx, ry, 0); }
API void data_InvFFT(double *x, int32_t xn, double *y, int32_t yn, double *rx, double *ry) { fft1(x, xn, y, yn, rx, ry, 1); }
/* keep the band minF..maxF (Hz, sampling rate fs); other bins are multiplied by `zero` */
API void data_FilterByFFT(double *x, double *y, double minF, double maxF, double fs, double zero, int32_t n) {
  if (n < 1) return;
  double *z = malloc(sizeof(double) * 2 * n);
  for (int i = 0; i < n; i++) { z[2 * i] = x[i]; z[2 * i + 1] = 0; }
  fft(z, n, 1, 0);
  for (int k = 0; k < n; k++) {
    double f = (k <= n / 2 ? k : n - k) * fs / n;
    if (f < minF || f > maxF) { z[2 * k] *= zero; z[2 * k + 1] *= zero; }
  }
  fft(z, n, 1, 1);
  for (int i = 0; i < n; i++) y[i] = z[2 * i];
  free(z);
}
static void fft2(double *xr, double *xi, int r, int c, int hasIm, double *yr, double *yi, int inv) {
  if (r < 1 || c < 1) return;
  double *z = malloc(sizeof(double) * 2 * r * c);
  for (int i = 0; i < r * c; i++) { z[2 * i] = xr[i]; z[2 * i + 1] = hasIm ? xi[i] : 0; }
  for (int i = 0; i < r; i++) fft(z + 2 * i * c, c, 1, inv);
  for (int j = 0; j < c; j++) fft(z + 2 * j, r, c, inv);
  for (int i = 0; i < r * c; i++) { yr[i] = z[2 * i]; yi[i] = z[2 * i + 1]; }
  free(z);
}
API void data_FFT2D(double *xr, double *xi, int32_t r, int32_t c, int32_t xin, double *yr, double *yi, int32_t th) { fft2(xr, xi, r, c, xin > 0, yr, yi, 0); }
API void data_InvFFT2D(double *xr, double *xi, int32_t r, int32_t c, int32_t xin, double *yr, double *yi, int32_t th) { fft2(xr, xi, r, c, xin > 0, yr, yi, 1); }

/* ---------- integration and ODE ---------- */
typedef double (*funptr)(double *);
static double call_f(double x, void *p) { return ((funptr)p)(&x); }
/* adaptive quadrature (infinite ends allowed); n > 0 asks for n-point Gauss-Legendre instead */
API double math_Integral1D(funptr f, double a, double b, int32_t n) {
  gsl_function F = {call_f, (void *)f};
  double r = NAN, e;
  if (n > 0 && isfinite(a) && isfinite(b)) {
    gsl_integration_glfixed_table *t = gsl_integration_glfixed_table_alloc(n);
    r = gsl_integration_glfixed(&F, a, b, t);
    gsl_integration_glfixed_table_free(t);
    return r;
  }
  gsl_integration_workspace *w = gsl_integration_workspace_alloc(2000);
  if (isinf(a) && isinf(b)) gsl_integration_qagi(&F, 1e-12, 1e-10, 2000, w, &r, &e);
  else if (isinf(b)) gsl_integration_qagiu(&F, a, 1e-12, 1e-10, 2000, w, &r, &e);
  else if (isinf(a)) gsl_integration_qagil(&F, b, 1e-12, 1e-10, 2000, w, &r, &e);
  else gsl_integration_qags(&F, a, b, 1e-12, 1e-10, 2000, w, &r, &e);
  gsl_integration_workspace_free(w);
  return r;
}
typedef void (*odeptr)(double, double *, double *);
static int ode_f(double x, const double y[], double dy[], void *p) { ((odeptr)p)(x, (double *)y, dy); return GSL_SUCCESS; }
/* Runge-Kutta-Fehlberg 4(5) from (x0, y0) through the points outX[0..num-1]; row i of outY
   (num x yn) is y at outX[i] */
API void math_SolveODE45(odeptr f, double x0, double *y0, int32_t yn, double *outX, double *outY, int32_t num, double minStep) {
  gsl_odeiv2_system sys = {ode_f, NULL, (size_t)yn, (void *)f};
  double h = minStep > 0 ? minStep : 1e-3, x = x0, *y = malloc(sizeof(double) * yn);
  if (num > 0 && outX[0] < x0) h = -h;
  gsl_odeiv2_driver *d = gsl_odeiv2_driver_alloc_y_new(&sys, gsl_odeiv2_step_rkf45, h, 1e-10, 1e-10);
  memcpy(y, y0, sizeof(double) * yn);
  for (int i = 0; i < num; i++) {
    if (outX[i] != x && gsl_odeiv2_driver_apply(d, &x, outX[i], y) != GSL_SUCCESS)
      for (int k = 0; k < yn; k++) y[k] = NAN;
    memcpy(outY + (size_t)i * yn, y, sizeof(double) * yn);
  }
  gsl_odeiv2_driver_free(d); free(y);
}

/* ---------- travelling salesman ---------- */
static double tour_len(const double *w, int n, const int *t, int closed) {
  double s = 0;
  for (int i = 0; i + 1 < n; i++) s += w[t[i] * n + t[i + 1]];
  return closed && n > 1 ? s + w[t[n - 1] * n + t[0]] : s;
}
/* nearest neighbour from every start, then 2-opt; t gets the best tour, length returned */
static double tsp_solve(const double *w, int n, int *t) {
  int *c = malloc(sizeof(int) * n), *used = malloc(sizeof(int) * n);
  double best = INFINITY;
  for (int s = 0; s < n && s < 10; s++) {
    memset(used, 0, sizeof(int) * n);
    c[0] = s; used[s] = 1;
    for (int i = 1; i < n; i++) {
      int b = -1;
      for (int j = 0; j < n; j++) if (!used[j] && (b < 0 || w[c[i - 1] * n + j] < w[c[i - 1] * n + b])) b = j;
      c[i] = b; used[b] = 1;
    }
    for (int imp = 1; imp;) {
      imp = 0;
      for (int i = 1; i < n - 1; i++)
        for (int j = i + 1; j < n; j++) {
          int a = c[i - 1], b = c[i], d = c[j], e = c[(j + 1) % n];
          double delta = w[a * n + d] + w[b * n + e] - w[a * n + b] - w[d * n + e];
          if (delta < -1e-12) {
            double old = tour_len(w, n, c, 1);
            for (int l = i, r = j; l < r; l++, r--) { int q = c[l]; c[l] = c[r]; c[r] = q; }
            if (tour_len(w, n, c, 1) < old - 1e-12) imp = 1;
            else for (int l = i, r = j; l < r; l++, r--) { int q = c[l]; c[l] = c[r]; c[r] = q; }
          }
        }
    }
    double L = tour_len(w, n, c, 1);
    if (L < best) { best = L; memcpy(t, c, sizeof(int) * n); }
  }
  free(c); free(used);
  return best;
}
typedef struct { int n; double *w, best; int *path; } tsp;
static void tsp_fin(void *p) { tsp *t = p; free(t->w); free(t->path); }
static tsp *tsp_new(int n) {
  if (n < 1) return NULL;
  tsp *t = ml_handle(sizeof(tsp), tsp_fin);
  t->n = n; t->w = malloc(sizeof(double) * n * n); t->path = malloc(sizeof(int) * n);
  return t;
}
static tsp *tsp_init(tsp *t) { if (t) t->best = tsp_solve(t->w, t->n, t->path); return t; }
static tsp *tsp_pos(const double *p, int n, int dim) {
  tsp *t = tsp_new(n);
  if (!t) return NULL;
  for (int i = 0; i < n; i++) for (int j = 0; j < n; j++) {
    double s = 0; for (int k = 0; k < dim; k++) s += (p[i * dim + k] - p[j * dim + k]) * (p[i * dim + k] - p[j * dim + k]);
    t->w[i * n + j] = sqrt(s);
  }
  return tsp_init(t);
}
API void *api_TSP_initBy3DPosition(double *xyz, int32_t n) { return tsp_pos(xyz, n, 3); }
API void *api_TSP_initBy2DPosition(double *xy, int32_t n) { return tsp_pos(xy, n, 2); }
API void *api_TSP_initByWeight(double *w, int32_t n) {
  tsp *t = tsp_new(n);
  if (t) memcpy(t->w, w, sizeof(double) * n * n);
  return tsp_init(t);
}
static int *key_order(const double *v, int n) {
  size_t *p = malloc(sizeof(size_t) * n);
  int *o = malloc(sizeof(int) * n);
  gsl_sort_index(p, v, 1, n);
  for (int i = 0; i < n; i++) o[i] = (int)p[i];
  free(p);
  return o;
}
/* var: one key per point, the tour visits the points in increasing key order (closed tour) */
API double api_TSP_calcTSPError(tsp *t, double *var) {
  int *o = key_order(var, t->n);
  double L = tour_len(t->w, t->n, o, 1);
  if (L < t->best) { t->best = L; memcpy(t->path, o, sizeof(int) * t->n); }
  free(o);
  return L;
}
/* best closed tour found, 1-based, first point repeated at the end (n+1 values) */
API void api_TSP_getPath(tsp *t, int32_t *out) {
  for (int i = 0; i < t->n; i++) out[i] = t->path[i] + 1;
  out[t->n] = t->path[0] + 1;
}
/* length of the open path through the 1-based point ids; NaN for an id out of range */
API double api_TSP_clacTSP(double *p, int32_t n, int32_t dim, int32_t *id, int32_t k) {
  double s = 0;
  for (int i = 0; i < k; i++) if (id[i] < 1 || id[i] > n) return NAN;
  for (int i = 0; i + 1 < k; i++) {
    double d = 0;
    for (int j = 0; j < dim; j++) { double q = p[(id[i] - 1) * dim + j] - p[(id[i + 1] - 1) * dim + j]; d += q * q; }
    s += sqrt(d);
  }
  return s;
}
/* weight matrix n x n; path gets the closed tour 1-based (n+1 values); DBL_MAX on failure */
API double api_Prog_SolveTSP(double *w, int32_t *runType, double *path, int32_t n, int32_t nRun, int32_t th) {
  if (n < 2) return DBL_MAX;
  for (int i = 0; i < n * n; i++) if (!isfinite(w[i])) return DBL_MAX;
  int *t = malloc(sizeof(int) * n);
  double L = tsp_solve(w, n, t);
  for (int i = 0; i < n; i++) path[i] = t[i] + 1;
  path[n] = t[0] + 1;
  free(t);
  return L;
}

/* ---------- shortest path ---------- */
/* graph of nv nodes, edges (ea -> eb, ew); Bellman-Ford from s to e, path into out (node
   indexes), returns node count (0 if unreachable or a negative cycle) */
static int bellman(int nv, int ne, const int *ea, const int *eb, const double *ew, int s, int e, int *out, double *dist) {
  double *d = malloc(sizeof(double) * nv);
  int *pr = malloc(sizeof(int) * nv), k = 0;
  for (int i = 0; i < nv; i++) d[i] = INFINITY, pr[i] = -1;
  d[s] = 0;
  for (int it = 0; it < nv; it++) {
    int ch = 0;
    for (int j = 0; j < ne; j++) if (d[ea[j]] + ew[j] < d[eb[j]]) { d[eb[j]] = d[ea[j]] + ew[j]; pr[eb[j]] = ea[j]; ch = 1; }
    if (!ch) break;
    if (it == nv - 1) { free(d); free(pr); return 0; }
  }
  if (isfinite(d[e])) {
    for (int v = e; v >= 0 && k <= nv; v = pr[v]) { out[k++] = v; if (v == s) break; }
    for (int i = 0; i < k / 2; i++) { int q = out[i]; out[i] = out[k - 1 - i]; out[k - 1 - i] = q; }
    *dist = d[e];
  }
  free(d); free(pr);
  return k;
}
typedef struct { int nv, ne, s, e, *ea, *eb, *ids, *path, plen; double *ew, best; } spg;
static void sp_fin(void *p) { spg *g = p; free(g->ea); free(g->eb); free(g->ids); free(g->path); free(g->ew); }
static spg *sp_new(int nv, int ne) {
  spg *g = ml_handle(sizeof(spg), sp_fin);
  g->nv = nv; g->ne = ne; g->ea = malloc(sizeof(int) * (ne + 1)); g->eb = malloc(sizeof(int) * (ne + 1));
  g->ew = malloc(sizeof(double) * (ne + 1)); g->ids = malloc(sizeof(int) * (nv + 1)); g->path = malloc(sizeof(int) * (nv + 1));
  return g;
}
static int cmpi(const void *a, const void *b) { return (*(int *)a > *(int *)b) - (*(int *)a < *(int *)b); }
static int id_index(const int *ids, int nv, int id) { int *p = bsearch(&id, ids, nv, sizeof(int), cmpi); return p ? (int)(p - ids) : -1; }
/* edge list (undirected: each edge both ways) with node ids of the caller's own */
static spg *sp_edges(const int *a, const int *b, const double *w, int n, int s, int e) {
  int *all = malloc(sizeof(int) * 2 * (n + 1)), nv = 0;
  for (int i = 0; i < n; i++) { all[2 * i] = a[i]; all[2 * i + 1] = b[i]; }
  qsort(all, 2 * n, sizeof(int), cmpi);
  for (int i = 0; i < 2 * n; i++) if (!nv || all[i] != all[nv - 1]) all[nv++] = all[i];
  spg *g = sp_new(nv, 2 * n);
  memcpy(g->ids, all, sizeof(int) * nv); free(all);
  for (int i = 0; i < n; i++) {
    int p = id_index(g->ids, nv, a[i]), q = id_index(g->ids, nv, b[i]);
    g->ea[2 * i] = p; g->eb[2 * i] = q; g->ea[2 * i + 1] = q; g->eb[2 * i + 1] = p; g->ew[2 * i] = g->ew[2 * i + 1] = w[i];
  }
  g->s = id_index(g->ids, nv, s); g->e = id_index(g->ids, nv, e);
  return g;
}
/* weight matrix row x col: entry (i,j) is the edge i -> j; 0 (off the diagonal), a negative or
   non-finite value, or one of 1e300 and more means no edge */
static spg *sp_matrix(const double *w, int r, int c, int s, int e) {
  int nv = r > c ? r : c, ne = 0;
  spg *g = sp_new(nv, r * c);
  for (int i = 0; i < nv; i++) g->ids[i] = i;
  for (int i = 0; i < r; i++) for (int j = 0; j < c; j++) {
    double v = w[i * c + j];
    if (i == j || !(v > 0) || v >= 1e300) continue;
    g->ea[ne] = i; g->eb[ne] = j; g->ew[ne++] = v;
  }
  g->ne = ne; g->s = s >= 0 && s < nv ? s : -1; g->e = e >= 0 && e < nv ? e : -1;
  return g;
}
static uint8_t sp_run(spg *g, int32_t *out, int32_t *size, double *dist) {
  int *p = malloc(sizeof(int) * (g->nv + 1)), k;
  *size = 0;
  if (g->s < 0 || g->e < 0) { free(p); return 250; }
  k = bellman(g->nv, g->ne, g->ea, g->eb, g->ew, g->s, g->e, p, dist);
  for (int i = 0; i < k; i++) out[i] = g->ids[p[i]];
  *size = k; free(p);
  return k ? 0 : 3;
}
API uint8_t progMinimumDistance1(int32_t *a, int32_t *b, double *w, int32_t n, int32_t s, int32_t e, int32_t *out, int32_t *size, double *dist) {
  spg *g = sp_edges(a, b, w, n, s, e);
  uint8_t r = sp_run(g, out, size, dist);
  api_FreeHandle(g);
  return r;
}
API uint8_t progMinimumDistance2(double *w, int32_t r, int32_t c, int32_t s, int32_t e, int32_t *out, int32_t *size, double *dist) {
  spg *g = sp_matrix(w, r, c, s, e);
  uint8_t st = sp_run(g, out, size, dist);
  api_FreeHandle(g);
  return st;
}
static spg *sp_ready(spg *g) {
  if (g->s < 0 || g->e < 0) { api_FreeHandle(g); return NULL; }
  int sz;
  g->best = INFINITY;
  if (sp_run(g, g->path, &sz, &g->best) == 0) g->plen = sz;
  for (int i = 0; i < sz; i++) g->path[i] = id_index(g->ids, g->nv, g->path[i]);
  return g;
}
API void *progSP_Create(int32_t *a, int32_t *b, double *w, int32_t n, int32_t s, int32_t e) { return sp_ready(sp_edges(a, b, w, n, s, e)); }
API void *progSP_Create2(double *w, int32_t r, int32_t c, int32_t s, int32_t e) { return sp_ready(sp_matrix(w, r, c, s, e)); }
/* var: one priority per node; from the start the walk goes to the unvisited neighbour of the
   highest priority until the end is reached. Returns the length (1e300 when it gets stuck). */
API double progSP_calcSPError(spg *g, double *var) {
  char *seen = calloc(g->nv, 1);
  int *p = malloc(sizeof(int) * (g->nv + 1)), k = 0, v = g->s;
  double L = 0;
  p[k++] = v; seen[v] = 1;
  while (v != g->e) {
    int bj = -1;
    for (int j = 0; j < g->ne; j++)
      if (g->ea[j] == v && !seen[g->eb[j]] && (bj < 0 || var[g->eb[j]] > var[g->eb[bj]])) bj = j;
    if (bj < 0) { L = 1e300; break; }
    v = g->eb[bj]; L += g->ew[bj]; p[k++] = v; seen[v] = 1;
  }
  if (L < g->best) { g->best = L; g->plen = k; memcpy(g->path, p, sizeof(int) * k); }
  free(seen); free(p);
  return L;
}
/* best path found: node ids (0-based for the matrix form); returns the node count */
API int32_t progSP_getPath(spg *g, int32_t *out) {
  for (int i = 0; i < g->plen; i++) out[i] = g->ids[g->path[i]];
  return g->plen;
}
