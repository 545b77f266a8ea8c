/* Stand-in for the maker's native MathLib.dll: the scalar special functions (math_*) that
   ModuleFun.vb declares. They hand on to libm, GSL and libcerf; short formulas, series and
   numeric inversions fill the rest. Elliptic integrals take the parameter m = k^2 where the VB
   side names it m, and the modulus k where it names it k. */
#include "fun2.h"
#include <complex.h>
#include <cerf.h>
#include <gsl/gsl_errno.h>
#include <gsl/gsl_sf.h>
#include <gsl/gsl_cdf.h>
#include <gsl/gsl_integration.h>

__attribute__((constructor)) static void init_gsl(void) { gsl_set_error_handler_off(); }

#define M GSL_PREC_DOUBLE
#define F1(name, expr) API double name(double x) { return (expr); }
#define F2(name, a, b, expr) API double name(double a, double b) { return (expr); }

/* elementary */
F1(math_csc, 1 / sin(x)) F1(math_acsc, asin(1 / x)) F1(math_csch, 1 / sinh(x))
F1(math_acsch, asinh(1 / x)) F1(math_sec, 1 / cos(x)) F1(math_asec, acos(1 / x))
F1(math_sech, 1 / cosh(x)) F1(math_asech, acosh(1 / x)) F1(math_cot, cos(x) / sin(x))
F1(math_acot, x == 0 ? M_PI_2 : atan(1 / x)) F1(math_coth, 1 / tanh(x))
F1(math_acoth, atanh(1 / x)) F1(math_asinh, asinh(x)) F1(math_acosh, acosh(x))
F1(math_atanh, atanh(x)) F1(math_sin, sin(x)) F1(math_cos, cos(x)) F1(math_tan, tan(x))
F1(math_log10, log10(x)) F1(math_log2, log2(x)) F2(math_pow, x, y, pow(x, y))
/* sign-keeping exp/log pair: sgn(x)(e^|x|-1) and its inverse sgn(x)ln(1+|x|) */
F1(math_expSign, copysign(expm1(fabs(x)), x)) F1(math_logSign, copysign(log1p(fabs(x)), x))

/* gamma family */
F1(math_gamma, tgamma(x)) F1(math_lngamma, lgamma(x)) F1(math_digamma, gsl_sf_psi(x))
F2(math_polyGamma, n, x, gsl_sf_psi_n((int)lround(n), x))
F2(math_igamma, s, x, gsl_sf_gamma_inc_P(s, x))
F2(math_RLowerIncompleteGamma, a, x, gsl_sf_gamma_inc_P(a, x))
F2(math_RUpperIncompleteGamma, a, x, gsl_sf_gamma_inc_Q(a, x))
F2(math_InverseRUpperIncompleteGamma, a, q, gsl_cdf_gamma_Qinv(q, a, 1))
API double math_beta(double a, double b) {
  gsl_sf_result r;
  return gsl_sf_beta_e(a, b, &r) == 0 ? r.val : tgamma(a) * tgamma(b) / tgamma(a + b);
}
API double math_ibeta(double z, double a, double b) { return gsl_sf_beta_inc(a, b, z); }
API double math_InverseBeta(double p, double a, double b) { return gsl_cdf_beta_Pinv(p, a, b); }
API int32_t math_incompleteGamma(double s, double z, int32_t lower, double *ret) {
  double up = gsl_sf_gamma_inc(s, z);
  *ret = lower ? tgamma(s) - up : up;
  return isfinite(*ret);
}
/* Barnes G: series of log G(1+z) for |z| <= 1/2, then G(x+1) = Gamma(x) G(x) */
API double math_barnesG(double x) {
  if (x <= 0 && x == floor(x)) return 0;
  double f = 1;
  while (x > 1.5) { x -= 1; f *= tgamma(x); }
  while (x < 0.5) { f /= tgamma(x); x += 1; }
  double z = x - 1, s = z * (log(2 * M_PI) - 1) / 2 - (1 + M_EULER) * z * z / 2, p = z * z;
  for (int k = 3; k < 80; k++) { p *= -z; s -= gsl_sf_zeta_int(k - 1) * p / k; }
  return f * exp(s);
}
/* H(x) = Gamma(x+1)^x / G(x+1) */
F1(math_hyperfactorial, pow(tgamma(x + 1), x) / math_barnesG(x + 1))
API double math_mittagLeffler(double a, double b, double z) {
  double s = 0;
  for (int k = 0; k < 2000; k++) {
    double g = 1 / gsl_sf_gammainv(a * k + b), t = pow(z, k) / g;
    if (!isfinite(g)) continue;
    s += t;
    if (k > 5 && fabs(t) < 1e-17 * fabs(s)) break;
  }
  return s;
}
API double math_wrightBessel(double a, double b, double x) {
  double s = 0;
  for (int k = 0; k < 2000; k++) {
    double t = pow(x, k) / gsl_sf_fact(k > 170 ? 170 : k) * gsl_sf_gammainv(a * k + b);
    if (k > 170 || !isfinite(t)) break;
    s += t;
    if (k > 5 && fabs(t) < 1e-17 * fabs(s)) break;
  }
  return s;
}

/* zeta family */
API double math_zeta(double x) { return gsl_sf_zeta(x); }
/* GSL's for s > 1; for s < -5 Hurwitz's series zeta(1 - t, a) = 2 Gamma(t) / (2 pi)^t sum cos(pi t / 2 - 2 pi n a) / n^t
   (0 < a <= 1); otherwise Euler-Maclaurin summation after 10 terms, B_2j/(2j)! = (-1)^(j+1) 2 zeta(2j)/(2 pi)^2j */
API double math_hurwitzZeta(double s, double a) {
  if (s > 1 || a <= 0) return gsl_sf_hzeta(s, a);
  double r = 0, w = a + 10, f = s * pow(w, -s - 1);
  if (s < -5) {
    for (; a > 1; a--) r -= pow(a - 1, -s);
    for (int n = 1; n < 2000; n++) r += 2 * tgamma(1 - s) / pow(2 * M_PI, 1 - s) * cos(M_PI * (1 - s) / 2 - 2 * M_PI * n * a) / pow(n, 1 - s);
    return r;
  }
  for (int k = 0; k < 10; k++) r += pow(a + k, -s);
  r += pow(w, 1 - s) / (s - 1) + pow(w, -s) / 2;
  for (int j = 1; j <= 12; f *= (s + 2 * j - 1) * (s + 2 * j) / (w * w), j++)
    r += ((j & 1) ? 2 : -2) * gsl_sf_zeta_int(2 * j) / pow(2 * M_PI, 2 * j) * f;
  return r;
}
API double math_dirichletEta(double x) { return gsl_sf_eta(x); }
/* alternating series sum (-1)^k (2k+1)^-s by Cohen-Villegas-Zagier, functional equation below 0 */
API double math_dirichletBeta(double s) {
  if (s < 0.5)
    return pow(2 / M_PI, 1 - s) * sin(M_PI * (1 - s) / 2) * tgamma(1 - s) * math_dirichletBeta(1 - s);
  int n = 40;
  double d = pow(3 + sqrt(8), n), b = -1, c, sum = 0;
  d = (d + 1 / d) / 2; c = -d;
  for (int k = 0; k < n; k++) {
    c = b - c; sum += c * pow(2 * k + 1, -s);
    b *= (k + n) * (k - n) / ((k + 0.5) * (k + 1));
  }
  return sum / d;
}

/* Airy and Scorer */
F1(math_AiryAi, gsl_sf_airy_Ai(x, M)) F1(math_AiryBi, gsl_sf_airy_Bi(x, M))
F1(math_DiffAiryAi, gsl_sf_airy_Ai_deriv(x, M)) F1(math_DiffAiryBi, gsl_sf_airy_Bi_deriv(x, M))
F1(math_AiryAiZero, gsl_sf_airy_zero_Ai((unsigned)lround(x)))
F1(math_AiryBiZero, gsl_sf_airy_zero_Bi((unsigned)lround(x)))
F1(math_DiffAiryAiZero, gsl_sf_airy_zero_Ai_deriv((unsigned)lround(x)))
F1(math_DiffAiryBiZero, gsl_sf_airy_zero_Bi_deriv((unsigned)lround(x)))

/* integral helper: f(t, p) over [a, b] (b = INFINITY for a half line) */
static double quad(double (*f)(double, void *), void *p, double a, double b) {
  gsl_integration_workspace *w = gsl_integration_workspace_alloc(1000);
  gsl_function F = {f, p};
  double r = NAN, e;
  if (isinf(b)) gsl_integration_qagiu(&F, a, 0, 1e-12, 1000, w, &r, &e);
  else gsl_integration_qags(&F, a, b, 0, 1e-12, 1000, w, &r, &e);
  gsl_integration_workspace_free(w);
  return r;
}
static double hi_f(double t, void *p) { double x = *(double *)p; return exp(-t * t * t / 3 + x * t) / M_PI; }
static double hid_f(double t, void *p) { return t * hi_f(t, p); }
API double math_AiryHi(double x) { return quad(hi_f, &x, 0, INFINITY); }
API double math_DiffAiryHi(double x) { return quad(hid_f, &x, 0, INFINITY); }
API double math_AiryGi(double x) { return math_AiryBi(x) - math_AiryHi(x); }
API double math_DiffAiryGi(double x) { return math_DiffAiryBi(x) - math_DiffAiryHi(x); }

API double math_AGM(double a, double b) {
  for (int i = 0; i < 100 && fabs(a - b) > 1e-16 * fabs(a); i++) { double t = (a + b) / 2; b = sqrt(a * b); a = t; }
  return (a + b) / 2;
}

/* parabolic cylinder D_v(x) via Tricomi U (x >= 0) or Kummer M (x < 0) */
API double math_ParabolicCylinderD(double v, double x) {
  if (x >= 0) return pow(2, v / 2) * exp(-x * x / 4) * gsl_sf_hyperg_U(-v / 2, 0.5, x * x / 2);
  double z = x * x / 2;
  return pow(2, v / 2) * exp(-x * x / 4) * sqrt(M_PI) *
         (gsl_sf_hyperg_1F1(-v / 2, 0.5, z) * gsl_sf_gammainv((1 - v) / 2) -
          M_SQRT2 * x * gsl_sf_hyperg_1F1((1 - v) / 2, 1.5, z) * gsl_sf_gammainv(-v / 2));
}
API double math_ParabolicCylinderU(double a, double x) { return math_ParabolicCylinderD(-a - 0.5, x); }
API double math_ParabolicCylinderV(double a, double x) { return f2_fun2(a, x, 82); }   /* ParabolicCylinderV of fun2_apifun.c */

/* Lambert W and Wright omega */
F1(math_lambertW, gsl_sf_lambert_W0(x)) F1(math_invLambertW, x * exp(x))
API double math_wrightOmega(double x) {
  double w = x < 1 ? exp(x) : x - log(x);
  for (int i = 0; i < 100; i++) { double d = (w + log(w) - x) / (1 + 1 / w); w -= d; if (fabs(d) < 1e-16 * w) break; }
  return w;
}

/* exponential and trigonometric integrals */
F1(math_sineIntegral, gsl_sf_Si(x)) F1(math_cosineIntegral, gsl_sf_Ci(x))
F1(math_sinhIntegral, gsl_sf_Shi(x)) F1(math_coshIntegral, gsl_sf_Chi(x))
F1(math_logIntegral, gsl_sf_expint_Ei(log(x))) F1(math_expIntegral, gsl_sf_expint_Ei(x))
/* generalised E_p(x) = x^(p-1) Gamma(1-p, x) */
F2(math_expIntegralP, p, x, pow(x, p - 1) * gsl_sf_gamma_inc(1 - p, x))

/* Carlson forms */
#define RF(x, y, z) gsl_sf_ellint_RF(x, y, z, M)
#define RD(x, y, z) gsl_sf_ellint_RD(x, y, z, M)
#define RJ(x, y, z, p) gsl_sf_ellint_RJ(x, y, z, p, M)
F2(math_ellipticRC, x, y, gsl_sf_ellint_RC(x, y, M))
API double math_ellipticRF(double x, double y, double z) { return RF(x, y, z); }
API double math_ellipticRD(double x, double y, double z) { return RD(x, y, z); }
API double math_ellipticRJ(double x, double y, double z, double p) { return RJ(x, y, z, p); }
API double math_ellipticRG(double x, double y, double z) {
  if (z == 0) { double t = z; z = x; x = t; }
  if (z == 0) { double t = z; z = y; y = t; }
  if (z == 0) return 0;
  return (z * RF(x, y, z) - (x - z) * (y - z) * RD(x, y, z) / 3 + sqrt(x * y / z)) / 2;
}
/* normalised complete forms: RK = 2/pi RF(0,x,y), RE = 4/pi RG(0,x,y) (both 1 at x = y = 1) */
F2(math_ellipticRK, x, y, 2 / M_PI * RF(0, x, y))
F2(math_ellipticRE, x, y, 4 / M_PI * math_ellipticRG(0, x, y))
/* symmetric mean of RD over the three arguments (R_{-3/2}(1/2,1/2,1/2; x,y,z)) */
API double math_ellipticRM(double x, double y, double z) { return (RD(x, y, z) + RD(y, z, x) + RD(z, x, y)) / 3; }

F1(math_ellipticK, RF(0, 1 - x, 1))
F1(math_ellipticE, RF(0, 1 - x, 1) - x / 3 * RD(0, 1 - x, 1))
F2(math_ellipticPI2, n, m, RF(0, 1 - m, 1) + n / 3 * RJ(0, 1 - m, 1, 1 - n))
/* incomplete forms in phi reduced to [-pi/2, pi/2] plus whole half periods */
static double ellF(double phi, double m, double n, int kind) {
  double k = round(phi / M_PI), p = phi - k * M_PI, s = sin(p), c = cos(p), y = 1 - m * s * s, r, full;
  if (kind == 0) { r = s * RF(c * c, y, 1); full = math_ellipticK(m); }
  else if (kind == 1) { r = s * RF(c * c, y, 1) - m * s * s * s / 3 * RD(c * c, y, 1); full = math_ellipticE(m); }
  else { r = s * RF(c * c, y, 1) + n * s * s * s / 3 * RJ(c * c, y, 1, 1 - n * s * s); full = k ? math_ellipticPI2(n, m) : 0; }
  return r + 2 * k * full;
}
F2(math_ellipticF, phi, m, ellF(phi, m, 0, 0))
F2(math_ellipticE2, phi, m, ellF(phi, m, 0, 1))
API double math_ellipticPI(double n, double phi, double m) { return ellF(phi, m, n, 2); }
/* Jacobi zeta and Heumann lambda, modulus k */
F2(math_jacobiZeta, phi, k, ellF(phi, k * k, 0, 1) - math_ellipticE(k * k) / math_ellipticK(k * k) * ellF(phi, k * k, 0, 0))
API double math_heumannLambda(double phi, double k) {
  double m = k * k, K = math_ellipticK(m), E = math_ellipticE(m), F = ellF(phi, 1 - m, 0, 0), E2 = ellF(phi, 1 - m, 0, 1);
  return 2 / M_PI * (E * F + K * E2 - K * F);
}
/* Bulirsch's forms written with Carlson's */
API double math_bulirschCel(double kc, double p, double a, double b) {
  double y = kc * kc;
  return a * RF(0, y, 1) + (b - p * a) / 3 * RJ(0, y, 1, p);
}
API double math_bulirschEl1(double x, double kc) { return x * RF(1, 1 + kc * kc * x * x, 1 + x * x); }
API double math_bulirschEl2(double x, double kc, double a, double b) {
  double y = 1 + kc * kc * x * x, z = 1 + x * x;
  return a * x * RF(1, y, z) + (b - a) * x * x * x / 3 * RD(1, y, z);
}
API double math_bulirschEl3(double x, double kc, double p) {
  double y = 1 + kc * kc * x * x, z = 1 + x * x;
  return x * RF(1, y, z) + (1 - p) * x * x * x / 3 * RJ(1, y, z, 1 + p * x * x);
}

/* Jacobi theta (nome q) and elliptic functions (modulus k) */
static double theta(int j, double z, double q) {
  double s = 0;
  for (int n = 0; n < 200; n++) {
    double t;
    if (j == 1) t = 2 * (n & 1 ? -1 : 1) * pow(q, (n + 0.5) * (n + 0.5)) * sin((2 * n + 1) * z);
    else if (j == 2) t = 2 * pow(q, (n + 0.5) * (n + 0.5)) * cos((2 * n + 1) * z);
    else t = (n ? 2 : 1) * (j == 4 && (n & 1) ? -1 : 1) * pow(q, (double)n * n) * cos(2 * n * z);
    s += t;
    if (n > 2 && fabs(t) < 1e-18) break;
  }
  return s;
}
F2(math_jacobiTheta1, z, q, theta(1, z, q)) F2(math_jacobiTheta2, z, q, theta(2, z, q))
F2(math_jacobiTheta3, z, q, theta(3, z, q)) F2(math_jacobiTheta4, z, q, theta(4, z, q))
static double elj(double u, double k, int which) {
  double sn, cn, dn;
  gsl_sf_elljac_e(u, k * k, &sn, &cn, &dn);
  if (which == 1) return sn;
  if (which == 2) return cn;
  if (which == 3) return dn;
  double K = math_ellipticK(k * k), n = round(u / (2 * K));
  return n * M_PI + (cn == 0 ? copysign(M_PI_2, sn) : atan(sn / cn));
}
F2(math_jacobiEllipticAm, u, k, elj(u, k, 0)) F2(math_jacobiEllipticSn, u, k, elj(u, k, 1))
F2(math_jacobiEllipticCn, u, k, elj(u, k, 2)) F2(math_jacobiEllipticDn, u, k, elj(u, k, 3))

/* Bessel functions of real order */
static int isint(double v) { return v == floor(v) && fabs(v) < 1e6; }
static double bes(int kind, double v, double x) {
  if (x == 0 && kind == 0 && (v >= 0 || isint(v))) return v == 0;   /* J_0(0) = 1, J_n(0) = 0 */
  if (isint(v) && x < 0 && kind < 3) { int n = (int)fabs(v); double r = bes(kind, v, -x); return kind == 0 || kind == 2 ? ((n & 1) ? -r : r) : NAN; }
  if (v < 0) {
    double a = -v, s = sin(M_PI * a), c = cos(M_PI * a);
    if (isint(a)) s = 0, c = ((int)a & 1) ? -1 : 1;
    switch (kind) {
    case 0: return c * gsl_sf_bessel_Jnu(a, x) - (s ? s * gsl_sf_bessel_Ynu(a, x) : 0);
    case 1: return s * gsl_sf_bessel_Jnu(a, x) + c * gsl_sf_bessel_Ynu(a, x);
    case 2: return gsl_sf_bessel_Inu(a, x) + (s ? 2 / M_PI * s * gsl_sf_bessel_Knu(a, x) : 0);
    default: return gsl_sf_bessel_Knu(a, x);
    }
  }
  switch (kind) {
  case 0: return gsl_sf_bessel_Jnu(v, x);
  case 1: return gsl_sf_bessel_Ynu(v, x);
  case 2: return gsl_sf_bessel_Inu(v, x);
  default: return gsl_sf_bessel_Knu(v, x);
  }
}
F2(math_BesselJ, n, x, bes(0, n, x)) F2(math_BesselY, n, x, bes(1, n, x))
F2(math_BesselI, n, x, bes(2, n, x)) F2(math_BesselK, n, x, bes(3, n, x))
F2(math_SphericalBesselJ, n, x, x == 0 ? (n == 0) : sqrt(M_PI / (2 * x)) * bes(0, n + 0.5, x))
F2(math_SphericalBesselY, n, x, sqrt(M_PI / (2 * x)) * bes(1, n + 0.5, x))

/* hypergeometric */
F2(math_Hypergeometric0F1, a, z, gsl_sf_hyperg_0F1(a, z))
API double math_Hypergeometric1F1(double a, double b, double z) { return gsl_sf_hyperg_1F1(a, b, z); }
API double math_Hypergeometric2F1(double a, double b, double c, double z) { return gsl_sf_hyperg_2F1(a, b, c, z); }
API double math_hypergeometricU(double a, double b, double z) { return gsl_sf_hyperg_U(a, b, z); }
API double math_Hypergeometric_mFn(double *a, int32_t an, double *b, int32_t bn, double x) {
  double s = 1, t = 1;
  for (int k = 0; k < 5000; k++) {
    for (int i = 0; i < an; i++) t *= a[i] + k;
    for (int i = 0; i < bn; i++) t /= b[i] + k;
    t *= x / (k + 1);
    s += t;
    if (t == 0 || (k > 3 && fabs(t) < 1e-17 * fabs(s)) || !isfinite(s)) break;
  }
  return s;
}
API double math_whittakerM(double k, double m, double z) { return exp(-z / 2) * pow(z, m + 0.5) * gsl_sf_hyperg_1F1(m - k + 0.5, 1 + 2 * m, z); }
API double math_whittakerW(double k, double m, double z) { return exp(-z / 2) * pow(z, m + 0.5) * gsl_sf_hyperg_U(m - k + 0.5, 1 + 2 * m, z); }

/* Struve: power series, or for H at large z the integral form (v > -1/2) */
typedef struct { double v, z; } vz;
static double struve_f(double t, void *p) { vz *q = p; return pow(1 - t * t, q->v - 0.5) * sin(q->z * t); }
static double struve(double v, double z, int L) {
  if (!L && fabs(z) > 15 && v > -0.5) {
    vz p = {v, z};
    return 2 * pow(z / 2, v) / (sqrt(M_PI) * tgamma(v + 0.5)) * quad(struve_f, &p, 0, 1);
  }
  double s = 0;
  for (int k = 0; k < 500; k++) {
    double t = pow(z / 2, 2 * k + v + 1) * gsl_sf_gammainv(k + 1.5) * gsl_sf_gammainv(k + v + 1.5);
    s += (!L && (k & 1)) ? -t : t;
    if (k > 3 && fabs(t) < 1e-17 * fabs(s)) break;
  }
  return s;
}
F2(math_StruveH, v, z, struve(v, z, 0)) F2(math_StruveL, v, z, struve(v, z, 1))

/* Anger J and Weber E by quadrature */
static double anger_f(double t, void *p) { vz *q = p; return cos(q->v * t - q->z * sin(t)) / M_PI; }
static double weber_f(double t, void *p) { vz *q = p; return sin(q->v * t - q->z * sin(t)) / M_PI; }
API double math_angerJ(double v, double z) { vz p = {v, z}; return quad(anger_f, &p, 0, M_PI); }
API double math_weberE(double v, double z) { vz p = {v, z}; return quad(weber_f, &p, 0, M_PI); }

/* Clausen: Li_n(e^{iz}) = C_n(z) + i S_n(z), by the series in mu = iz about 0 (|z| <= pi) */
static double complex polylog_eiz(int n, double z) {
  z = remainder(z, 2 * M_PI);
  double complex mu = I * z;
  if (n <= 1 || z == 0) return n == 1 ? -clog(1 - cexp(mu)) : (n == 0 ? cexp(mu) / (1 - cexp(mu)) : gsl_sf_zeta_int(n));
  double H = 0, f = 1;
  for (int j = 1; j < n; j++) { H += 1.0 / j; f *= j; }
  double complex s = cpow(mu, n - 1) / f * (H - clog(-mu)), p = 1;
  for (int k = 0; k < 200; k++) {
    if (k) p *= mu / k;
    if (k == n - 1) continue;
    double complex t = gsl_sf_zeta_int(n - k) * p;
    s += t;
    if (k > n + 2 && t != 0 && cabs(t) < 1e-18 * cabs(s)) break;
  }
  return s;
}
API double math_ClausenC(double n, double z) { return creal(polylog_eiz((int)lround(n), z)); }
API double math_ClausenS(double n, double z) { return cimag(polylog_eiz((int)lround(n), z)); }
API double math_Clausen(double n, double z) { int k = (int)lround(n); return k & 1 ? math_ClausenC(k, z) : math_ClausenS(k, z); }
F1(math_polyLogarithm2, gsl_sf_dilog(x))

/* orthogonal polynomials */
API double math_polyLaguerre(int32_t n, double x) { return gsl_sf_laguerre_n(n, 0, x); }
API double math_polyHermite(int32_t n, double x) { return gsl_sf_hermite(n, x); }
API double math_polyLegendre(int32_t n, double x) { return gsl_sf_legendre_Pl(n, x); }

/* error-function family (libcerf) */
F1(math_erf, erf(x)) F1(math_erfc, erfc(x)) F1(math_erfi, erfi(x)) F1(math_dawson, dawson(x))
F1(math_fresnelC, creal((1 + I) / 2 * cerf(sqrt(M_PI) / 2 * (1 - I) * x)))
F1(math_fresnelS, cimag((1 + I) / 2 * cerf(sqrt(M_PI) / 2 * (1 - I) * x)))
F1(math_lnErfi, x < 5 ? log(erfi(x)) : log(2 / sqrt(M_PI)) + x * x + log(dawson(x)))
API void math_erfz(double xr, double xi, double *yr, double *yi) {
  double complex r = cerf(xr + I * xi);
  *yr = creal(r); *yi = cimag(r);
}
API double math_invErf(double x) {
  if (fabs(x) >= 1) return x == 1 ? INFINITY : x == -1 ? -INFINITY : NAN;
  double y = gsl_cdf_ugaussian_Pinv((1 + x) / 2) / M_SQRT2;
  for (int i = 0; i < 2; i++) y -= (erf(y) - x) / (2 / sqrt(M_PI) * exp(-y * y));
  return y;
}
F1(math_invErfc, x > 0 && x < 2 ? gsl_cdf_ugaussian_Qinv(x / 2) / M_SQRT2 : math_invErf(1 - x))
/* Voigt K + iL = w(x + iy); w'(z) = -2 z w(z) + 2i/sqrt(pi) */
F2(math_voigtFunK, x, y, creal(w_of_z(x + I * y))) F2(math_voigtFunL, x, y, cimag(w_of_z(x + I * y)))
static double complex dw(double x, double y) { double complex z = x + I * y; return -2 * z * w_of_z(z) + 2 * I / sqrt(M_PI); }
F2(math_voigtDiffKX, x, y, creal(dw(x, y))) F2(math_voigtDiffKY, x, y, -cimag(dw(x, y)))
F2(math_voigtDiffLX, x, y, cimag(dw(x, y))) F2(math_voigtDiffLY, x, y, creal(dw(x, y)))
/* Goodwin-Staton G(x) = int_0^inf e^{-t^2}/(t+x) dt = sqrt(pi) D(x) - e^{-x^2} Ei(x^2)/2 */
F1(math_goodwinStaton, sqrt(M_PI) * dawson(x) - exp(-x * x) * gsl_sf_expint_Ei(x * x) / 2)

/* inverses of increasing functions by bracketing and bisection */
static double inv(double (*f)(double), double y, double lo, double hi, double lim_lo, double lim_hi) {
  while (f(lo) > y && lo > lim_lo) { hi = lo; lo = lo - (hi - lo + 1) * 2; if (lo < lim_lo) lo = lim_lo; }
  while (f(hi) < y && hi < lim_hi) { lo = hi; hi = hi + (hi - lo + 1) * 2; if (hi > lim_hi) hi = lim_hi; }
  for (int i = 0; i < 200; i++) { double m = (lo + hi) / 2; if (f(m) < y) lo = m; else hi = m; }
  return (lo + hi) / 2;
}
static double nzeta(double x) { return -gsl_sf_zeta(x); }
F1(math_invErfi, inv(erfi, x, -1, 1, -30, 30))
F1(math_invLnErfi, inv(math_lnErfi, x, 1e-300, 2, 1e-300, 1e150))
F1(math_invGamma, inv(lgamma, log(x), 1.4616321449683623, 3, 1.4616321449683623, 171.6))
F1(math_invZeta, x > 1 ? inv(nzeta, -x, 1 + 1e-12, 2, 1 + 1e-15, 1e4) : NAN)
F1(math_invSinhIntegral, inv(gsl_sf_Shi, x, -1, 1, -700, 700))
F1(math_invCoshIntegral, inv(gsl_sf_Chi, x, 1e-300, 1, 1e-300, 700))
