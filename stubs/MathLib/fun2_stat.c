/* Stand-in for the maker's native MathLib.dll: statistics distributions (PDF/CDF/inverse CDF of
   the StatFun_E families, handed on to GSL where it has them), Kolmogorov-Smirnov and
   Anderson-Darling tests (results are p-values), and peak finding. */
#include "fun2.h"
#include <stdio.h>
#include <gsl/gsl_randist.h>
#include <gsl/gsl_cdf.h>
#include <gsl/gsl_sf_gamma.h>
#include <gsl/gsl_sf_erf.h>
#include <gsl/gsl_errno.h>

typedef struct { double *d; int n; double p[8]; int np; } f2_sbd;
static const struct { int code, np; const char *info; } f2_dists[] = {
    {1, 2, "Beta\nalpha;beta;"}, {3, 2, "Burr type XII\nc;k;"}, {5, 2, "Cauchy\nx0;gamma;"},
    {7, 1, "Chi-squared\nk;"}, {11, 1, "Exponential\nlambda;"}, {13, 2, "Folded normal\nmu;sigma;"},
    {15, 3, "Frechet\nalpha;s;m;"}, {17, 2, "Gamma\nk;theta;"}, {19, 2, "Gompertz\neta;b;"},
    {23, 2, "Gumbel\nmu;beta;"}, {25, 1, "Half-normal\nsigma;"}, {27, 1, "Inverse chi-squared\nnu;"},
    {29, 2, "Inverse gamma\nalpha;beta;"}, {31, 2, "Inverse Gaussian\nmu;lambda;"},
    {33, 2, "Inverse uniform (1/U, U uniform on [a,b])\na;b;"}, {35, 2, "Laplace\nmu;b;"},
    {37, 2, "Levy\nmu;c;"}, {39, 2, "Log-Cauchy\nmu;sigma;"}, {41, 2, "Logistic\nmu;s;"},
    {43, 2, "Log-logistic\nalpha;beta;"}, {45, 2, "Log-normal\nmu;sigma;"}, {47, 2, "Lomax\nalpha;lambda;"},
    {49, 1, "Maxwell-Boltzmann\na;"}, {51, 2, "Normal\nmu;sigma;"}, {53, 2, "Pareto\nxm;alpha;"},
    {55, 2, "q-exponential\nq;lambda;"}, {57, 3, "q-Weibull\nq;kappa;lambda;"}, {59, 1, "Rayleigh\nsigma;"},
    {61, 3, "Shifted log-logistic\nmu;sigma;xi;"}, {63, 4, "Truncated normal\nmu;sigma;a;b;"},
    {65, 2, "Uniform\na;b;"}, {67, 2, "Weibull\nlambda;k;"}, {69, 1, "Poisson\nlambda;"}, {0, 0, 0}};
static int f2_dfind(int tp)
{
    int c = tp % 2 ? tp : tp - 1;
    for (int i = 0; f2_dists[i].code; i++) if (f2_dists[i].code == c) return i;
    return -1;
}
static double f2_eq(double q, double x) /* q-exponential */
{
    if (q == 1) return exp(x);
    double b = 1 + (1 - q) * x;
    return b > 0 ? pow(b, 1 / (1 - q)) : (q < 1 ? 0 : INFINITY);
}
static double f2_Phi(double z) { return 0.5 * erfc(-z / M_SQRT2); }
static double f2_phi(double z) { return exp(-z * z / 2) / sqrt(2 * M_PI); }
/* density (cdf = 0) or distribution function (cdf = 1) of family code c at x */
static double f2_dist(int c, double x, const double *p, int cdf)
{
    double a = p[0], b = p[1], z, t;
    switch (c) {
    case 1: return cdf ? gsl_cdf_beta_P(x, a, b) : gsl_ran_beta_pdf(x, a, b);
    case 3: if (x <= 0) return 0; return cdf ? 1 - pow(1 + pow(x, a), -b) : a * b * pow(x, a - 1) / pow(1 + pow(x, a), b + 1);
    case 5: return cdf ? gsl_cdf_cauchy_P(x - a, b) : gsl_ran_cauchy_pdf(x - a, b);
    case 7: return cdf ? gsl_cdf_chisq_P(x, a) : gsl_ran_chisq_pdf(x, a);
    case 11: return cdf ? gsl_cdf_exponential_P(x, 1 / a) : gsl_ran_exponential_pdf(x, 1 / a);
    case 13: if (x < 0) return 0; return cdf ? 0.5 * (erf((x + a) / (b * M_SQRT2)) + erf((x - a) / (b * M_SQRT2))) : (f2_phi((x - a) / b) + f2_phi((x + a) / b)) / b;
    case 15: if (x <= p[2]) return 0; z = (x - p[2]) / b; t = exp(-pow(z, -a)); return cdf ? t : a / b * pow(z, -1 - a) * t;
    case 17: return cdf ? gsl_cdf_gamma_P(x, a, b) : gsl_ran_gamma_pdf(x, a, b);
    case 19: if (x < 0) return 0; return cdf ? 1 - exp(-a * expm1(b * x)) : b * a * exp(a + b * x - a * exp(b * x));
    case 23: z = (x - a) / b; return cdf ? exp(-exp(-z)) : exp(-(z + exp(-z))) / b;
    case 25: if (x < 0) return 0; return cdf ? erf(x / (a * M_SQRT2)) : 2 * f2_phi(x / a) / a;
    case 27: if (x <= 0) return 0; return cdf ? gsl_sf_gamma_inc_Q(a / 2, 1 / (2 * x)) : pow(2, -a / 2) / tgamma(a / 2) * pow(x, -a / 2 - 1) * exp(-1 / (2 * x));
    case 29: if (x <= 0) return 0; return cdf ? gsl_sf_gamma_inc_Q(a, b / x) : exp(a * log(b) - lgamma(a) - (a + 1) * log(x) - b / x);
    case 31: if (x <= 0) return 0;
        return cdf ? f2_Phi(sqrt(b / x) * (x / a - 1)) + exp(2 * b / a) * f2_Phi(-sqrt(b / x) * (x / a + 1)) : sqrt(b / (2 * M_PI * x * x * x)) * exp(-b * (x - a) * (x - a) / (2 * a * a * x));
    case 33: if (x < 1 / b) return 0; if (x > 1 / a) return cdf; return cdf ? (b - 1 / x) / (b - a) : 1 / ((b - a) * x * x);
    case 35: return cdf ? gsl_cdf_laplace_P(x - a, b) : gsl_ran_laplace_pdf(x - a, b);
    case 37: if (x <= a) return 0; return cdf ? erfc(sqrt(b / (2 * (x - a)))) : sqrt(b / (2 * M_PI)) * exp(-b / (2 * (x - a))) / pow(x - a, 1.5);
    case 39: if (x <= 0) return 0; return cdf ? 0.5 + atan((log(x) - a) / b) / M_PI : b / (x * M_PI * ((log(x) - a) * (log(x) - a) + b * b));
    case 41: return cdf ? gsl_cdf_logistic_P(x - a, b) : gsl_ran_logistic_pdf(x - a, b);
    case 43: if (x <= 0) return 0; t = pow(x / a, b); return cdf ? t / (1 + t) : b / a * pow(x / a, b - 1) / ((1 + t) * (1 + t));
    case 45: return cdf ? gsl_cdf_lognormal_P(x, a, b) : gsl_ran_lognormal_pdf(x, a, b);
    case 47: if (x < 0) return 0; return cdf ? 1 - pow(1 + x / b, -a) : a / b * pow(1 + x / b, -(a + 1));
    case 49: if (x < 0) return 0; return cdf ? erf(x / (M_SQRT2 * a)) - sqrt(2 / M_PI) * x * exp(-x * x / (2 * a * a)) / a : sqrt(2 / M_PI) * x * x * exp(-x * x / (2 * a * a)) / (a * a * a);
    case 51: return cdf ? gsl_cdf_gaussian_P(x - a, b) : gsl_ran_gaussian_pdf(x - a, b);
    case 53: return cdf ? gsl_cdf_pareto_P(x, b, a) : gsl_ran_pareto_pdf(x, b, a);
    case 55: if (x < 0) return 0; t = 1 / (2 - a); return cdf ? 1 - pow(f2_eq(t, -b * x / t), t) : (2 - a) * b * f2_eq(a, -b * x);
    case 57: if (x < 0) return 0; { double k = b, l = p[2]; z = pow(x / l, k); t = 1 / (2 - a);
        return cdf ? 1 - pow(f2_eq(t, -z / t), t) : (2 - a) * k / l * pow(x / l, k - 1) * f2_eq(a, -z); }
    case 59: return cdf ? gsl_cdf_rayleigh_P(x, a) : gsl_ran_rayleigh_pdf(x, a);
    case 61: z = (x - a) / b; t = p[2] ? pow(1 + p[2] * z, -1 / p[2]) : exp(-z);
        if (!(t == t)) return cdf ? (p[2] > 0 ? 0 : 1) : 0;
        return cdf ? 1 / (1 + t) : (p[2] ? pow(1 + p[2] * z, -(1 / p[2] + 1)) : exp(-z)) / (b * (1 + t) * (1 + t));
    case 63: { double lo = f2_Phi((p[2] - a) / b), hi = f2_Phi((p[3] - a) / b);
        if (x < p[2]) return 0;
        if (x > p[3]) return cdf;
        return cdf ? (f2_Phi((x - a) / b) - lo) / (hi - lo) : f2_phi((x - a) / b) / (b * (hi - lo)); }
    case 65: return cdf ? gsl_cdf_flat_P(x, a, b) : gsl_ran_flat_pdf(x, a, b);
    case 67: return cdf ? gsl_cdf_weibull_P(x, a, b) : gsl_ran_weibull_pdf(x, a, b);
    case 69: if (x < 0) return 0; return cdf ? gsl_cdf_poisson_P((unsigned)floor(x), a) : (x == floor(x) ? gsl_ran_poisson_pdf((unsigned)x, a) : 0);
    }
    return NAN;
}
static double f2_sfun(f2_sbd *h, int tp, double x)
{
    int i = f2_dfind(tp);
    if (i < 0) return NAN;
    return f2_dist(f2_dists[i].code, x, h->p, tp % 2 == 0);
}
/* inverse distribution function by bracketing and bisection */
static double f2_invcdf(f2_sbd *h, int tp, double q)
{
    int i = f2_dfind(tp);
    if (i < 0 || !(q >= 0 && q <= 1)) return NAN;
    int c = f2_dists[i].code;
    if (c == 69) { unsigned k = 0; while (gsl_cdf_poisson_P(k, h->p[0]) < q && k < 100000000) k++; return k; }
    double lo = -1, hi = 1;
    while (f2_dist(c, lo, h->p, 1) > q && lo > -1e300) lo *= 2;
    while (f2_dist(c, hi, h->p, 1) < q && hi < 1e300) hi *= 2;
    for (int k = 0; k < 200; k++) {
        double m = 0.5 * (lo + hi);
        if (f2_dist(c, m, h->p, 1) < q) lo = m; else hi = m;
        if (hi - lo <= 1e-15 * fabs(m)) break;
    }
    return 0.5 * (lo + hi);
}

API void *stat_CreateSBD(double *data, int32_t n)
{
    f2_sbd *h = calloc(1, sizeof(f2_sbd));
    h->p[1] = 1;
    if (data && n > 0) { h->d = malloc(sizeof(double) * n); memcpy(h->d, data, sizeof(double) * n); h->n = n; }
    return h;
}
API void stat_Free(void *h) { if (h) { free(((f2_sbd *)h)->d); free(h); } }
API int32_t stat_GetFunInfo(void *h, uint8_t tp, char *s)
{
    int i = f2_dfind(tp);
    if (i < 0) { if (s) s[0] = 0; return 0; }
    /* the text holds the name line, a line with the parameters separated by ';', and '&' */
    char out[256];
    const char *nl = strchr(f2_dists[i].info, '\n');
    snprintf(out, sizeof out, "%s %.*s\n%s&", tp % 2 ? (tp == 69 ? "PMF" : "PDF") : "CDF", (int)(nl - f2_dists[i].info), f2_dists[i].info, nl + 1);
    return f2_putstr(out, s, 512);
}
API void stat_SetParam(void *h, double *param, int32_t n)
{
    f2_sbd *s = h;
    if (!s) return;
    for (int i = 0; i < n && i < 8; i++) s->p[i] = param[i];
    s->np = n;
}
API void stat_calcFun(void *h, uint8_t tp, double *x, int32_t n, double *y) { for (int i = 0; i < n; i++) y[i] = f2_sfun(h, tp, x[i]); }
API void stat_calcInvCDFFun(void *h, uint8_t tp, double *x, int32_t n, double *y) { for (int i = 0; i < n; i++) y[i] = f2_invcdf(h, tp, x[i]); }
API void stat_GetData(void *h, uint8_t tp, double *data)
{
    f2_sbd *s = h;
    for (int i = 0; s && i < s->n; i++) data[i] = f2_sfun(s, tp, s->d[i]);
}

/* p-value of the Kolmogorov distribution for statistic d and effective size n */
static double f2_kspval(double d, double n)
{
    double l = (sqrt(n) + 0.12 + 0.11 / sqrt(n)) * d, s = 0;
    if (l < 0.2) return 1;
    for (int j = 1; j <= 100; j++) s += 2 * ((j & 1) ? 1 : -1) * exp(-2 * j * j * l * l);
    return s < 0 ? 0 : s > 1 ? 1 : s;
}
/* p-value of A^2 for a fully specified distribution (Marsaglia & Marsaglia approximation) */
static double f2_adpval(double z, int n)
{
    double x;
    if (z < 2) x = exp(-1.2337141 / z) / sqrt(z) * (2.00012 + (.247105 - (.0649821 - (.0347962 - (.011672 - .00168691 * z) * z) * z) * z) * z);
    else x = exp(-exp(1.0776 - (2.30695 - (.43424 - (.082433 - (.008056 - .0003146 * z) * z) * z) * z) * z));
    return 1 - x;
}
typedef double (*f2_cdf)(double x, void *arg);
static double f2_cdf_s(double x, void *a) { void **p = a; return f2_sfun(p[0], (int)(intptr_t)p[1], x); }
static double f2_cdf_n(double x, void *a) { double *p = a; return f2_Phi((x - p[0]) / p[1]); }
static double *f2_sorted(const double *x, int n) { double *s = malloc(sizeof(double) * n); memcpy(s, x, sizeof(double) * n); qsort(s, n, sizeof(double), f2_cmpd); return s; }
static double f2_ksstat(const double *x, int n, f2_cdf F, void *a)
{
    double *s = f2_sorted(x, n), d = 0;
    for (int i = 0; i < n; i++) { double f = F(s[i], a); d = fmax(d, fmax((i + 1.0) / n - f, f - (double)i / n)); }
    free(s);
    return d;
}
static double f2_adstat(const double *x, int n, f2_cdf F, void *a)
{
    double *s = f2_sorted(x, n), A = 0;
    for (int i = 0; i < n; i++) {
        double f1 = fmin(fmax(F(s[i], a), 1e-300), 1 - 1e-16), f2 = fmin(fmax(F(s[n - 1 - i], a), 1e-300), 1 - 1e-16);
        A += (2 * i + 1) * (log(f1) + log1p(-f2));
    }
    free(s);
    return -n - A / n;
}
static void f2_meanstd(const double *x, int n, double *m)
{
    double s = 0, q = 0;
    for (int i = 0; i < n; i++) s += x[i];
    s /= n;
    for (int i = 0; i < n; i++) q += (x[i] - s) * (x[i] - s);
    m[0] = s; m[1] = sqrt(q / (n > 1 ? n - 1 : 1));
}
static double f2_normks(const double *x, int n)
{
    double m[2];
    if (n < 2) return NAN;
    f2_meanstd(x, n, m);
    return f2_kspval(f2_ksstat(x, n, f2_cdf_n, m), n);
}
static double f2_normad(const double *x, int n)
{
    double m[2];
    if (n < 3) return NAN;
    f2_meanstd(x, n, m);
    double a = f2_adstat(x, n, f2_cdf_n, m) * (1 + 0.75 / n + 2.25 / ((double)n * n));  /* estimated mean and sd */
    if (a >= 0.6) return exp(1.2937 - 5.709 * a + 0.0186 * a * a);
    if (a >= 0.34) return exp(0.9177 - 4.279 * a - 1.38 * a * a);
    if (a >= 0.2) return 1 - exp(-8.318 + 42.796 * a - 59.938 * a * a);
    return 1 - exp(-13.436 + 101.14 * a - 223.73 * a * a);
}
API double stat_testByKSForFun(void *h, uint8_t tp)
{
    f2_sbd *s = h;
    if (!s || s->n < 1) return NAN;
    void *a[2] = { s, (void *)(intptr_t)(tp % 2 ? tp + 1 : tp) };
    return f2_kspval(f2_ksstat(s->d, s->n, f2_cdf_s, a), s->n);
}
API double stat_testByADForFun(void *h, uint8_t tp)
{
    f2_sbd *s = h;
    if (!s || s->n < 1) return NAN;
    void *a[2] = { s, (void *)(intptr_t)(tp % 2 ? tp + 1 : tp) };
    return f2_adpval(f2_adstat(s->d, s->n, f2_cdf_s, a), s->n);
}
/* the data-only forms test the given data for normality (mean and sd estimated from it) */
API double stat_testByKSForData(void *h, double *d, int32_t n) { return f2_normks(d, n); }
API double stat_testByADForData(void *h, double *d, int32_t n) { return f2_normad(d, n); }
API double data_normTestByKolmogorovSmirnov(double *d, int32_t n) { return f2_normks(d, n); }
API double data_twoTestByKolmogorovSmirnov(double *x, int32_t nx, double *y, int32_t ny)
{
    if (nx < 1 || ny < 1) return NAN;
    double *a = f2_sorted(x, nx), *b = f2_sorted(y, ny), d = 0;
    int i = 0, j = 0;
    while (i < nx && j < ny) {
        double v = fmin(a[i], b[j]);
        while (i < nx && a[i] <= v) i++;
        while (j < ny && b[j] <= v) j++;
        d = fmax(d, fabs((double)i / nx - (double)j / ny));
    }
    free(a); free(b);
    return f2_kspval(d, (double)nx * ny / (nx + ny));
}

/* strict local maxima (isUp) or minima; at most n/3+2 are written (0-based positions) */
API int32_t data_getPeakData(double *x, int32_t n, double *outIndex, double *outPeak, uint8_t isUp)
{
    int k = 0, cap = n / 3 + 2;
    for (int i = 1; i < n - 1 && k < cap; i++) {
        int j = i;
        while (j < n - 1 && x[j + 1] == x[i]) j++;          /* a flat top counts once */
        double l = x[i - 1], r = j < n - 1 ? x[j + 1] : x[i];
        if (j < n - 1 && (isUp ? (x[i] > l && x[i] > r) : (x[i] < l && x[i] < r))) { outIndex[k] = i; outPeak[k++] = x[i]; }
        i = j;
    }
    return k;
}
