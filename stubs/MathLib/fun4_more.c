/* Stand-in for the maker's native MathLib.dll: data functions of ModuleFun.vb and ModuleFun2.vb
   that the first files left out: sort with positions, normal QQ data, the amplitude spectrum for
   plotting (GSL's real FFT) and derivatives of sampled data by three-point differences. */
#include "mathlib.h"
#include <stdlib.h>
#include <string.h>
#include <gsl/gsl_statistics.h>
#include <gsl/gsl_sort.h>
#include <gsl/gsl_cdf.h>
#include <gsl/gsl_fft_real.h>

/* sorts data in place (ascending when ascendingOrder is non-zero, stable); outIndex[i] is the
   0-based position in the input of the i-th sorted value */
static const double *srt_key; static int srt_dir;
static int srt_cmp(const void *a, const void *b)
{
  int i = *(const int32_t *)a, j = *(const int32_t *)b; double x = srt_key[i], y = srt_key[j];
  int c = (x > y) - (x < y);
  return c ? srt_dir * c : i - j;
}
API void data_sort(double *data, int32_t n, int32_t *outIndex, uint8_t ascendingOrder)
{
  if (n <= 0) return;
  double *c = malloc(sizeof(double) * n); memcpy(c, data, sizeof(double) * n);
  for (int i = 0; i < n; i++) outIndex[i] = i;
  srt_key = c; srt_dir = ascendingOrder ? 1 : -1;
  qsort(outIndex, n, sizeof(int32_t), srt_cmp);
  for (int i = 0; i < n; i++) data[i] = c[outIndex[i]];
  free(c);
}

/* normal QQ data: x the sorted data, realP the empirical probabilities (i - 0.5)/n, preP the
   normal probabilities of x under the sample mean and standard deviation; returns n, 0 on fault */
API int32_t data_normQQData(const double *data, int32_t n, double *x, double *realP, double *preP)
{
  if (n < 2) return 0;
  memcpy(x, data, sizeof(double) * n); gsl_sort(x, 1, n);
  double m = gsl_stats_mean(x, 1, n), s = gsl_stats_sd_m(x, 1, n, m);
  if (!(s > 0) || !isfinite(s)) return 0;
  for (int i = 0; i < n; i++) { realP[i] = (i + 0.5) / n; preP[i] = gsl_cdf_gaussian_P(x[i] - m, s); }
  return n;
}

/* one-sided amplitude spectrum of xn samples taken at fs: rx the frequencies k fs / xn, ry the
   amplitudes (|X_0|/xn, 2|X_k|/xn, |X_{xn/2}|/xn for even xn); returns the count xn/2 + 1 */
API int32_t data_plotFFT(const double *x, int32_t xn, double fs, double *rx, double *ry)
{
  if (xn < 2 || !(fs > 0)) return 0;
  double *d = malloc(sizeof(double) * xn); memcpy(d, x, sizeof(double) * xn);
  gsl_fft_real_wavetable *t = gsl_fft_real_wavetable_alloc(xn);
  gsl_fft_real_workspace *w = gsl_fft_real_workspace_alloc(xn);
  gsl_fft_real_transform(d, 1, xn, t, w);   /* halfcomplex: d[0], then (re, im) pairs */
  gsl_fft_real_wavetable_free(t); gsl_fft_real_workspace_free(w);
  int m = xn / 2 + 1;
  for (int k = 0; k < m; k++) {
    double re = k ? d[2 * k - 1] : d[0], im = k && 2 * k < xn ? d[2 * k] : 0;
    rx[k] = k * fs / xn;
    ry[k] = hypot(re, im) / xn * (k && 2 * k != xn ? 2 : 1);
  }
  free(d);
  return m;
}

/* derivative of y at x[i] through the parabola of the three points i-1, i, i+1 (at the ends the
   first or last three points); dy[i] for n >= 3 points, a plain difference for n = 2 */
static double d3(const double *x, const double *y, int i, int a)
{
  double x0 = x[a], x1 = x[a + 1], x2 = x[a + 2], t = x[i];
  return y[a] * (2 * t - x1 - x2) / ((x0 - x1) * (x0 - x2)) + y[a + 1] * (2 * t - x0 - x2) / ((x1 - x0) * (x1 - x2))
       + y[a + 2] * (2 * t - x0 - x1) / ((x2 - x0) * (x2 - x1));
}
API void data_calcDataDiffByUnSameDh(const double *x, const double *y, double *dy, int32_t n)
{
  if (n == 2) dy[0] = dy[1] = (y[1] - y[0]) / (x[1] - x[0]);
  if (n < 3) return;
  for (int i = 0; i < n; i++) dy[i] = d3(x, y, i, i == 0 ? 0 : i == n - 1 ? n - 3 : i - 1);
}
API void data_calcDataDiffBySameDh(const double *y, double h, double *dy, int32_t n)
{
  if (n < 2) return;
  double *x = malloc(sizeof(double) * n);
  for (int i = 0; i < n; i++) x[i] = i * h;
  data_calcDataDiffByUnSameDh(x, y, dy, n);
  free(x);
}
