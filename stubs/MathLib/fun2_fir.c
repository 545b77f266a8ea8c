/* Stand-in for the maker's native MathLib.dll: FIR/IIR filter design and filtering (fir_*,
   filter_*): windowed-sinc FIR design, least-squares FIR fitting, Butterworth/Chebyshev I/II/
   Bessel IIR design by analog prototype + bilinear transform (roots via GSL), and the
   frequency-response error used by the filter optimiser. The GPA window, whose definition the
   callers do not give, falls back to Hamming. */
#include "fun2.h"
#include <gsl/gsl_poly.h>
#include <gsl/gsl_sf_bessel.h>
#include <gsl/gsl_sf_gegenbauer.h>

typedef struct {
    double fs, f, flo, fhi, wp[8], norm; int nwp, type, win, order, fir, nh, na, nb;
    double *h, *a, *b;                       /* FIR taps h; IIR b (numerator), a (denominator) */
    double *S, *D; int ns, ncs;               /* line-solver samples (rows of src/dst) */
    double *sw, *sh; int nsamp, up, down; double imw;
} f2_fir;

API void *fir_Create(void) { f2_fir *p = calloc(1, sizeof(f2_fir)); p->fs = 1; p->f = 0.25; p->flo = 0.1; p->fhi = 0.3; p->win = 10; p->fir = 1; p->order = 31; p->wp[0] = 0.54; p->norm = 1; return p; }
API void *filter_Create(void) { return fir_Create(); }
API void fir_setSamplingFrequency(void *p, double f) { ((f2_fir *)p)->fs = f; }
API void fir_setLimitFrequency(void *p, double f) { ((f2_fir *)p)->f = f; }
API void fir_setLowLimitFrequency(void *p, double f) { ((f2_fir *)p)->flo = f; }
API void fir_setHighLimitFrequency(void *p, double f) { ((f2_fir *)p)->fhi = f; }
API void fir_setType(void *p, uint8_t t) { ((f2_fir *)p)->type = t; }
/* a new window starts from its own parameters (a1, a2 of the window page) */
API void fir_setWindow(void *p, uint8_t t)
{
    f2_fir *q = p;
    static const double a1[25] = { 0, 0.16, 0, 0, 0.1, 0, 100, 0, 0.4, 0, 0.54, 0, 2, 5, 0, 0, 0, 0.1, 1, 0, 0, 0, 0.5, 1, 0 };
    if (t < 25 && t != 5 && t != 9) { q->wp[0] = a1[t]; q->wp[1] = t == 23 ? 100 : 0; q->nwp = 1 + (t == 6 || t == 23); }
    q->win = t;
}
API void fir_setWindowParam(void *p, double v) { ((f2_fir *)p)->wp[0] = v; ((f2_fir *)p)->nwp = 1; }
API void fir_setWindowParam2(void *p, double *v, int32_t n) { f2_fir *q = p; q->nwp = n > 8 ? 8 : n; memcpy(q->wp, v, sizeof(double) * q->nwp); }
API double fir_getWindowParam(void *p, int32_t id) { return id >= 1 && id <= 8 ? ((f2_fir *)p)->wp[id - 1] : NAN; }   /* a1 .. a8 */
API void fir_setMethod(void *p, uint8_t m) { ((f2_fir *)p)->fir = m; }
API void fir_setFilterOrder(void *p, int32_t n) { ((f2_fir *)p)->order = n; }
API int32_t fir_getCoefficientSize(void *p) { f2_fir *q = p; return q->fir ? q->nh : (q->na > q->nb ? q->na : q->nb); }
API int32_t fir_getCoefficient(void *p, double *c) { f2_fir *q = p; memcpy(c, q->h, sizeof(double) * q->nh); return q->nh; }
API uint8_t fir_setCoefficient(void *p, double *c)
{
    f2_fir *q = p;
    if (q->order < 1) return 0;
    q->h = realloc(q->h, sizeof(double) * q->order); memcpy(q->h, c, sizeof(double) * q->order);
    q->nh = q->order; q->fir = 1;
    return 1;
}
API uint8_t fir_judgeCoefficient(void *p)
{
    f2_fir *q = p;
    if (q->fir) { if (!q->nh) return 0; for (int i = 0; i < q->nh; i++) if (!isfinite(q->h[i])) return 0; return 1; }
    if (!q->na || !q->nb || q->a[0] == 0) return 0;
    /* IIR: stable when every root of a lies inside the unit circle */
    if (q->na < 2) return 1;
    double *z = malloc(sizeof(double) * 2 * q->na), *c = malloc(sizeof(double) * q->na);
    for (int i = 0; i < q->na; i++) c[i] = q->a[q->na - 1 - i];
    gsl_poly_complex_workspace *w = gsl_poly_complex_workspace_alloc(q->na);
    int ok = gsl_poly_complex_solve(c, q->na, w, z) == 0;
    for (int i = 0; ok && i < q->na - 1; i++) if (hypot(z[2 * i], z[2 * i + 1]) >= 1) ok = 0;
    gsl_poly_complex_workspace_free(w); free(z); free(c);
    return ok;
}
/* the gain of the taps in the middle of the pass band (low-pass and band-stop: 0 Hz, high-pass:
   half the sampling frequency, band-pass: the centre of the band) is scaled to norm; 1e300 and
   above: not scaled. The norm stays set for the next design. */
static void f2_norm(f2_fir *q)
{
    if (q->norm >= 1e300 || !q->nh) return;
    double fs = q->fs > 0 ? q->fs : 1, w = q->type == 1 ? M_PI : q->type == 2 ? M_PI * (q->flo + q->fhi) / fs : 0;
    double complex g = 0;
    for (int i = 0; i < q->nh; i++) g += q->h[i] * cexp(-I * w * i);
    double s = cabs(g);
    if (s != 0) for (int i = 0; i < q->nh; i++) q->h[i] *= q->norm / s;
}
API void fir_norm(void *p, double norm) { f2_fir *q = p; q->norm = norm; f2_norm(q); }

/* Dolph-Chebyshev (mu = 0) and ultraspherical windows: the inverse transform of
   C_{N-1}^mu(x0 cos(pi k / N)), scaled to 1 at the centre; T_{N-1} for mu = 0 */
static double f2_gegen(double mu, int n, double x)
{
    if (mu != 0) return mu > -0.5 ? gsl_sf_gegenpoly_n(n, mu, x) : NAN;
    return fabs(x) <= 1 ? cos(n * acos(x)) : (x > 0 || n % 2 == 0 ? 1 : -1) * cosh(n * acosh(fabs(x)));
}
static double f2_ultra(double mu, double x0, int i, int N)
{
    double s = 0, c = 0, t = i - (N - 1) / 2.0, t0 = N % 2 ? 0 : 0.5;
    for (int k = 0; k < N; k++) {
        double pk = f2_gegen(mu, N - 1, x0 * cos(M_PI * k / N));
        s += pk * cos(2 * M_PI * k * t / N); c += pk * cos(2 * M_PI * k * t0 / N);
    }
    return c ? s / c : 1;
}
static double f2_win(f2_fir *q, int i, int N)
{
    double x = N > 1 ? (double)i / (N - 1) : 0.5, t = 2 * M_PI * x, a = q->wp[0], c = x - 0.5;
    switch (q->win) {
    case 0: return 0.62 - 0.48 * fabs(c) + 0.38 * cos(2 * M_PI * c);
    case 1: return (1 - a) / 2 - 0.5 * cos(t) + a / 2 * cos(2 * t);
    case 2: return 0.35875 - 0.48829 * cos(t) + 0.14128 * cos(2 * t) - 0.01168 * cos(3 * t);
    case 4: {                                             /* approximate confined Gaussian, sigma_t = a1 */
        double L = N, st = a > 0 ? a : 0.1;
#define G(v) exp(-pow(((v) - (N - 1) / 2.0) / (2 * L * st), 2))
        return G(i) - G(-0.5) * (G(i + L) + G(i - L)) / (G(-0.5 + L) + G(-0.5 - L));
#undef G
    }
    /* Dolph-Chebyshev: a1 the side-lobe level in dB; ultraspherical: mu = a1, and x0 that of a
       Dolph-Chebyshev window with side lobes at a2 dB */
    case 6: case 23: {
        double at = q->win == 6 ? a : q->wp[1], mu = q->win == 6 ? 0 : a;
        if (N < 2) return 1;
        return f2_ultra(mu, cosh(acosh(pow(10, fabs(at > 0 ? at : 100) / 20)) / (N - 1)), i, N);
    }
    case 3: return 0.3635819 - 0.4891775 * cos(t) + 0.1365995 * cos(2 * t) - 0.0106411 * cos(3 * t);
    case 5: { double s = 0; for (int k = 0; k < q->nwp; k++) s += (k % 2 ? -1 : 1) * q->wp[k] * cos(k * t); return q->nwp ? s : 1; }
    case 7: return 0.21557895 - 0.41663158 * cos(t) + 0.277263158 * cos(2 * t) - 0.083578947 * cos(3 * t) + 0.006947368 * cos(4 * t);
    case 8: { double s = a > 0 ? a : 0.4; return exp(-0.5 * pow(c / (s * 0.5), 2)); }
    case 11: return 0.5 - 0.5 * cos(t);
    case 12: return (0.5 - 0.5 * cos(t)) * exp(-(a > 0 ? a : 2) * fabs(2 * c));
    case 13: { double b = a > 0 ? a : 5, r = 2 * c; return gsl_sf_bessel_I0(b * sqrt(fmax(0, 1 - r * r))) / gsl_sf_bessel_I0(b); }
    case 14: { double r = 2 * x - 1; return r == 0 ? 1 : sin(M_PI * r) / (M_PI * r); }
    case 15: return 0.355768 - 0.487396 * cos(t) + 0.144232 * cos(2 * t) - 0.012604 * cos(3 * t);
    case 16: { double r = fabs(2 * c); return r <= 0.5 ? 1 - 6 * r * r * (1 - r) : 2 * pow(1 - r, 3); }
    case 17: { double e = a > 0 && a < 0.5 ? a : 0.1, u = x < 0.5 ? x : 1 - x; if (u <= 0) return 0; if (u >= e) return 1; return 1 / (1 + exp(e / u - e / (e - u))); }
    case 18: return pow(sin(M_PI * x), a > 0 ? a : 1);
    case 19: return 1;
    case 20: return sin(M_PI * x);
    case 21: return 1 - fabs(2 * c) * (N - 1.0) / N;
    case 22: { double al = a > 0 ? a : 0.5; if (x < al / 2) return 0.5 * (1 - cos(2 * M_PI * x / al)); if (x > 1 - al / 2) return 0.5 * (1 - cos(2 * M_PI * (1 - x) / al)); return 1; }
    case 24: return 1 - 4 * c * c;
    case 255: return 1;                                   /* no window */
    }
    if (q->win == 10) return a - (1 - a) * cos(t);
    return 0.54 - 0.46 * cos(t);
}
/* windowed-sinc design with order taps (cut-offs normalised by the sampling frequency) */
API void fir_solveByWindow(void *p)
{
    f2_fir *q = p;
    int N = q->order < 1 ? 1 : q->order;
    if (q->type == 1 || q->type == 3) N |= 1;             /* high-pass / band-stop need odd length */
    q->h = realloc(q->h, sizeof(double) * N); q->nh = N; q->fir = 1;
    double fs = q->fs > 0 ? q->fs : 1, f = q->f / fs, f1 = fmin(q->flo, q->fhi) / fs, f2 = fmax(q->flo, q->fhi) / fs, m = (N - 1) / 2.0;
#define SINC(fc, k) ((k) == 0 ? 2 * (fc) : sin(2 * M_PI * (fc) * (k)) / (M_PI * (k)))
    for (int i = 0; i < N; i++) {
        double k = i - m, v;
        switch (q->type) {
        case 1: v = (k == 0) - SINC(f, k); break;
        case 2: v = SINC(f2, k) - SINC(f1, k); break;
        case 3: v = (k == 0) - (SINC(f2, k) - SINC(f1, k)); break;
        default: v = SINC(f, k);
        }
        q->h[i] = v * f2_win(q, i, N);
    }
    f2_norm(q);
#undef SINC
}
API uint8_t fir_filter(void *p, double *x, double *y, int32_t n)
{
    f2_fir *q = p;
    double *t = malloc(sizeof(double) * (n ? n : 1));
    if (q->fir) {
        if (!q->nh) { free(t); return 0; }
        for (int i = 0; i < n; i++) { double s = 0; for (int k = 0; k < q->nh && k <= i; k++) s += q->h[k] * x[i - k]; t[i] = s; }
    } else {
        if (!q->na || q->a[0] == 0) { free(t); return 0; }
        for (int i = 0; i < n; i++) {
            double s = 0;
            for (int k = 0; k < q->nb && k <= i; k++) s += q->b[k] * x[i - k];
            for (int k = 1; k < q->na && k <= i; k++) s -= q->a[k] * t[i - k];
            t[i] = s / q->a[0];
        }
    }
    memcpy(y, t, sizeof(double) * n); free(t);
    return 1;
}
/* least-squares FIR from sample pairs: dst = conv(src, h); tp 0: even-symmetric taps
   (h[k] = h[N-1-k]), 1: odd-symmetric (h[k] = -h[N-1-k]), else unrestricted */
API void fir_lineSolverClear(void *p) { f2_fir *q = p; free(q->S); free(q->D); q->S = q->D = NULL; q->ns = 0; }
API void fir_addSample(void *p, double *src, double *dst, int32_t n)
{
    f2_fir *q = p;
    q->S = realloc(q->S, sizeof(double) * (q->ns + 1) * n); q->D = realloc(q->D, sizeof(double) * (q->ns + 1) * n);
    memcpy(q->S + q->ns * n, src, sizeof(double) * n); memcpy(q->D + q->ns * n, dst, sizeof(double) * n);
    q->ns++; q->ncs = n;
}
API double fir_solveByLineFIRSolver(void *p, uint8_t tp)
{
    f2_fir *q = p;
    int N = q->order, nc = q->ncs, r = q->ns * nc;
    if (N < 1 || r < 1) return 1e200;
    double *M = calloc((size_t)r * N, sizeof(double));
    for (int s = 0; s < q->ns; s++)
        for (int i = 0; i < nc; i++)
            for (int k = 0; k < N && k <= i; k++) M[(size_t)(s * nc + i) * N + k] = q->S[s * nc + i - k];
    q->h = realloc(q->h, sizeof(double) * N); q->nh = N; q->fir = 1;
    int m = tp == 0 ? (N + 1) / 2 : tp == 1 ? N / 2 : N, sg = tp == 1 ? -1 : 1;
    double *R = calloc((size_t)r * m, sizeof(double)), *u = malloc(sizeof(double) * m);
    for (size_t i = 0; i < (size_t)r; i++)
        for (int j = 0; j < m; j++)
            R[i * m + j] = M[i * N + j] + (m < N && j != N - 1 - j ? sg * M[i * N + N - 1 - j] : 0);
    double e = f2_lsqsolve(R, r, m, q->D, u);
    for (int j = 0; j < N; j++) q->h[j] = m == N ? u[j] : j < m ? u[j] : N - 1 - j < m ? sg * u[N - 1 - j] : 0;
    free(M); free(R); free(u);
    return e * e;
}

/* ---- IIR design ---- */
static double complex *f2_poly(const double complex *r, int n)   /* monic polynomial from roots, highest power first */
{
    double complex *c = calloc(n + 1, sizeof(double complex));
    c[0] = 1;
    for (int i = 0; i < n; i++) for (int k = i + 1; k >= 1; k--) c[k] -= r[i] * c[k - 1];
    return c;
}
API void fir_solveByIIR(void *p, double gain, uint8_t tp, double p1, double p2, double p3)
{
    f2_fir *q = p;
    int N = q->order < 1 ? 1 : (q->order > 20 ? 20 : q->order), np = 0, nz = 0;
    double complex P[80], Z[80], kk = 1;
    /* analog low-pass prototype, cut-off 1 rad/s */
    if (tp == 0) {                                   /* Bessel: roots of the reverse Bessel polynomial */
        double c[21], z[42];
        for (int k = 0; k <= N; k++) c[k] = exp(lgamma(2 * N - k + 1) - lgamma(N - k + 1) - lgamma(k + 1) - (N - k) * log(2));
        gsl_poly_complex_workspace *w = gsl_poly_complex_workspace_alloc(N + 1);
        gsl_poly_complex_solve(c, N + 1, w, z);
        gsl_poly_complex_workspace_free(w);
        double sc = pow(c[0], 1.0 / N);             /* normalise so that |H| has its 1/sqrt(2) point near 1 rad/s */
        for (int k = 0; k < N; k++) P[np++] = (z[2 * k] + I * z[2 * k + 1]) / sc;
        kk = 1; for (int k = 0; k < N; k++) kk *= -P[k];
    } else if (tp == 1) {
        for (int k = 0; k < N; k++) P[np++] = cexp(I * M_PI * (2 * k + N + 1) / (2 * N));
        kk = 1;
    } else if (tp == 2) {                            /* Chebyshev I, ripple p1 dB */
        double rp = p1 > 0 ? p1 : 1, e = sqrt(pow(10, rp / 10) - 1), mu = asinh(1 / e) / N;
        for (int k = 0; k < N; k++) { double th = M_PI * (2 * k + 1) / (2 * N); P[np++] = -sinh(mu) * sin(th) + I * cosh(mu) * cos(th); }
        kk = 1; for (int k = 0; k < N; k++) kk *= -P[k];
        if (N % 2 == 0) kk /= sqrt(1 + e * e);
    } else {                                         /* Chebyshev II, stop-band attenuation p1 dB */
        double rs = p1 > 0 ? p1 : 40, e = 1 / sqrt(pow(10, rs / 10) - 1), mu = asinh(1 / e) / N;
        for (int k = 0; k < N; k++) {
            double th = M_PI * (2 * k + 1) / (2 * N);
            P[np++] = 1 / (-sinh(mu) * sin(th) + I * cosh(mu) * cos(th));
            if (fabs(cos(th)) > 1e-12) Z[nz++] = I / cos(th);
        }
        double complex a = 1, b = 1;
        for (int k = 0; k < np; k++) a *= -P[k];
        for (int k = 0; k < nz; k++) b *= -Z[k];
        kk = a / b;
    }
    /* frequency transformation (pre-warped) */
    double fs = q->fs > 0 ? q->fs : 1, T = 2 * fs;
    double w = T * tan(M_PI * q->f / fs), w1 = T * tan(M_PI * fmin(q->flo, q->fhi) / fs), w2 = T * tan(M_PI * fmax(q->flo, q->fhi) / fs);
    double w0 = sqrt(w1 * w2), B = w2 - w1;
    int t = q->type > 3 ? 0 : q->type, dg = np - nz;
    double complex P2[80], Z2[80]; int np2 = 0, nz2 = 0;
    if (t == 0) { for (int k = 0; k < np; k++) P2[np2++] = w * P[k]; for (int k = 0; k < nz; k++) Z2[nz2++] = w * Z[k]; kk *= pow(w, dg); }
    else if (t == 1) {
        double complex pp = 1, pz = 1;
        for (int k = 0; k < np; k++) { P2[np2++] = w / P[k]; pp *= -P[k]; }
        for (int k = 0; k < nz; k++) { Z2[nz2++] = w / Z[k]; pz *= -Z[k]; }
        for (int k = 0; k < dg; k++) Z2[nz2++] = 0;
        kk *= pz / pp;
    } else if (t == 2) {
        for (int k = 0; k < np; k++) { double complex d = csqrt(P[k] * P[k] * B * B / 4 - w0 * w0); P2[np2++] = P[k] * B / 2 + d; P2[np2++] = P[k] * B / 2 - d; }
        for (int k = 0; k < nz; k++) { double complex d = csqrt(Z[k] * Z[k] * B * B / 4 - w0 * w0); Z2[nz2++] = Z[k] * B / 2 + d; Z2[nz2++] = Z[k] * B / 2 - d; }
        for (int k = 0; k < dg; k++) Z2[nz2++] = 0;
        kk *= pow(B, dg);
    } else {
        double complex pp = 1, pz = 1;
        for (int k = 0; k < np; k++) { double complex h = B / 2 / P[k], d = csqrt(h * h - w0 * w0); P2[np2++] = h + d; P2[np2++] = h - d; pp *= -P[k]; }
        for (int k = 0; k < nz; k++) { double complex h = B / 2 / Z[k], d = csqrt(h * h - w0 * w0); Z2[nz2++] = h + d; Z2[nz2++] = h - d; pz *= -Z[k]; }
        for (int k = 0; k < dg; k++) { Z2[nz2++] = I * w0; Z2[nz2++] = -I * w0; }
        kk *= pz / pp;
    }
    /* bilinear transform */
    double complex PD[80], ZD[80], kd = kk, num = 1, den = 1;
    for (int k = 0; k < nz2; k++) { ZD[k] = (T + Z2[k]) / (T - Z2[k]); num *= T - Z2[k]; }
    for (int k = 0; k < np2; k++) { PD[k] = (T + P2[k]) / (T - P2[k]); den *= T - P2[k]; }
    for (int k = nz2; k < np2; k++) ZD[k] = -1;
    kd *= num / den;
    double complex *bc = f2_poly(ZD, np2), *ac = f2_poly(PD, np2);
    q->na = q->nb = np2 + 1;
    q->a = realloc(q->a, sizeof(double) * q->na); q->b = realloc(q->b, sizeof(double) * q->nb);
    for (int k = 0; k <= np2; k++) { q->a[k] = creal(ac[k]); q->b[k] = creal(kd * bc[k]) * (gain != 0 ? gain : 1); }
    free(bc); free(ac);
    q->fir = 0; q->nh = 0;
    (void)p2; (void)p3;
}
API void fir_getIIRCoefficient(void *p, double *a, double *b, int32_t *na, int32_t *nb)
{
    f2_fir *q = p;
    *na = q->na; *nb = q->nb;
    if (q->na) memcpy(a, q->a, sizeof(double) * q->na);
    if (q->nb) memcpy(b, q->b, sizeof(double) * q->nb);
}
API void fir_setIIRCoefficient(void *p, double *a, double *b, int32_t na, int32_t nb)
{
    f2_fir *q = p;
    q->a = realloc(q->a, sizeof(double) * (na ? na : 1)); memcpy(q->a, a, sizeof(double) * na); q->na = na;
    q->b = realloc(q->b, sizeof(double) * (nb ? nb : 1)); memcpy(q->b, b, sizeof(double) * nb); q->nb = nb;
}
API void fir_createIIR(void *p) { ((f2_fir *)p)->fir = 0; }

/* ---- optimiser support: frequency response of the coefficients against samples ---- */
API uint8_t filter_setFIROpt(void *p, int32_t up) { f2_fir *q = p; if (up < 1) return 0; q->up = up; q->down = 0; q->fir = 1; return 1; }
API uint8_t filter_setIIROpt(void *p, int32_t up, int32_t down) { f2_fir *q = p; if (up < 1 || down < 1) return 0; q->up = up; q->down = down; q->fir = 0; return 1; }
API void filter_setSampleSize(void *p, int32_t n)
{
    f2_fir *q = p;
    q->sw = realloc(q->sw, sizeof(double) * (n ? n : 1)); q->sh = realloc(q->sh, sizeof(double) * (n ? n : 1));
    for (int i = q->nsamp; i < n; i++) { q->sw[i] = M_PI * i / (n > 1 ? n - 1 : 1); q->sh[i] = 0; }
    q->nsamp = n;
}
API void filter_setSampleData(void *p, double *w, double *h, int32_t n)
{
    f2_fir *q = p;
    filter_setSampleSize(p, n);
    memcpy(q->sw, w, sizeof(double) * n); memcpy(q->sh, h, sizeof(double) * n);
}
API void filter_setImagWeight(void *p, double w) { ((f2_fir *)p)->imw = w; }
/* var: the up numerator coefficients, then (IIR) the down denominator coefficients after a0 = 1 */
API void filter_setParam(void *p, double *v)
{
    f2_fir *q = p;
    if (q->fir || !q->down) { q->h = realloc(q->h, sizeof(double) * q->up); memcpy(q->h, v, sizeof(double) * q->up); q->nh = q->up; q->fir = 1; return; }
    double *a = malloc(sizeof(double) * (q->down + 1));
    a[0] = 1; memcpy(a + 1, v + q->up, sizeof(double) * q->down);
    fir_setIIRCoefficient(p, a, v, q->down + 1, q->up);
    free(a); q->fir = 0;
}
/* squared error of |H(w_i)| against h_i, plus imagWeight times the squared imaginary parts;
   w in Hz when a sampling frequency other than 1 is set, else in rad/sample */
API double filter_optFun(void *p, double *v)
{
    f2_fir *q = p;
    double e = 0;
    for (int i = 0; i < q->nsamp; i++) {
        double om = q->fs != 1 && q->fs > 0 ? 2 * M_PI * q->sw[i] / q->fs : q->sw[i];
        double complex nu = 0, de = 1;
        for (int k = 0; k < q->up; k++) nu += v[k] * cexp(-I * om * k);
        for (int k = 0; k < q->down; k++) de += v[q->up + k] * cexp(-I * om * (k + 1));
        double complex H = nu / de;
        double d = cabs(H) - q->sh[i];
        e += d * d + q->imw * cimag(H) * cimag(H);
    }
    return e;
}
/* var = a (aSize, a0 first) then b (bSize); returns the squared error between x and its
   IIR-filtered version */
API double filter_calcErrorByIIR(double *x, double *var, int32_t n, int32_t na, int32_t nb)
{
    if (na < 1 || var[0] == 0) return INFINITY;
    double *y = malloc(sizeof(double) * (n ? n : 1)), e = 0;
    const double *a = var, *b = var + na;
    for (int i = 0; i < n; i++) {
        double s = 0;
        for (int k = 0; k < nb && k <= i; k++) s += b[k] * x[i - k];
        for (int k = 1; k < na && k <= i; k++) s -= a[k] * y[i - k];
        y[i] = s / a[0];
        e += (y[i] - x[i]) * (y[i] - x[i]);
    }
    free(y);
    return e;
}
