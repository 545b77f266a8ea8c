/* Stand-in for the maker's native MathLib.dll: element-wise functions of ModuleFun2.vb
   (apiFun_*: sort, copy, one- and two-argument real functions, complex functions), handed on
   to libm, GSL's special functions and FFT, and libcerf's Faddeeva function. */
#include "fun2.h"
#include <gsl/gsl_sf.h>
#include <gsl/gsl_errno.h>
#include <gsl/gsl_integration.h>
#include <gsl/gsl_randist.h>
#include <gsl/gsl_rng.h>
#include <gsl/gsl_fft_real.h>
#include <cerf.h>
#include <time.h>

int f2_cmpd(const void *a, const void *b) { double x = *(const double *)a, y = *(const double *)b; return (x > y) - (x < y); }
double f2_median(double *x, int n)
{
    if (n <= 0) return NAN;
    qsort(x, n, sizeof(double), f2_cmpd);
    return n % 2 ? x[n / 2] : 0.5 * (x[n / 2 - 1] + x[n / 2]);
}

enum { Abs = 0, ACos = 1, ACosh = 2, ACot = 3, ACoth = 4, ACsc = 5, ACsch = 6, Add = 7, AGM = 8, AiryAi = 9, Sin = 10,
    AiryAiZero = 11, AiryBi = 12, AiryBiZero = 13, AiryGi = 14, ASinh = 15, AiryHi = 16, AngerJ = 18, ASec = 19, ASech = 20, ASin = 21, ATan = 22,
    ATanh = 23, BernoulliNumber = 24, BesselI = 26, BesselJ = 27, BesselY = 28, Beta = 30, Ceiling = 33, Clausen = 34,
    ClausenC = 35, Atan2 = 36, ClausenS = 37, Cos = 38, Cosh = 39, CoshIntegral = 40, CosineIntegral = 41, Cot = 42,
    Coth = 43, Csc = 44, Csch = 45, BarnesG = 46, Dawson = 47, BesselK = 48, DegreeToRadian = 49, DHT = 50, DiffAiryAi = 51,
    DiffAiryAiZero = 52, DiffAiryBi = 53, DiffAiryBiZero = 54, DiffAiryGi = 55, DiffAiryHi = 56, Digamma = 57, DirichletBeta = 58, DirichletEta = 59, EllipticE = 60,
    EllipticF = 61, EllipticK = 62, EllipticPI = 63,
    Erf = 72, Erfc = 73, Erfi = 74, ExpIntegral = 75, ExpIntegralP = 76, ExpSign = 77, Floor = 78, FresnelC = 79, FresnelS = 80, Gamma = 81,
    ParabolicCylinderV = 82, GoodwinStaton = 83, HurwitzZeta = 85, Hyperfactorial = 86, Exp = 103, JacobiTheta1 = 108, JacobiTheta4 = 111,
    JacobiZeta = 112, LambertW = 113, Lg = 114, LnBarnesG = 115, LnErfi = 116, LnGamma = 117, Sign = 118, Log = 119,
    LogIntegral = 120, LogSign = 121, Mod = 123, Mul = 124, ParabolicCylinderD = 126, ParabolicCylinderU = 127,
    Sech = 128, PolyLogarithm2 = 131, Pow = 132, RadianToDegree = 133, Round = 136, Rounding = 137, RoundZero = 138,
    Sec = 139, SineIntegral = 140, Sinh = 141, SinhIntegral = 142, SphericalBesselJ = 143, VoightDiffKY = 144,
    SphericalBesselY = 145, Div = 146, Sqrt = 147, StruveH = 148, StruveL = 149, Sub = 150, Tan = 151, Tanh = 152,
    Truncate = 153, VoightDiffKX = 154, VoightDiffLX = 155, VoightDiffLY = 156, VoightK = 157, VoightL = 158,
    WeberE = 159, Zeta = 160, StepFun = 164, WrightOmega = 165,
    RandNorm = 200, RandCauchy, RandUniform, RandLogNorm, RandGamma };

double complex f2_cfun(double complex z, int tp)
{
    switch (tp) {
    case Abs: return cabs(z);
    case Sqrt: return csqrt(z);
    case Log: return clog(z);
    case Lg: return clog(z) / log(10);
    case Exp: return cexp(z);
    case Sin: return csin(z);
    case Cos: return ccos(z);
    case Tan: return ctan(z);
    case Cot: return 1 / ctan(z);
    case Sec: return 1 / ccos(z);
    case Csc: return 1 / csin(z);
    case ASin: return casin(z);
    case ACos: return cacos(z);
    case ATan: return catan(z);
    case ACot: return catan(1 / z);
    case ASec: return cacos(1 / z);
    case ACsc: return casin(1 / z);
    case Sinh: return csinh(z);
    case Cosh: return ccosh(z);
    case Tanh: return ctanh(z);
    case Coth: return 1 / ctanh(z);
    case Sech: return 1 / ccosh(z);
    case Csch: return 1 / csinh(z);
    case ASinh: return casinh(z);
    case ACosh: return cacosh(z);
    case ATanh: return catanh(z);
    case ACoth: return catanh(1 / z);
    case ASech: return cacosh(1 / z);
    case ACsch: return casinh(1 / z);
    case Sign: return z == 0 ? 0 : z / cabs(z);
    }
    return NAN;
}

/* integral of f(t; a) over [lo, hi] (hi = INFINITY allowed) */
typedef double (*f2_kern)(double t, const double *a);
struct f2_ip { f2_kern f; const double *a; };
static double f2_icb(double t, void *p) { struct f2_ip *q = p; return q->f(t, q->a); }
static double f2_integ(f2_kern f, const double *a, double lo, double hi)
{
    static gsl_integration_workspace *w;
    if (!w) { w = gsl_integration_workspace_alloc(2000); gsl_set_error_handler_off(); }
    struct f2_ip q = { f, a };
    gsl_function F = { f2_icb, &q };
    double r, e;
    if (isinf(lo) && isinf(hi)) gsl_integration_qagi(&F, 0, 1e-11, 2000, w, &r, &e);
    else if (isinf(hi)) gsl_integration_qagiu(&F, lo, 0, 1e-11, 2000, w, &r, &e);
    else if (isinf(lo)) gsl_integration_qagil(&F, hi, 0, 1e-11, 2000, w, &r, &e);
    else gsl_integration_qags(&F, lo, hi, 0, 1e-11, 2000, w, &r, &e);
    return r;
}
static double k_fresc(double t, const double *a) { return cos(M_PI * t * t / 2); }
static double k_fress(double t, const double *a) { return sin(M_PI * t * t / 2); }
static double k_goodwin(double t, const double *a) { return exp(-t * t) / (t + a[0]); }
static double k_anger(double t, const double *a) { return cos(a[0] * t - a[1] * sin(t)) / M_PI; }
static double k_weber(double t, const double *a) { return sin(a[0] * t - a[1] * sin(t)) / M_PI; }
static double k_struve(double t, const double *a) { return pow(1 - t * t, a[0] - 0.5) * (a[2] ? sinh(a[1] * t) : sin(a[1] * t)); }
static double k_voigtK(double t, const double *a) { return a[1] / M_PI * exp(-t * t) / ((a[0] - t) * (a[0] - t) + a[1] * a[1]); }
static double k_voigtL(double t, const double *a) { return (a[0] - t) / M_PI * exp(-t * t) / ((a[0] - t) * (a[0] - t) + a[1] * a[1]); }
/* Scorer functions (a[1] = 1: derivative): Hi(x) = 1/pi int_0^inf exp(-t^3/3 + x t) dt, and for
   x >= 0 Gi(x) = 1/pi int_0^inf sin(t^3/3 + x t) dt on the ray arg t = pi/6 */
static double k_hi(double t, const double *a) { return (a[1] ? t : 1) * exp(-t * t * t / 3 + a[0] * t) / M_PI; }
static double k_gi(double t, const double *a) { return (a[1] ? t : 1) * exp(-t * t * t / 3 - a[0] * t / 2) * sin(sqrt(3) / 2 * a[0] * t + (a[1] ? 5 : 1) * M_PI / 6) / M_PI; }

static double f2_bernoulli(int n)
{
    if (n < 0) return NAN;
    if (n == 1) return -0.5;
    if (n % 2) return 0;
    double *b = malloc(sizeof(double) * (n + 1)), r;
    b[0] = 1;
    for (int m = 1; m <= n; m++) {          /* B_m = -1/(m+1) sum_{k<m} C(m+1,k) B_k */
        double s = 0, c = 1;
        for (int k = 0; k < m; k++) { s += c * b[k]; c = c * (m + 1 - k) / (k + 1); }
        b[m] = -s / (m + 1);
    }
    r = b[n]; free(b);
    return r;
}
/* ln|G(x)| of the Barnes G function, its sign in *sg. From x = 20 on the asymptotic series of
   ln G(z + 1) (zeta'(-1) = -0.16542...); below, the Taylor series of ln G(1 + f), |f| <= 1/2,
   carried to x by G(y + 1) = Gamma(y) G(y) */
static double f2_lnbarnes(double x, int *sg)
{
    static const double B[] = { -1.0 / 30, 1.0 / 42, -1.0 / 30, 5.0 / 66, -691.0 / 2730, 7.0 / 6 };  /* B4 .. B14 */
    double s = 0, g, z = x - 1, y, p;
    *sg = 1;
    if (x <= 0 && x == floor(x)) { *sg = 0; return -INFINITY; }
    if (x >= 20) {
        s = z * z / 2 * log(z) - 0.75 * z * z + z / 2 * log(2 * M_PI) - log(z) / 12 - 0.16542114370045092921;
        for (int k = 1; k <= 6; k++) s += B[k - 1] / (4.0 * k * (k + 1) * pow(z, 2 * k));
        return s;
    }
    z = x - round(x); p = -z * z;
    s = z / 2 * log(2 * M_PI) - (z + (1 + M_EULER) * z * z) / 2;
    for (int k = 2; k < 80 && p != 0; k++) { p *= -z; s += gsl_sf_zeta_int(k) * p / (k + 1); }
    for (y = 1 + z; y < x - 0.5; y++) s += lgamma(y);
    for (; y > x + 0.5; y--) { gsl_sf_result r; gsl_sf_lngamma_sgn_e(y - 1, &r, &g); s -= r.val; *sg *= g; }
    return s;
}
/* Faddeeva w(z) = K + iL (libcerf) for y >= 0; below the axis the integrals that define K and L */
static double complex f2_w(double x, double y)
{
    double a[2] = { x, y };
    if (y >= 0) return w_of_z(x + I * y);
    return f2_integ(k_voigtK, a, -INFINITY, INFINITY) + I * f2_integ(k_voigtL, a, -INFINITY, INFINITY);
}
static double f2_theta(int k, double z, double q)
{
    double s = 0;
    for (int n = 0; n < 200; n++) {
        double t;
        switch (k) {
        case 1: t = 2 * ((n & 1) ? -1 : 1) * pow(q, (n + 0.5) * (n + 0.5)) * sin((2 * n + 1) * z); break;
        case 2: t = 2 * pow(q, (n + 0.5) * (n + 0.5)) * cos((2 * n + 1) * z); break;
        case 3: t = n ? 2 * pow(q, n * n) * cos(2 * n * z) : 1; break;
        default: t = n ? 2 * ((n & 1) ? -1 : 1) * pow(q, n * n) * cos(2 * n * z) : 1;
        }
        s += t;
        if (n > 2 && fabs(t) < 1e-17 * fabs(s)) break;
    }
    return s;
}
/* parabolic cylinder U(a, z) = D_(-a-1/2)(z): by Kummer's U for z >= 0, below by
   U(a, 0) u1 + U'(a, 0) u2 with the even and odd solutions through Kummer's M */
static double f2_pcU(double a, double z)
{
    double h = z * z / 2, e = exp(-z * z / 4);
    if (z >= 0) return pow(2, -a / 2 - 0.25) * e * gsl_sf_hyperg_U(a / 2 + 0.25, 0.5, h);
    return sqrt(M_PI) * e * (pow(2, -a / 2 - 0.25) * gsl_sf_gammainv(0.75 + a / 2) * gsl_sf_hyperg_1F1(a / 2 + 0.25, 0.5, h)
                             - z * pow(2, 0.25 - a / 2) * gsl_sf_gammainv(0.25 + a / 2) * gsl_sf_hyperg_1F1(a / 2 + 0.75, 1.5, h));
}
/* discrete Hartley transform H_k = sum_j x_j cas(2 pi j k / n) = Re F_k - Im F_k (GSL's real FFT) */
static void f2_dht(const double *x, int n, double *y)
{
    if (n <= 1) { if (n == 1) y[0] = x[0]; return; }
    double *c = malloc(sizeof(double) * n);
    memcpy(c, x, sizeof(double) * n);
    gsl_fft_real_wavetable *wt = gsl_fft_real_wavetable_alloc(n);
    gsl_fft_real_workspace *ws = gsl_fft_real_workspace_alloc(n);
    gsl_fft_real_transform(c, 1, n, wt, ws);
    y[0] = c[0];
    for (int k = 1; k < n; k++) {             /* half-complex: Re F_j at 2j - 1, Im F_j at 2j */
        int j = k <= n / 2 ? k : n - k;
        double im = 2 * j < n ? c[2 * j] : 0;
        y[k] = c[2 * j - 1] - (k > n / 2 ? -im : im);
    }
    gsl_fft_real_wavetable_free(wt); gsl_fft_real_workspace_free(ws); free(c);
}

double math_dirichletBeta(double s), math_ellipticK(double m), math_ellipticE(double m);      /* fun_special.c */
double f2_fun1(double x, int tp)
{
    static int once;
    if (!once) { gsl_set_error_handler_off(); once = 1; }
    switch (tp) {
    case Floor: return floor(x);
    case Ceiling: return ceil(x);
    case Round: return round(x);
    case Rounding: return rint(x);
    case RoundZero: case Truncate: return trunc(x);
    case Sign: return (x > 0) - (x < 0);
    case StepFun: return x >= 0;
    case DegreeToRadian: return x * M_PI / 180;
    case RadianToDegree: return x * 180 / M_PI;
    case Lg: return log10(x);
    case ExpSign: return (x > 0 ? 1 : -1) * expm1(fabs(x));
    case LogSign: return (x > 0 ? 1 : -1) * log1p(fabs(x));
    case AiryAi: return gsl_sf_airy_Ai(x, GSL_PREC_DOUBLE);
    case AiryBi: return gsl_sf_airy_Bi(x, GSL_PREC_DOUBLE);
    case DiffAiryAi: return gsl_sf_airy_Ai_deriv(x, GSL_PREC_DOUBLE);
    case DiffAiryBi: return gsl_sf_airy_Bi_deriv(x, GSL_PREC_DOUBLE);
    case AiryAiZero: return x >= 1 ? gsl_sf_airy_zero_Ai((unsigned)x) : NAN;
    case AiryBiZero: return x >= 1 ? gsl_sf_airy_zero_Bi((unsigned)x) : NAN;
    case DiffAiryAiZero: return x >= 1 ? gsl_sf_airy_zero_Ai_deriv((unsigned)x) : NAN;
    case DiffAiryBiZero: return x >= 1 ? gsl_sf_airy_zero_Bi_deriv((unsigned)x) : NAN;
    case BernoulliNumber: return f2_bernoulli((int)x);
    case AiryGi: case DiffAiryGi: case AiryHi: case DiffAiryHi: {   /* Gi + Hi = Bi */
        double a[2] = { x, tp == DiffAiryGi || tp == DiffAiryHi };
        if (tp == AiryGi || tp == DiffAiryGi) {
            if (x >= 0) return f2_integ(k_gi, a, 0, INFINITY);
            return (a[1] ? gsl_sf_airy_Bi_deriv(x, GSL_PREC_DOUBLE) : gsl_sf_airy_Bi(x, GSL_PREC_DOUBLE)) - f2_integ(k_hi, a, 0, INFINITY);
        }
        return f2_integ(k_hi, a, 0, INFINITY);
    }
    case BarnesG: { int sg; double l = f2_lnbarnes(x, &sg); return sg * exp(l); }
    case LnBarnesG: { int sg; double l = f2_lnbarnes(x, &sg); return sg < 0 ? NAN : l; }
    case Hyperfactorial: { int sg; double l = f2_lnbarnes(x + 1, &sg); return x > -1 ? exp(x * lgamma(x + 1) - l) : NAN; }  /* H(x) = Gamma(x+1)^x / G(x+1) */
    case CoshIntegral: return gsl_sf_Chi(x);
    case CosineIntegral: return gsl_sf_Ci(x);
    case SineIntegral: return gsl_sf_Si(x);
    case SinhIntegral: return gsl_sf_Shi(x);
    case Dawson: return gsl_sf_dawson(x);
    case Digamma: return gsl_sf_psi(x);
    case DirichletBeta: return math_dirichletBeta(x);
    case DirichletEta: return gsl_sf_eta(x);
    case Zeta: return gsl_sf_zeta(x);
    case EllipticK: return math_ellipticK(x);   /* parameter m = k^2 */
    case Erf: return erf(x);
    case Erfc: return erfc(x);
    case Erfi: return 2 / sqrt(M_PI) * exp(x * x) * gsl_sf_dawson(x);
    case LnErfi: return log(2 / sqrt(M_PI) * gsl_sf_dawson(x)) + x * x;
    case ExpIntegral: return gsl_sf_expint_Ei(x);
    case LogIntegral: return gsl_sf_expint_Ei(log(x));
    case FresnelC: return f2_integ(k_fresc, NULL, 0, x);
    case FresnelS: return f2_integ(k_fress, NULL, 0, x);
    case GoodwinStaton: { double a[1] = { x }; return f2_integ(k_goodwin, a, 0, INFINITY); }
    case Gamma: return tgamma(x);
    case LnGamma: return lgamma(x);
    case LambertW: return gsl_sf_lambert_W0(x);
    case WrightOmega: return x > 700 ? x - log(x) + log(x) / x : gsl_sf_lambert_W0(exp(x));
    case PolyLogarithm2: return gsl_sf_dilog(x);
    }
    return creal(f2_cfun(x, tp)) + 0 * cimag(f2_cfun(x, tp)) + (cimag(f2_cfun(x, tp)) != 0 ? NAN : 0);
}

/* fun_special.c's incomplete elliptic integrals (GSL's Carlson forms; amplitude phi, parameter
   m = k^2, characteristic n) and generalised exponential integral, shared so both paths agree */
double math_ellipticF(double phi, double m), math_ellipticE2(double phi, double m);
double math_ellipticPI2(double n, double m), math_expIntegralP(double p, double x), math_hurwitzZeta(double s, double a);
double math_BesselJ(double v, double x), math_BesselY(double v, double x), math_BesselI(double v, double x), math_BesselK(double v, double x);
double f2_fun2(double a, double x, int tp)
{
    double p[3] = { a, x, 0 };
    switch (tp) {
    case Add: return a + x;
    case Sub: return a - x;
    case Mul: return a * x;
    case Div: return a / x;
    case Pow: return pow(a, x);
    case Mod: return fmod(a, x);
    case Atan2: return atan2(a, x);
    case Beta: return gsl_sf_beta(a, x);
    case AGM: { double u = a, v = x; for (int i = 0; i < 60 && fabs(u - v) > 1e-16 * fabs(u); i++) { double t = (u + v) / 2; v = sqrt(u * v); u = t; } return u; }
    case BesselJ: return math_BesselJ(a, x);       /* negative orders and arguments as fun_special.c */
    case BesselY: return math_BesselY(a, x);
    case BesselI: return math_BesselI(a, x);
    case BesselK: return math_BesselK(a, x);
    case SphericalBesselJ: return (x < 0 && ((int)a & 1) ? -1 : 1) * gsl_sf_bessel_jl((int)a, fabs(x));   /* j_l(-x) = (-1)^l j_l(x) */
    case SphericalBesselY: return (x < 0 && !((int)a & 1) ? -1 : 1) * gsl_sf_bessel_yl((int)a, fabs(x));
    case HurwitzZeta: return math_hurwitzZeta(a, x);
    case Clausen: case ClausenS:  /* Sl/Cl of order a at x by the Fourier series */
    case ClausenC: {
        if (tp == Clausen && a == 2) return gsl_sf_clausen(x);
        double s = 0;
        for (int k = 1; k < 200000; k++) { double t = ((tp == ClausenC) ? cos(k * x) : sin(k * x)) / pow(k, a); s += t; if (a > 1.5 && k > 50 && fabs(1 / pow(k, a)) < 1e-17) break; }
        return s;
    }
    case JacobiTheta1: case JacobiTheta1 + 1: case JacobiTheta1 + 2: case JacobiTheta4: return f2_theta(tp - JacobiTheta1 + 1, x, a);
    case JacobiZeta: return math_ellipticE2(a, x) - math_ellipticE(x) / math_ellipticK(x) * math_ellipticF(a, x);
    case EllipticF: return math_ellipticF(a, x);      /* F(phi | m); one argument: phi = pi/2 */
    case EllipticE: return math_ellipticE2(a, x);     /* E(phi | m) */
    case EllipticPI: return math_ellipticPI2(a, x);   /* complete PI(n | m) */
    case ExpIntegralP:                                /* E_p(x), integer order by GSL's E_n */
        return a >= 0 && a == floor(a) && a < 1e6 ? gsl_sf_expint_En((int)a, x) : math_expIntegralP(a, x);
    case ParabolicCylinderD: return f2_pcU(-a - 0.5, x);
    case ParabolicCylinderU: return f2_pcU(a, x);
    case ParabolicCylinderV:   /* at a = -n-1/2 (pole of gamma) by V(a,0) u1 + V'(a,0) u2 as in f2_pcU */
        if (a < 0 && a + 0.5 == floor(a + 0.5))
            return M_PI * exp(-x * x / 4) * pow(2, a / 2 + 0.25) * (pow(gsl_sf_gammainv(0.75 - a / 2), 2) * gsl_sf_gammainv(0.25 + a / 2) * gsl_sf_hyperg_1F1(a / 2 + 0.25, 0.5, x * x / 2)
                + M_SQRT2 * x * pow(gsl_sf_gammainv(0.25 - a / 2), 2) * gsl_sf_gammainv(0.75 + a / 2) * gsl_sf_hyperg_1F1(a / 2 + 0.75, 1.5, x * x / 2));
        return gsl_sf_gamma(0.5 + a) / M_PI * ((a == floor(a) ? 0 : sin(M_PI * a)) * f2_pcU(a, x) + f2_pcU(a, -x));
    case AngerJ: return f2_integ(k_anger, p, 0, M_PI);
    case WeberE: return f2_integ(k_weber, p, 0, M_PI);
    case StruveH: case StruveL:
        if (x < 0 && a == floor(a)) return ((int)a & 1 ? 1 : -1) * f2_fun2(a, -x, tp);   /* (-1)^(a+1) at -x */
        p[2] = tp == StruveL;
        return 2 * pow(x / 2, a) / (sqrt(M_PI) * tgamma(a + 0.5)) * f2_integ(k_struve, p, 0, 1);
    case VoightK: return creal(f2_w(a, x));
    case VoightL: return cimag(f2_w(a, x));
    case VoightDiffKX: case VoightDiffKY: case VoightDiffLX: case VoightDiffLY: {
        double complex z = a + I * x, d = -2 * z * f2_w(a, x) + 2 * I / sqrt(M_PI);
        return tp == VoightDiffKX ? creal(d) : tp == VoightDiffLX ? cimag(d) : tp == VoightDiffKY ? -cimag(d) : creal(d);
    }
    }
    return NAN;
}

/* element by element; DHT transforms the whole array */
API void apiFun_calcFun(double *x, int32_t n, double *y, uint8_t tp)
{
    if (tp == DHT) f2_dht(x, n, y);
    else for (int i = 0; i < n; i++) y[i] = f2_fun1(x[i], tp);
}
/* a scalar on either side is paired with every element of the other */
API void apiFun_calcFun2(double *x, int32_t nx, double *y, int32_t ny, double *z, uint8_t tp)
{
    int n = nx > ny ? nx : ny;
    for (int i = 0; i < n; i++) z[i] = f2_fun2(x[nx == 1 ? 0 : i], y[ny == 1 ? 0 : i], tp);
}
API void apiFun_Copy(double *x, int32_t n, double *y) { memmove(y, x, sizeof(double) * n); }
API void apiFun_SortForValue(double *x, int32_t n, uint8_t ascend)
{
    qsort(x, n, sizeof(double), f2_cmpd);
    if (!ascend) for (int i = 0; i < n / 2; i++) { double t = x[i]; x[i] = x[n - 1 - i]; x[n - 1 - i] = t; }
}
static const double *f2_sortkey; static int f2_sortdir;
static int f2_cmpi(const void *a, const void *b)
{
    double x = f2_sortkey[*(const int32_t *)a], y = f2_sortkey[*(const int32_t *)b];
    int c = (x > y) - (x < y);
    return c ? f2_sortdir * c : (*(const int32_t *)a - *(const int32_t *)b);
}
/* writes into outIndex the indices of x in sorted order (x itself is left as it is) */
API void apiFun_SortForIndex(double *x, int32_t n, uint8_t ascend, int32_t *outIndex)
{
    for (int i = 0; i < n; i++) outIndex[i] = i;
    f2_sortkey = x; f2_sortdir = ascend ? 1 : -1;
    qsort(outIndex, n, sizeof(int32_t), f2_cmpi);
}

/* n random numbers of the distribution tp with the parameters a, b: normal (mean a, standard
   deviation b), Cauchy (location a, scale b), uniform on [a, b), log-normal (mu a, sigma b),
   gamma (shape a, scale b); GSL's generator, seeded once from the clock. */
API void apiFun_randFun(double a, double b, double *z, int32_t n, uint8_t tp)
{
    static gsl_rng *r;
    if (!r) { r = gsl_rng_alloc(gsl_rng_mt19937); gsl_rng_set(r, (unsigned long)time(NULL)); }
    for (int i = 0; i < n; i++)
        switch (tp) {
        case RandNorm: z[i] = a + gsl_ran_gaussian(r, b); break;
        case RandCauchy: z[i] = a + gsl_ran_cauchy(r, b); break;
        case RandUniform: z[i] = gsl_ran_flat(r, a, b); break;
        case RandLogNorm: z[i] = gsl_ran_lognormal(r, a, b); break;
        case RandGamma: z[i] = gsl_ran_gamma(r, a, b); break;
        default: z[i] = NAN;
        }
}
