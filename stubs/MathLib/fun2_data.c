/* Stand-in for the maker's native MathLib.dll: data helpers of ModuleFun2.vb written in C
   (window smoothing, Whittaker smoothing, 1-D filters, shifts, differences, line spaces,
   geometry, ellipse/ellipsoid fits, loss functions, network activation functions, a lending
   rate). Linear algebra is handed on to GSL. */
#include "fun2.h"
#include <gsl/gsl_linalg.h>
#include <gsl/gsl_eigen.h>
#include <gsl/gsl_roots.h>

/* ---- smoothing ---- */
API void data_smoothByWindowMean(double *x, int32_t n, int32_t w, double *y)
{
    int h = w / 2;
    double *t = malloc(sizeof(double) * n);
    for (int i = 0; i < n; i++) {
        int a = i - h < 0 ? 0 : i - h, b = i + h >= n ? n - 1 : i + h;
        double s = 0;
        for (int k = a; k <= b; k++) s += x[k];
        t[i] = s / (b - a + 1);
    }
    memcpy(y, t, sizeof(double) * n); free(t);
}
API void data_smoothByWindowMedian(double *x, int32_t n, int32_t w, double *y)
{
    int h = w / 2;
    double *t = malloc(sizeof(double) * n), *b = malloc(sizeof(double) * (2 * h + 1));
    for (int i = 0; i < n; i++) {
        int lo = i - h < 0 ? 0 : i - h, hi = i + h >= n ? n - 1 : i + h;
        memcpy(b, x + lo, sizeof(double) * (hi - lo + 1));
        t[i] = f2_median(b, hi - lo + 1);
    }
    memcpy(y, t, sizeof(double) * n); free(t); free(b);
}
/* Whittaker smoother: (I + alpha D2'D2) z = x, D2 the second difference */
API void data_SmoothWhittaker1D(double *x, int32_t n, double alpha, double *y)
{
    if (n < 3) { memmove(y, x, sizeof(double) * n); return; }
    gsl_matrix *M = gsl_matrix_calloc(n, n);
    for (int i = 0; i < n; i++) gsl_matrix_set(M, i, i, 1);
    for (int k = 0; k + 2 < n; k++) {
        double d[3] = { 1, -2, 1 };
        for (int a = 0; a < 3; a++) for (int b = 0; b < 3; b++) *gsl_matrix_ptr(M, k + a, k + b) += alpha * d[a] * d[b];
    }
    gsl_vector_view bx = gsl_vector_view_array(x, n);
    gsl_vector *z = gsl_vector_alloc(n);
    gsl_linalg_cholesky_decomp1(M);
    gsl_linalg_cholesky_solve(M, &bx.vector, z);
    memcpy(y, z->data, sizeof(double) * n);
    gsl_vector_free(z); gsl_matrix_free(M);
}
/* weighted window (odd length): Smooth1D normalises by the weights inside the data,
   Smooth1D2 reflects the data at both ends */
static void f2_smoothw(double *x, double *y, int n, double *w, int m, int mirror)
{
    int h = m / 2;
    double *t = malloc(sizeof(double) * n);
    for (int i = 0; i < n; i++) {
        double s = 0, ws = 0;
        for (int k = -h; k <= h; k++) {
            int j = i + k;
            if (mirror) { while (j < 0 || j >= n) { if (n == 1) { j = 0; break; } j = j < 0 ? -j : 2 * (n - 1) - j; } }
            else if (j < 0 || j >= n) continue;
            s += w[k + h] * x[j]; ws += w[k + h];
        }
        t[i] = mirror ? s : (ws != 0 ? s / ws : s);
    }
    memcpy(y, t, sizeof(double) * n); free(t);
}
API void data_Smooth1D(double *x, double *y, int32_t n, double *w, int32_t m) { f2_smoothw(x, y, n, w, m, 0); }
API void data_Smooth1D2(double *x, double *y, int32_t n, double *w, int32_t m) { f2_smoothw(x, y, n, w, m, 1); }

/* ---- window filters: y[i] from the window of size w centred on i ---- */
static void f2_winf(double *x, double *y, int n, int w, int kind, double *wt)
{
    int h = w / 2;
    double *t = malloc(sizeof(double) * n), *b = malloc(sizeof(double) * (w + 1));
    for (int i = 0; i < n; i++) {
        int lo = i - h < 0 ? 0 : i - h, hi = i + (w - 1 - h) >= n ? n - 1 : i + (w - 1 - h), c = hi - lo + 1;
        double s = 0, mx = -INFINITY, mn = INFINITY;
        for (int k = lo; k <= hi; k++) {
            double v = x[k];
            if (kind == 0) s += wt[k - i + h] * v;
            else if (kind == 5 || kind == 1) s += v * v;
            else if (kind == 7) s += sqrt(fabs(v));
            else s += v;
            mx = fmax(mx, v); mn = fmin(mn, v);
        }
        switch (kind) {
        case 0: t[i] = s; break;
        case 1: t[i] = s; break;                 /* squared sum */
        case 2: t[i] = mx; break;
        case 3: t[i] = mn; break;
        case 4: t[i] = s / c; break;
        case 5: t[i] = sqrt(s / c); break;        /* root mean square */
        case 6: memcpy(b, x + lo, sizeof(double) * c); t[i] = f2_median(b, c); break;
        case 7: t[i] = (s / c) * (s / c); break;  /* squared mean of square roots */
        }
    }
    memcpy(y, t, sizeof(double) * n); free(t); free(b);
}
API void filterByConvFilter(double *x, double *y, int32_t n, double *w, int32_t m) { f2_winf(x, y, n, m, 0, w); }
API void filterBySquaredFilter(double *x, double *y, int32_t n, int32_t m) { f2_winf(x, y, n, m, 1, NULL); }
API void filterByMaxFilter(double *x, double *y, int32_t n, int32_t m) { f2_winf(x, y, n, m, 2, NULL); }
API void filterByMinFilter(double *x, double *y, int32_t n, int32_t m) { f2_winf(x, y, n, m, 3, NULL); }
API void filterByMeanFilter(double *x, double *y, int32_t n, int32_t m) { f2_winf(x, y, n, m, 4, NULL); }
API void filterByMeanSquaredFilter(double *x, double *y, int32_t n, int32_t m) { f2_winf(x, y, n, m, 5, NULL); }
API void filterByMedianFilter(double *x, double *y, int32_t n, int32_t m) { f2_winf(x, y, n, m, 6, NULL); }
API void filterBySqrtFilter(double *x, double *y, int32_t n, int32_t m) { f2_winf(x, y, n, m, 7, NULL); }
/* values whose magnitude exceeds limitAmp are set to zero (the "zero" value) */
API void filterByHardLimitFilter(double *x, double *y, int32_t n, double lim, double zero) { for (int i = 0; i < n; i++) y[i] = fabs(x[i]) > lim ? zero : x[i]; }
/* a step larger than limitAmp from the last accepted value is rejected */
API void filterByLimitAmpFilter(double *x, double *y, int32_t n, double lim)
{
    double last = n ? x[0] : 0;
    for (int i = 0; i < n; i++) { if (fabs(x[i] - last) <= lim) last = x[i]; y[i] = last; }
}
/* normalised LMS one-step predictor with weightSize taps, iterNum passes, step mu; the data is
   processed in blocks of length split (split <= 0: one block) */
API void filterByNLSM(double *x, double *y, int32_t n, int32_t m, int32_t iter, double mu, int32_t split)
{
    if (m < 1) m = 1;
    if (split <= 0 || split > n) split = n;
    double *w = calloc(m, sizeof(double));
    for (int s0 = 0; s0 < n; s0 += split) {
        int e = s0 + split > n ? n : s0 + split;
        for (int it = 0; it < (iter < 1 ? 1 : iter); it++)
            for (int i = s0; i < e; i++) {
                double p = 0, nn = 1e-12;
                for (int k = 1; k <= m; k++) { double v = i - k >= 0 ? x[i - k] : 0; p += w[k - 1] * v; nn += v * v; }
                double err = x[i] - p;
                for (int k = 1; k <= m; k++) w[k - 1] += mu * err * (i - k >= 0 ? x[i - k] : 0) / nn;
                y[i] = i < m ? x[i] : p;
            }
    }
    free(w);
}
/* scalar Kalman filter: state s' = a s + b, measurement z = h s, noise q and r */
API void filterByEKF(double *x, double *y, int32_t n, double a, double b, double h, double q, double r)
{
    if (!n) return;
    double s = h ? x[0] / h : x[0], P = 1;
    for (int i = 0; i < n; i++) {
        if (i) { s = a * s + b; P = a * P * a + q; }
        double K = P * h / (h * P * h + r);
        s += K * (x[i] - h * s); P *= 1 - K * h;
        y[i] = h * s;
    }
}
/* Savitzky-Golay: local polynomial of degree m (the caller's fit order, its n) fitted over the
   2n+1 points of half-width n (the caller's m), weighted by a^|k| (a = 1: plain least squares) */
API void filterBySavitzkyGolay(double *x, double *y, int32_t len, double a, int32_t m, int32_t n)
{
    int w = 2 * n + 1;
    if (m >= w) m = w - 1;
    if (m < 0) m = 0;
    double *t = malloc(sizeof(double) * len);
    gsl_matrix *A = gsl_matrix_alloc(w, m + 1);
    gsl_vector *b = gsl_vector_alloc(w), *c = gsl_vector_alloc(m + 1), *tau = gsl_vector_alloc(m + 1), *res = gsl_vector_alloc(w);
    for (int i = 0; i < len; i++) {
        for (int k = -n; k <= n; k++) {
            int j = i + k; if (j < 0) j = -j; if (j >= len) j = 2 * (len - 1) - j; if (j < 0 || j >= len) j = i;
            double wt = sqrt(pow(a > 0 ? a : 1, abs(k)));
            for (int p = 0; p <= m; p++) gsl_matrix_set(A, k + n, p, wt * pow(k, p));
            gsl_vector_set(b, k + n, wt * x[j]);
        }
        gsl_linalg_QR_decomp(A, tau);
        gsl_linalg_QR_lssolve(A, tau, b, c, res);
        t[i] = gsl_vector_get(c, 0);
    }
    memcpy(y, t, sizeof(double) * len);
    free(t); gsl_matrix_free(A); gsl_vector_free(b); gsl_vector_free(c); gsl_vector_free(tau); gsl_vector_free(res);
}
/* kernel smoother with radial weights over +-halfWinSize: tp 0 Gaussian exp(-(k/a)^2),
   1 inverse quadratic 1/(1+(k/a)^2), 2 multiquadric-inverse 1/sqrt(1+(k/a)^2), else triangular */
API void filterByRadialFun(double *x, double *y, int32_t n, int32_t h, double a, uint8_t tp)
{
    double *t = malloc(sizeof(double) * n);
    if (a == 0) a = 1;
    for (int i = 0; i < n; i++) {
        double s = 0, ws = 0;
        for (int k = -h; k <= h; k++) {
            int j = i + k;
            if (j < 0 || j >= n) continue;
            double r = k / a, w = tp == 0 ? exp(-r * r) : tp == 1 ? 1 / (1 + r * r) : tp == 2 ? 1 / sqrt(1 + r * r) : fmax(0, 1 - fabs(k) / (h + 1.0));
            s += w * x[j]; ws += w;
        }
        t[i] = ws ? s / ws : x[i];
    }
    memcpy(y, t, sizeof(double) * n); free(t);
}

/* ---- sequences ---- */
API uint8_t data_lineSpace(double *x, double s, double e, int32_t n, uint8_t isEnd)
{
    if (n < 1) return 0;
    if (n == 1) { x[0] = s; return 1; }
    double d = (e - s) / (isEnd ? n - 1 : n);
    for (int i = 0; i < n; i++) x[i] = s + d * i;
    return 1;
}
/* histogram of x in n equal segments: outX the segment centres, outN the counts */
API void data_segmentCount(double *x, int32_t size, int32_t n, double *outX, double *outN)
{
    if (n < 1 || size < 1) return;
    double lo = x[0], hi = x[0];
    for (int i = 1; i < size; i++) { lo = fmin(lo, x[i]); hi = fmax(hi, x[i]); }
    double d = (hi - lo) / n;
    for (int k = 0; k < n; k++) { outX[k] = lo + d * (k + 0.5); outN[k] = 0; }
    for (int i = 0; i < size; i++) { int k = d > 0 ? (int)((x[i] - lo) / d) : 0; if (k >= n) k = n - 1; outN[k]++; }
}
/* circular shift right by one */
API void data_Shift(double *src, double *dst, int32_t n)
{
    if (n < 1) return;
    double l = src[n - 1];
    memmove(dst + 1, src, sizeof(double) * (n - 1));
    dst[0] = l;
}
/* shift right by one, then r(i) = y(i) - y(i-1) + y(i-2) on the integer parts */
API void data_InvShift(double *src, double *dst, int32_t n)
{
    if (n < 1) return;
    double *y = malloc(sizeof(double) * n);
    data_Shift(src, y, n);
    for (int i = 0; i < n; i++) y[i] = trunc(y[i]);
    for (int i = 0; i < n; i++) dst[i] = y[i] - (i >= 1 ? y[i - 1] : 0) + (i >= 2 ? y[i - 2] : 0);
    free(y);
}
/* removes the least-squares polynomial trend of order n (0: the mean, 1: a line) from the
   sequence of size values, taken against their index */
API void data_Detrend(double *src, double *dst, int32_t size, int32_t n)
{
    if (size < 1 || n < 0) return;
    int c = n + 1 > size ? size : n + 1;
    double *M = malloc(sizeof(double) * size * c), *a = malloc(sizeof(double) * c), h = (size - 1) / 2.0;
    for (int i = 0; i < size; i++)
        for (int k = 0; k < c; k++) M[i * c + k] = pow(h > 0 ? (i - h) / h : 0, k);
    f2_lsqsolve(M, size, c, src, a);
    for (int i = 0; i < size; i++) {
        double t = 0;
        for (int k = 0; k < c; k++) t += a[k] * M[i * c + k];
        dst[i] = src[i] - t;
    }
    free(M); free(a);
}
/* running integral of a signal sampled at the frequency w (step 1 / w) by the trapezoid rule,
   starting at 0; n integrations in turn (2: the integral of the integral) */
API void data_Integral(double *src, double *dst, double w, int32_t size, int32_t n)
{
    if (size < 1) return;
    double *t = malloc(sizeof(double) * size);
    memcpy(t, src, sizeof(double) * size);
    for (int k = 0; k < n; k++) {
        double prev = t[0];
        t[0] = 0;
        for (int i = 1; i < size; i++) { double v = t[i]; t[i] = t[i - 1] + (prev + v) / (2 * w); prev = v; }
    }
    memcpy(dst, t, sizeof(double) * size); free(t);
}
/* first derivative of each of the m rows of y (n columns) against t */
API void calFirstOrderDiff(double *t, double *y, double *dy, int32_t m, int32_t n)
{
    for (int r = 0; r < m; r++) {
        double *a = y + (size_t)r * n, *d = dy + (size_t)r * n;
        if (n < 2) { if (n) d[0] = 0; continue; }
        for (int i = 0; i < n; i++) {
            if (i == 0) d[0] = (a[1] - a[0]) / (t[1] - t[0]);
            else if (i == n - 1) d[i] = (a[i] - a[i - 1]) / (t[i] - t[i - 1]);
            else {
                double h1 = t[i] - t[i - 1], h2 = t[i + 1] - t[i];
                d[i] = (a[i + 1] * h1 * h1 - a[i - 1] * h2 * h2 + a[i] * (h2 * h2 - h1 * h1)) / (h1 * h2 * (h1 + h2));
            }
        }
    }
}

/* ---- geometry ---- */
static double f2_segdist(const double *p, const double *a, const double *b, int d)
{
    double ab = 0, ap = 0, s = 0;
    for (int k = 0; k < d; k++) { ab += (b[k] - a[k]) * (b[k] - a[k]); ap += (p[k] - a[k]) * (b[k] - a[k]); }
    double t = ab > 0 ? fmin(1, fmax(0, ap / ab)) : 0;
    for (int k = 0; k < d; k++) { double v = p[k] - a[k] - t * (b[k] - a[k]); s += v * v; }
    return sqrt(s);
}
/* distance of point p to the polyline of linePtSize points (dimNum coordinates each) */
API double geo_calcDistPointToLines(double *line, int32_t np, double *p, int32_t d)
{
    if (np < 1) return NAN;
    if (np == 1) return f2_segdist(p, line, line, d);
    double m = INFINITY;
    for (int i = 0; i + 1 < np; i++) m = fmin(m, f2_segdist(p, line + i * d, line + (i + 1) * d, d));
    return m;
}
/* distance between segments line1 = (p0,p1) and line2 = (q0,q1) */
API double geo_calcDistLineSegmentToLineSegment(double *l1, double *l2, int32_t d)
{
    const double *p = l1, *q = l2;
    double u[16], v[16], w[16];
    if (d > 16) return NAN;
    for (int k = 0; k < d; k++) { u[k] = p[d + k] - p[k]; v[k] = q[d + k] - q[k]; w[k] = p[k] - q[k]; }
    double a = 0, b = 0, c = 0, dd = 0, e = 0;
    for (int k = 0; k < d; k++) { a += u[k] * u[k]; b += u[k] * v[k]; c += v[k] * v[k]; dd += u[k] * w[k]; e += v[k] * w[k]; }
    double D = a * c - b * b, best = INFINITY;
    if (D > 1e-14 * a * c) {
        double s = (b * e - c * dd) / D, t = (a * e - b * dd) / D;
        if (s >= 0 && s <= 1 && t >= 0 && t <= 1) {
            double r = 0;
            for (int k = 0; k < d; k++) { double x = w[k] + s * u[k] - t * v[k]; r += x * x; }
            best = sqrt(r);
        }
    }
    best = fmin(best, f2_segdist(p, q, q + d, d));
    best = fmin(best, f2_segdist(p + d, q, q + d, d));
    best = fmin(best, f2_segdist(q, p, p + d, d));
    best = fmin(best, f2_segdist(q + d, p, p + d, d));
    return best;
}
/* length of the polyline of ptSize points with ptDim coordinates */
API double geo_calcLineLength(double *x, uint32_t dim, uint32_t n)
{
    double L = 0;
    for (uint32_t i = 1; i < n; i++) {
        double s = 0;
        for (uint32_t k = 0; k < dim; k++) { double v = x[i * dim + k] - x[(i - 1) * dim + k]; s += v * v; }
        L += sqrt(s);
    }
    return L;
}
/* 2-D convex hull (first two columns) by the monotone chain; writes the row indices
   counter-clockwise and returns their count */
static const double *f2_hp; static uint32_t f2_hc;
static int f2_hcmp(const void *a, const void *b)
{
    const double *p = f2_hp + *(const uint32_t *)a * f2_hc, *q = f2_hp + *(const uint32_t *)b * f2_hc;
    return p[0] != q[0] ? (p[0] > q[0]) - (p[0] < q[0]) : (p[1] > q[1]) - (p[1] < q[1]);
}
static double f2_cross(const double *o, const double *a, const double *b) { return (a[0] - o[0]) * (b[1] - o[1]) - (a[1] - o[1]) * (b[0] - o[0]); }
API uint32_t geo_calcConvexHull(double *x, uint32_t row, uint32_t col, uint32_t *out)
{
    if (row < 3 || col < 2) { for (uint32_t i = 0; i < row; i++) out[i] = i; return row; }
    uint32_t *id = malloc(sizeof(uint32_t) * row), *h = malloc(sizeof(uint32_t) * 2 * row), k = 0;
    for (uint32_t i = 0; i < row; i++) id[i] = i;
    f2_hp = x; f2_hc = col;
    qsort(id, row, sizeof(uint32_t), f2_hcmp);
#define P(i) (x + (size_t)(i) * col)
    for (uint32_t i = 0; i < row; i++) { while (k >= 2 && f2_cross(P(h[k - 2]), P(h[k - 1]), P(id[i])) <= 0) k--; h[k++] = id[i]; }
    for (int i = (int)row - 2, t = k + 1; i >= 0; i--) { while ((int)k >= t && f2_cross(P(h[k - 2]), P(h[k - 1]), P(id[i])) <= 0) k--; h[k++] = id[i]; }
#undef P
    k = k > 1 ? k - 1 : k;
    memcpy(out, h, sizeof(uint32_t) * k);
    free(id); free(h);
    return k;
}

/* ---- ellipse / ellipsoid ---- */
API void data_calcEllipseParam(double a, double b, double *S, double *C)
{
    a = fabs(a); b = fabs(b);
    *S = M_PI * a * b;
    double h = (a - b) * (a - b) / ((a + b) * (a + b));
    *C = M_PI * (a + b) * (1 + 3 * h / (10 + sqrt(4 - 3 * h)));   /* Ramanujan */
}
API void data_calcEllipsoidParam(double a, double b, double c, double *S, double *V)
{
    double p = 1.6075;
    a = fabs(a); b = fabs(b); c = fabs(c);
    *V = 4.0 / 3 * M_PI * a * b * c;
    *S = 4 * M_PI * pow((pow(a * b, p) + pow(a * c, p) + pow(b * c, p)) / 3, 1 / p);  /* Knud Thomsen */
}
/* algebraic fit: the unit-norm coefficient vector minimising |D s| (smallest right singular
   vector); returns the mean squared algebraic residual */
static double f2_nullfit(gsl_matrix *D, double *s)
{
    int n = D->size1, k = D->size2;
    gsl_matrix *A = gsl_matrix_alloc(k, k), *V = gsl_matrix_alloc(k, k);
    gsl_vector *e = gsl_vector_alloc(k);
    gsl_eigen_symmv_workspace *w = gsl_eigen_symmv_alloc(k);
    for (int i = 0; i < k; i++) for (int j = 0; j < k; j++) {
        double t = 0;
        for (int r = 0; r < n; r++) t += gsl_matrix_get(D, r, i) * gsl_matrix_get(D, r, j);
        gsl_matrix_set(A, i, j, t);
    }
    gsl_eigen_symmv(A, e, V, w);
    gsl_eigen_symmv_sort(e, V, GSL_EIGEN_SORT_VAL_ASC);
    for (int i = 0; i < k; i++) s[i] = gsl_matrix_get(V, i, 0);
    double r = n ? fmax(0, gsl_vector_get(e, 0)) / n : 0;
    gsl_eigen_symmv_free(w); gsl_matrix_free(A); gsl_matrix_free(V); gsl_vector_free(e);
    return r;
}
/* S: x^2, xy, y^2, x, y, 1 */
API double data_fitEllipse(double *x, double *y, int32_t n, double *a)
{
    gsl_matrix *D = gsl_matrix_alloc(n, 6);
    for (int i = 0; i < n; i++) {
        double r[6] = { x[i] * x[i], x[i] * y[i], y[i] * y[i], x[i], y[i], 1 };
        for (int j = 0; j < 6; j++) gsl_matrix_set(D, i, j, r[j]);
    }
    double e = f2_nullfit(D, a);
    gsl_matrix_free(D);
    return e;
}
/* S: x^2, y^2, z^2, 2xy, 2xz, 2yz, 2x, 2y, 2z, 1 */
API double data_fitEllipsoid(double *x, double *y, double *z, int32_t n, double *a)
{
    gsl_matrix *D = gsl_matrix_alloc(n, 10);
    for (int i = 0; i < n; i++) {
        double r[10] = { x[i] * x[i], y[i] * y[i], z[i] * z[i], 2 * x[i] * y[i], 2 * x[i] * z[i], 2 * y[i] * z[i], 2 * x[i], 2 * y[i], 2 * z[i], 1 };
        for (int j = 0; j < 10; j++) gsl_matrix_set(D, i, j, r[j]);
    }
    double e = f2_nullfit(D, a);
    gsl_matrix_free(D);
    return e;
}
/* quadric x'Qx + 2 b'x + c = 0 -> centre t, rotation R (columns = axes), semi-axes w */
static uint8_t f2_normq(double *Q, double *bq, double c, int d, double *R, double *t, double *w)
{
    gsl_matrix *A = gsl_matrix_alloc(d, d), *V = gsl_matrix_alloc(d, d);
    gsl_vector *e = gsl_vector_alloc(d), *bv = gsl_vector_alloc(d), *tv = gsl_vector_alloc(d);
    gsl_permutation *p = gsl_permutation_alloc(d);
    int sg; uint8_t ok = 1;
    memcpy(A->data, Q, sizeof(double) * d * d);
    for (int i = 0; i < d; i++) gsl_vector_set(bv, i, -bq[i]);
    gsl_linalg_LU_decomp(A, p, &sg);
    if (fabs(gsl_linalg_LU_det(A, sg)) < 1e-300) ok = 0;
    else gsl_linalg_LU_solve(A, p, bv, tv);
    if (ok) {
        double k = c;
        for (int i = 0; i < d; i++) { t[i] = gsl_vector_get(tv, i); k += bq[i] * t[i]; }
        memcpy(A->data, Q, sizeof(double) * d * d);
        gsl_eigen_symmv_workspace *ws = gsl_eigen_symmv_alloc(d);
        gsl_eigen_symmv(A, e, V, ws);
        gsl_eigen_symmv_sort(e, V, GSL_EIGEN_SORT_VAL_DESC);
        gsl_eigen_symmv_free(ws);
        for (int i = 0; i < d; i++) {
            double l = -gsl_vector_get(e, i) / k;
            if (!(l > 0)) ok = 0;
            w[i] = sqrt(fabs(1 / l));
        }
        memcpy(R, V->data, sizeof(double) * d * d);
    }
    gsl_matrix_free(A); gsl_matrix_free(V); gsl_vector_free(e); gsl_vector_free(bv); gsl_vector_free(tv); gsl_permutation_free(p);
    return ok;
}
API uint8_t data_normEllipse(double *s, double *R, double *t, double *ab)
{
    double Q[4] = { s[0], s[1] / 2, s[1] / 2, s[2] }, b[2] = { s[3] / 2, s[4] / 2 };
    return f2_normq(Q, b, s[5], 2, R, t, ab);
}
API uint8_t data_normEllipsoid(double *s, double *R, double *t, double *abc)
{
    double Q[9] = { s[0], s[3], s[4], s[3], s[1], s[5], s[4], s[5], s[2] }, b[3] = { s[6], s[7], s[8] };
    return f2_normq(Q, b, s[9], 3, R, t, abc);
}

/* ---- loss functions: sum over i of rho(y0_i - y1_i) (parameter c, default 1) ---- */
typedef struct { int tp; double c; } f2_loss;
API void *api_initLossFun(uint8_t tp) { f2_loss *l = malloc(sizeof(f2_loss)); l->tp = tp; l->c = tp == 2 ? 1.5 : 1; return l; }
API void api_setLossParam(void *h, double *p, int32_t n) { if (h && n > 0) ((f2_loss *)h)->c = p[0]; }
API double api_calcLossFun(void *h, double *y0, double *y1, int32_t n)
{
    f2_loss *l = h;
    if (!l) return NAN;
    double c = l->c, s = 0, dot = 0, n0 = 0, n1 = 0;
    int a0 = 0, a1 = 0;
    for (int i = 0; i < n; i++) {
        double e = y0[i] - y1[i], r = e / c, a = fabs(e), v;
        switch (l->tp) {
        case 0: v = a; break;
        case 1: v = e * e; break;
        case 2: v = pow(a, c); break;
        case 10: v = e * e / 2 / (1 + e * e); break;
        case 11: v = a <= c ? e * e / 2 : c * (a - c / 2); break;
        case 12: v = c * c * (sqrt(1 + r * r) - 1); break;
        case 13: v = fabs(r) <= M_PI ? c * c * (1 - cos(r)) : 2 * c * c; break;
        case 14: v = fabs(r) <= 1 ? c * c / 6 * (1 - pow(1 - r * r, 3)) : c * c / 6; break;
        case 15: v = c * c / 2 * log1p(r * r); break;
        case 16: v = c * c * (fabs(r) - log1p(fabs(r))); break;
        case 17: v = c * c * log(cosh(r)); break;
        case 18: v = a <= c ? e * e / 2 : c * c / 2; break;
        case 19: v = c * c / 2 * (1 - exp(-r * r)); break;
        case 60: v = -y1[i] * log(fmax(y0[i], 1e-300)); break;                                   /* cross entropy */
        case 61: v = -(y1[i] * log(fmax(y0[i], 1e-300)) + (1 - y1[i]) * log(fmax(1 - y0[i], 1e-300))); break;
        case 64: v = fmax(0, 1 - y0[i] * y1[i]); break;
        default: v = 0;
        }
        s += v; dot += y0[i] * y1[i]; n0 += y0[i] * y0[i]; n1 += y1[i] * y1[i];
        if (y0[i] > y0[a0]) a0 = i;
        if (y1[i] > y1[a1]) a1 = i;
    }
    if (l->tp == 62 || l->tp == 63) { double cs = dot / sqrt(n0 * n1); return l->tp == 62 ? 1 - cs : (1 - cs) * (1 - cs); }
    if (l->tp == 100) return n ? (a0 != a1) : 0;    /* class mismatch of the largest entries */
    return s;
}

/* ---- network layer functions (LayerFunType_E) ---- */
static double f2_net1(double x, int tp)
{
    switch (tp) {
    case 61: return sin(x); case 62: return cos(x); case 63: return tan(x);
    case 64: return sinh(x); case 65: return cosh(x); case 66: return tanh(x);
    case 67: return asin(x); case 68: return acos(x); case 69: return atan(x);
    case 70: return log(x); case 71: return exp(x); case 72: return sqrt(x);
    case 73: return fabs(x); case 74: return (x > 0) - (x < 0);
    case 77: return 1 / (1 + exp(-x)); case 78: return x > 0 ? x : 0; case 79: return x / (1 + fabs(x));
    case 80: return log1p(exp(x)); case 82: return exp(-x * x);
    case 83: return x; case 84: return x >= 0; case 85: return -x;
    case 86: return 1.0507009873554805 * (x > 0 ? x : 1.6732632423543772 * expm1(x));
    case 87: return 0.5 * x * (1 + erf(x / M_SQRT2));
    case 90: return erf(x);
    case 91: return x * tanh(log1p(exp(x)));
    case 92: return x > 2 ? 1 : x >= 0 ? x - x * x / 4 : x >= -2 ? x + x * x / 4 : -1;
    case 94: return x > 1 ? 1 : x < -1 ? -1 : x;                /* the clipping line at 1 */
    case 95: return x > 0 ? 1 : -1;
    case 101: return x * tanh(exp(x));
    }
    return NAN;
}
static double f2_net2(double a, double x, int tp)
{
    switch (tp) {
    case 11: return x + a; case 12: return x - a; case 13: return (x - a) * (x - a); case 14: return a - x;
    case 15: return x * a; case 16: return x / a; case 17: return a / x; case 18: return pow(x, a); case 19: return pow(a, x);
    case 20: return x / (1 + exp(-a * x));
    case 21: return x > 0 ? x : a * expm1(x);
    case 22: return x >= 0 ? x : x / sqrt(1 + a * x * x);
    case 23: return x > 0 ? x : a * x;
    case 92: return x > 2 * a ? a : x >= 0 ? x - x * x / (4 * a) : x >= -2 * a ? x + x * x / (4 * a) : -a;   /* SQNL scaled by a */
    case 93: return x > a ? x - a : x < -a ? x + a : 0;       /* soft threshold */
    case 94: return x > a ? a : x < -a ? -a : x;              /* clipping */
    }
    return f2_net1(x, tp);
}
API void math_netFunByOneVar(double *x, int32_t n, double *y, uint8_t tp)
{
    double s = 0, m = 0, q = 0, mx = -INFINITY, mn = INFINITY;
    for (int i = 0; i < n; i++) { s += x[i] * x[i]; m += x[i]; mx = fmax(mx, x[i]); mn = fmin(mn, x[i]); }
    m /= n ? n : 1;
    for (int i = 0; i < n; i++) q += (x[i] - m) * (x[i] - m);
    q = sqrt(q / (n ? n : 1));
    double se = 0;
    if (tp == 81) for (int i = 0; i < n; i++) se += exp(x[i] - mx);
    for (int i = 0; i < n; i++)
        switch (tp) {
        case 75: y[i] = x[i] / sqrt(s); break;
        case 76: y[i] = x[i] / s; break;
        case 81: y[i] = exp(x[i] - mx) / se; break;
        case 88: y[i] = q ? (x[i] - m) / q : 0; break;
        case 89: y[i] = mx > mn ? (x[i] - mn) / (mx - mn) : 0; break;
        case 99: { int k = (int)lround(sqrt(n)); y[i] = k * k == n ? (x[i] - x[i % k * k + i / k]) / 2 : NAN; } break;  /* (X - X')/2 */
        default: y[i] = f2_net1(x[i], tp);
        }
}
API void math_netFunByTwoVar(double a, double *x, int32_t n, double *y, uint8_t tp) { for (int i = 0; i < n; i++) y[i] = f2_net2(a, x[i], tp); }

/* ---- lending rate: the yearly rate r at which the payments (money + charge at times index_i,
   counted in the time unit: 3 years, 2 months, 1 days, 0 weeks) repay vsum less the charge taken
   at the start; repeatRate 0 simple, 1 compound.
   lendMoney receives the balance still owed after each payment. Returns -1 when no rate fits. */
struct f2_lend { double *t, *pay; int n; double net; int comp; };
static double f2_lendf(double r, void *p)
{
    struct f2_lend *L = p;
    double s = -L->net;
    for (int i = 0; i < L->n; i++) s += L->pay[i] / (L->comp ? pow(1 + r, L->t[i]) : 1 + r * L->t[i]);
    return s;
}
API double money_calcLendingRate(double *index, double *pay, double *charge, double *lend, int32_t num, double vsum, double vcharge, uint8_t comp, uint8_t unit)
{
    double *p = malloc(sizeof(double) * num), *ty = malloc(sizeof(double) * (num > 0 ? num : 1));
    double yf = unit == 3 ? 1 : unit == 2 ? 1 / 12.0 : unit == 1 ? 1 / 365.0 : 7 / 365.0;
    for (int i = 0; i < num; i++) { p[i] = pay[i] + charge[i]; ty[i] = index[i] * yf; }
    struct f2_lend L = { ty, p, num, vsum - vcharge, comp };
    double lo = -0.99, hi = 1, r = -1;
    for (int i = 0; i < num; i++) if (!comp && ty[i] > 1) lo = fmax(lo, -0.99 / ty[i]);   /* 1 + r t stays positive */
    while (f2_lendf(hi, &L) > 0 && hi < 1e6) hi *= 2;
    if (f2_lendf(lo, &L) * f2_lendf(hi, &L) <= 0) {
        for (int k = 0; k < 200; k++) { double m = (lo + hi) / 2; if ((f2_lendf(m, &L) > 0) == (f2_lendf(lo, &L) > 0)) lo = m; else hi = m; }
        r = (lo + hi) / 2;
        double bal = vsum - vcharge, t0 = 0;
        for (int i = 0; i < num; i++) {
            double dt = ty[i] - t0;
            bal = (comp ? bal * pow(1 + r, dt) : bal * (1 + r * dt)) - p[i];
            lend[i] = bal; t0 = ty[i];
        }
    }
    free(p); free(ty);
    return r;
}
