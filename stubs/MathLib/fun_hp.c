/* Stand-in for the maker's native MathLib.dll: exact fractions (fraction_*, on GMP rationals)
   and high-precision decimals (hp_*, on MPFR) that ModuleFun.vb declares. Both talk to the
   program in base-10^7 limbs; operation codes are ModuleHighPrecision.FractionFun_E. */
#include "mathlib.h"
#include <stdlib.h>
#include <string.h>
#include <gmp.h>
#include <mpfr.h>

enum { ADD, SUB, MUL, DIV, MOD, GCD, LCM, QUOT, CMP, POW = 21, NOT = 41, ABS, INV, COPY, SELFADD, INVSUM, NUMER, DENOM,
       SQRT, LOG, SIN, COS, TAN, COT, ASIN, ACOS, ATAN, ACOT, EXP, POW2, SINH, COSH, TANH, COTH, ASINH, ACOSH, ATANH, ACOTH,
       TOINT, GAMMA = 75, PI = 200, APERY = 206, CATALAN = 209, EULER, GOLDEN, CONST_E, SILVER, FACT = 250 };

/* ---------- limbs <-> GMP integers ---------- */
static void from_limbs(mpz_t z, const int64_t *v, int n) {
  mpz_set_ui(z, 0);
  for (int i = n - 1; i >= 0; i--) { mpz_mul_ui(z, z, 10000000); mpz_add_ui(z, z, (unsigned long)llabs(v[i])); }
}
static int limb_count(const mpz_t z) { return mpz_sgn(z) ? (int)((mpz_sizeinbase(z, 10) + 6) / 7) + 1 : 1; }
/* writes the limbs of |z|, least significant first; returns the count */
static int to_limbs(const mpz_t z, int64_t *v) {
  mpz_t t; mpz_init(t); mpz_abs(t, z);
  int n = 0;
  do { v[n++] = (int64_t)mpz_fdiv_ui(t, 10000000); mpz_fdiv_q_ui(t, t, 10000000); } while (mpz_sgn(t));
  mpz_clear(t);
  return n;
}
static int exact_limbs(const mpz_t z) { int64_t *v = malloc(sizeof(int64_t) * limb_count(z)); int n = to_limbs(z, v); free(v); return n; }

/* ---------- fractions ---------- */
typedef struct { mpq_t q; int inf; } frac;
static void fr_fin(void *p) { mpq_clear(((frac *)p)->q); }
static frac *fr_new(void) { frac *f = ml_handle(sizeof(frac), fr_fin); mpq_init(f->q); return f; }
/* n/d; a zero denominator gives infinity with the sign of n */
static frac *fr_nd(const mpz_t n, const mpz_t d) {
  frac *f = fr_new();
  if (!mpz_sgn(d)) { f->inf = 1; mpq_set_si(f->q, mpz_sgn(n) < 0 ? -1 : 1, 1); return f; }
  mpq_set_num(f->q, n); mpq_set_den(f->q, d);
  if (mpz_sgn(d) < 0) { mpz_neg(mpq_numref(f->q), mpq_numref(f->q)); mpz_neg(mpq_denref(f->q), mpq_denref(f->q)); }
  mpq_canonicalize(f->q);
  return f;
}
static frac *fr_q(const mpq_t q) { frac *f = fr_new(); mpq_set(f->q, q); return f; }
API frac *fraction_create(int64_t *num, int32_t nn, int64_t *den, int32_t dn, int32_t negative) {
  mpz_t n, d; mpz_inits(n, d, NULL);
  from_limbs(n, num, nn); from_limbs(d, den, dn);
  if (negative) mpz_neg(n, n);
  frac *f = fr_nd(n, d);
  mpz_clears(n, d, NULL);
  return f;
}
API void fraction_attribute(frac *a, int32_t *v) {
  v[0] = a->inf; v[1] = mpq_sgn(a->q) < 0;
  v[2] = exact_limbs(mpq_numref(a->q)); v[3] = exact_limbs(mpq_denref(a->q));
}
API void fraction_data(frac *a, int64_t *num, int64_t *den) { to_limbs(mpq_numref(a->q), num); to_limbs(mpq_denref(a->q), den); }
API int32_t fraction_compare(frac *a, frac *b) {
  if (a->inf || b->inf) { int x = a->inf ? mpq_sgn(a->q) : 0, y = b->inf ? mpq_sgn(b->q) : 0; if (x == y && !x) x = mpq_sgn(a->q), y = mpq_sgn(b->q); return (x > y) - (x < y); }
  int c = mpq_cmp(a->q, b->q);
  return (c > 0) - (c < 0);
}
API frac *fraction_fun(frac *a, int64_t v1, int64_t v2, int32_t tp) {
  mpq_t r; mpq_init(r);
  mpz_t t, u; mpz_inits(t, u, NULL);
  frac *f = NULL;
  switch (tp) {
  case NOT: mpq_neg(r, a->q); f = fr_q(r); f->inf = a->inf; break;
  case ABS: mpq_abs(r, a->q); f = fr_q(r); f->inf = a->inf; break;
  case COPY: f = fr_q(a->q); f->inf = a->inf; break;
  case INV: f = a->inf ? fr_q(r) : fr_nd(mpq_denref(a->q), mpq_numref(a->q)); break;
  case NUMER: mpq_set_z(r, mpq_numref(a->q)); f = fr_q(r); break;
  case DENOM: mpq_set_z(r, mpq_denref(a->q)); f = fr_q(r); break;
  case SELFADD: mpq_set_si(r, v1, 1); mpq_add(a->q, a->q, r); f = a; break;
  case POW: {
    unsigned long e = (unsigned long)llabs(v1);
    mpz_pow_ui(t, mpq_numref(a->q), e); mpz_pow_ui(u, mpq_denref(a->q), e);
    f = v1 < 0 ? fr_nd(u, t) : fr_nd(t, u);
    break;
  }
  case FACT: /* v1! / v2! */
    mpz_fac_ui(t, v1 > 0 ? v1 : 0); mpz_fac_ui(u, v2 > 0 ? v2 : 0); f = fr_nd(t, u); break;
  default: mpz_set_ui(t, 0); mpz_set_ui(u, 0); f = fr_nd(t, u); break; /* unknown code: infinity */
  }
  mpq_clear(r); mpz_clears(t, u, NULL);
  return f;
}
API frac *fraction_fun2(frac *a, frac *b, int32_t tp, int32_t *flag) {
  mpq_t r; mpq_init(r);
  mpz_t t, u; mpz_inits(t, u, NULL);
  frac *f;
  if (a->inf || b->inf) { mpz_set_si(t, mpq_sgn(a->q) * (a->inf ? 1 : 0) + mpq_sgn(b->q) * (b->inf ? 1 : 0)); f = fr_nd(t, u); goto done; }
  switch (tp) {
  case ADD: mpq_add(r, a->q, b->q); f = fr_q(r); break;
  case SUB: mpq_sub(r, a->q, b->q); f = fr_q(r); break;
  case MUL: mpq_mul(r, a->q, b->q); f = fr_q(r); break;
  case DIV:
    mpz_mul(t, mpq_numref(a->q), mpq_denref(b->q)); mpz_mul(u, mpq_denref(a->q), mpq_numref(b->q)); f = fr_nd(t, u); break;
  case QUOT: case MOD: /* q = floor(a/b), a mod b = a - b q */
    mpz_mul(t, mpq_numref(a->q), mpq_denref(b->q)); mpz_mul(u, mpq_denref(a->q), mpq_numref(b->q));
    if (!mpz_sgn(u)) { f = fr_nd(t, u); break; }
    mpz_fdiv_q(t, t, u); mpq_set_z(r, t);
    if (tp == MOD) { mpq_mul(r, r, b->q); mpq_sub(r, a->q, r); }
    f = fr_q(r); break;
  case GCD: case LCM: {
    mpz_t n, d; mpz_inits(n, d, NULL);
    if (tp == GCD) { mpz_gcd(n, mpq_numref(a->q), mpq_numref(b->q)); mpz_lcm(d, mpq_denref(a->q), mpq_denref(b->q)); }
    else { mpz_lcm(n, mpq_numref(a->q), mpq_numref(b->q)); mpz_gcd(d, mpq_denref(a->q), mpq_denref(b->q)); }
    f = fr_nd(n, d); mpz_clears(n, d, NULL); break;
  }
  case CMP: mpq_set_si(r, fraction_compare(a, b), 1); f = fr_q(r); break;
  default: f = fr_nd(t, u); break;
  }
done:
  if (flag) *flag = 1;
  mpq_clear(r); mpz_clears(t, u, NULL);
  return f;
}
/* 1/a[0] + 1/a[1] + ... */
API frac *fraction_InvSum(int64_t *a, int32_t n) {
  mpq_t s, t; mpq_inits(s, t, NULL);
  frac *f;
  for (int i = 0; i < n; i++) {
    if (!a[i]) { mpz_t x, y; mpz_inits(x, y, NULL); mpz_set_ui(x, 1); f = fr_nd(x, y); mpz_clears(x, y, NULL); mpq_clears(s, t, NULL); return f; }
    mpq_set_si(t, a[i] < 0 ? -1 : 1, (unsigned long)llabs(a[i])); mpq_add(s, s, t);
  }
  f = fr_q(s);
  mpq_clears(s, t, NULL);
  return f;
}
/* N = trunc(q * 10^(7k)) */
static void scaled(mpz_ptr N, mpq_srcptr q, long k) {
  mpz_t pw; mpz_init(pw);
  mpz_ui_pow_ui(pw, 10, 7 * labs(k));
  if (k >= 0) { mpz_mul(N, mpq_numref(q), pw); mpz_tdiv_q(N, N, mpq_denref(q)); }
  else { mpz_mul(pw, pw, mpq_denref(q)); mpz_tdiv_q(N, mpq_numref(q), pw); }
  mpz_clear(pw);
}
/* decimal value: limbs most significant first into num (at most p of them; the sign rides on the
   first), their count into n; returns the exponent in limbs (value = limbs * 10^(7*ret)) */
API int32_t fraction_ToFloat(frac *a, int64_t *num, int32_t *n, int32_t p) {
  if (p < 1) p = 1;
  mpz_t N, pw; mpz_inits(N, pw, NULL);
  long t = ((long)mpz_sizeinbase(mpq_numref(a->q), 10) - (long)mpz_sizeinbase(mpq_denref(a->q), 10));
  long k = p - 1 - (t >= 0 ? t / 7 : -((-t + 6) / 7));
  int64_t *v = malloc(sizeof(int64_t) * (p + 4));
  int cnt;
  for (int it = 0; it < 8; it++) { /* k is right to within a limb; settle it */
    scaled(N, a->q, k); cnt = exact_limbs(N);
    if (cnt > p) { k--; continue; }
    if (cnt < p && mpz_sgn(N)) { scaled(pw, a->q, k + 1); if (exact_limbs(pw) <= p) { k++; continue; } }
    break;
  }
  if (!mpz_sgn(N)) { num[0] = 0; *n = 1; free(v); mpz_clears(N, pw, NULL); return 0; }
  cnt = to_limbs(N, v);
  int lo = 0;
  while (lo < cnt - 1 && v[lo] == 0) { lo++; k--; }
  for (int i = 0; i < cnt - lo; i++) num[i] = v[cnt - 1 - i];
  if (mpz_sgn(N) < 0) num[0] = -num[0];
  *n = cnt - lo;
  free(v); mpz_clears(N, pw, NULL);
  return (int32_t)-k;
}

/* ---------- high precision ---------- */
typedef struct { mpfr_t v; int digits; } hp;
static void hp_fin(void *p) { mpfr_clear(((hp *)p)->v); }
static hp *hp_new(int digits) {
  if (digits < 7) digits = 7;
  hp *h = ml_handle(sizeof(hp), hp_fin);
  h->digits = digits;
  mpfr_init2(h->v, (mpfr_prec_t)(digits * 3.3219280948873623) + 64);
  return h;
}
API hp *hp_CreateByValue2(int64_t *v, int32_t vn, int64_t vpow, uint8_t negative) {
  mpz_t z; mpz_init(z);
  from_limbs(z, v, vn);
  hp *h = hp_new(vn * 7 > 210 ? vn * 7 : 210);
  h->digits = exact_limbs(z) * 7;
  if (h->digits < 7) h->digits = 7;
  mpfr_t p; mpfr_init2(p, mpfr_get_prec(h->v));
  mpfr_ui_pow_ui(p, 10, 7 * (unsigned long)llabs(vpow), MPFR_RNDN);
  mpfr_set_z(h->v, z, MPFR_RNDN);
  if (vpow >= 0) mpfr_mul(h->v, h->v, p, MPFR_RNDN); else mpfr_div(h->v, h->v, p, MPFR_RNDN);
  if (negative) mpfr_neg(h->v, h->v, MPFR_RNDN);
  mpfr_clear(p); mpz_clear(z);
  return h;
}
/* decimal digits of |h| as limbs (least significant first) and exponent in limbs */
static int hp_limbs(hp *h, int64_t *out, int64_t *e) {
  if (!mpfr_number_p(h->v) || mpfr_zero_p(h->v)) { *e = 0; return 0; }
  mpfr_exp_t ex;
  char *s = mpfr_get_str(NULL, &ex, 10, h->digits, h->v, MPFR_RNDN), *d = s + (s[0] == '-');
  int L = (int)strlen(d);
  while (L > 1 && d[L - 1] == '0') L--;
  long E = (long)ex - L, E7 = E >= 0 ? E / 7 : -((-E + 6) / 7), pad = E - 7 * E7;
  int tot = L + (int)pad, n = (tot + 6) / 7;
  if (out)
    for (int i = 0; i < n; i++) {
      int64_t x = 0;
      for (int j = 0; j < 7; j++) { int pos = tot - 7 * i - 7 + j; x = x * 10 + (pos >= 0 && pos < L ? d[pos] - '0' : 0); }
      out[i] = x;
    }
  *e = E7;
  mpfr_free_str(s);
  return n;
}
API void hp_Attribute(hp *h, int64_t *v) {
  v[0] = !mpfr_number_p(h->v); v[1] = mpfr_signbit(h->v) && !mpfr_zero_p(h->v);
  v[2] = hp_limbs(h, NULL, &v[3]);
}
API void hp_GetValue(hp *h, int64_t *v) { int64_t e; hp_limbs(h, v, &e); }
static hp *hp_res(int p) { return hp_new(7 * (p > 0 ? p : 30)); }
API hp *hp_Fun2(hp *x, hp *y, int32_t tp, int32_t p) {
  hp *r = hp_res(p);
  mpfr_ptr a = r->v;
  switch (tp) {
  case ADD: mpfr_add(a, x->v, y->v, MPFR_RNDN); break;
  case SUB: mpfr_sub(a, x->v, y->v, MPFR_RNDN); break;
  case MUL: mpfr_mul(a, x->v, y->v, MPFR_RNDN); break;
  case DIV: mpfr_div(a, x->v, y->v, MPFR_RNDN); break;
  case MOD: mpfr_fmod(a, x->v, y->v, MPFR_RNDN); break;
  case QUOT: mpfr_div(a, x->v, y->v, MPFR_RNDN); mpfr_floor(a, a); break;
  case POW: case POW2: mpfr_pow(a, x->v, y->v, MPFR_RNDN); break;
  case CMP: mpfr_set_si(a, mpfr_cmp(x->v, y->v) > 0 ? 1 : mpfr_cmp(x->v, y->v) < 0 ? -1 : 0, MPFR_RNDN); break;
  default: mpfr_set_nan(a); break;
  }
  return r;
}
API hp *hp_Fun1(hp *x, int32_t tp, int32_t p) {
  hp *r = hp_res(p);
  mpfr_ptr a = r->v, v = x->v;
  mpfr_rnd_t R = MPFR_RNDN;
  switch (tp) {
  case NOT: mpfr_neg(a, v, R); break;
  case ABS: mpfr_abs(a, v, R); break;
  case COPY: mpfr_set(a, v, R); break;
  case INV: mpfr_ui_div(a, 1, v, R); break;
  case SQRT: mpfr_sqrt(a, v, R); break;
  case LOG: mpfr_log(a, v, R); break;
  case EXP: mpfr_exp(a, v, R); break;
  case SIN: mpfr_sin(a, v, R); break;
  case COS: mpfr_cos(a, v, R); break;
  case TAN: mpfr_tan(a, v, R); break;
  case COT: mpfr_cot(a, v, R); break;
  case ASIN: mpfr_asin(a, v, R); break;
  case ACOS: mpfr_acos(a, v, R); break;
  case ATAN: mpfr_atan(a, v, R); break;
  case ACOT: mpfr_ui_div(a, 1, v, R); mpfr_atan(a, a, R); break;
  case SINH: mpfr_sinh(a, v, R); break;
  case COSH: mpfr_cosh(a, v, R); break;
  case TANH: mpfr_tanh(a, v, R); break;
  case COTH: mpfr_coth(a, v, R); break;
  case ASINH: mpfr_asinh(a, v, R); break;
  case ACOSH: mpfr_acosh(a, v, R); break;
  case ATANH: mpfr_atanh(a, v, R); break;
  case ACOTH: mpfr_ui_div(a, 1, v, R); mpfr_atanh(a, a, R); break;
  case TOINT: mpfr_trunc(a, v); break;
  case GAMMA: mpfr_gamma(a, v, R); break;
  case PI: mpfr_const_pi(a, R); break;
  case EULER: mpfr_const_euler(a, R); break;
  case CATALAN: mpfr_const_catalan(a, R); break;
  case APERY: mpfr_zeta_ui(a, 3, R); break;
  case CONST_E: mpfr_set_ui(a, 1, R); mpfr_exp(a, a, R); break;
  case GOLDEN: mpfr_sqrt_ui(a, 5, R); mpfr_add_ui(a, a, 1, R); mpfr_div_2ui(a, a, 1, R); break;
  case SILVER: mpfr_sqrt_ui(a, 2, R); mpfr_add_ui(a, a, 1, R); break;
  default: mpfr_set_nan(a); break;
  }
  return r;
}
API hp *hp_Pow(hp *x, int64_t n, int32_t p) { hp *r = hp_res(p); mpfr_pow_si(r->v, x->v, (long)n, MPFR_RNDN); return r; }
API uint8_t hp_Compare(hp *x, hp *y) { int c = mpfr_cmp(x->v, y->v); return c > 0 ? 2 : c == 0 ? 1 : 0; }
API uint8_t hp_IsEqu(hp *x, hp *y) { return mpfr_equal_p(x->v, y->v) ? 1 : 0; }
API uint8_t hp_CompareZero(hp *x) { int c = mpfr_sgn(x->v); return c > 0 ? 2 : c == 0 ? 1 : 0; }
