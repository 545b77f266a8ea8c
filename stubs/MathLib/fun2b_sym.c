/* Stand-in for the maker's native MathLib.dll: the sym_* functions of ModuleFun2.vb (behind
   ClassSymMatrix, ClassOptTool and the symbolic-matrix commands). Not a whole computer-algebra
   system: a small expression tree in C. Nodes are numbers, named symbols (one global node per
   name, holding a value, NaN until assigned), sums, products, powers, quotients and the standard
   functions; they are built with light folding (constants, 0 and 1, like terms, like factors
   and factors that cancel in a quotient), evaluated, differentiated, substituted, expanded as a
   Taylor polynomial, and printed as text or LaTeX. Every handle is a
   matrix of such trees (a scalar is 1x1). A short recursive-descent parser reads the expression
   texts passed to sym_replaceSym. Integration, ODEs and integral equations are numerical (GSL
   quadrature, RK4, Nystroem). Nodes are never freed (they are shared between matrices). */
#include "fun2.h"
#include <stdio.h>
#include <ctype.h>
#include <gsl/gsl_sf.h>
#include <gsl/gsl_integration.h>
#include <gsl/gsl_linalg.h>

enum { NUM = 0, SYM = 1, ADD = 2, MUL = 3, POW = 5, SGN = 6, SUB = 7, DIV = 8, SQRT = 10, LOG, EXP, ABS,
       SIN = 20, COS, TAN, COT, ASIN, ACOS, ATAN, ACOT, SINH = 30, COSH, TANH, COTH, ASINH, ACOSH, ATANH, ACOTH,
       ERF = 50, GAMMA, BETA, LGAMMA, BESI, BESJ, BESK, BESY, DIGAMMA, ELLF = 62, ELLK, ELLE, LAMBW = 70,
       ERFI = 97, ERFC = 98, DIFF = 203 };
#define NMAG 0x4e4f4445
#define MMAG 0x4d415458
typedef struct node { int tag; int t, n; double v; char *name; struct node **a; } node;
typedef struct smat { int tag, r, c, id; node **e; struct smat *next; } smat;

static node **syms; static int nsym;
static smat *live; static int nextid = 1;
static smat **tmp; static int ntmp, captmp;

static node *nw(int t, int n) { node *p = calloc(1, sizeof *p); p->tag = NMAG; p->t = t; p->n = n; p->a = n ? calloc(n, sizeof(node *)) : NULL; return p; }
static node *num(double v) { node *p = nw(NUM, 0); p->v = v; return p; }
static node *sym(const char *s)
{
    for (int i = 0; i < nsym; i++) if (!strcmp(syms[i]->name, s)) return syms[i];
    node *p = nw(SYM, 0); p->name = strdup(s); p->v = NAN;
    syms = realloc(syms, sizeof(node *) * (nsym + 1)); syms[nsym++] = p;
    return p;
}
static int isn(const node *p, double v) { return p->t == NUM && p->v == v; }
static double ev(node *p);
static int hassym(node *p) { if (p->t == SYM) return 1; for (int i = 0; i < p->n; i++) if (hassym(p->a[i])) return 1; return 0; }
/* same tree (the terms of a sum and the factors of a product in any order) */
static int eq(node *p, node *q)
{
    if (p == q) return 1;
    if (p->t != q->t || p->n != q->n) return 0;
    if (p->t == NUM) return p->v == q->v;
    if (p->t == SYM) return 0;
    if (p->t != ADD && p->t != MUL) { for (int i = 0; i < p->n; i++) if (!eq(p->a[i], q->a[i])) return 0; return 1; }
    char *used = calloc(q->n, 1); int ok = 1;
    for (int i = 0; i < p->n && ok; i++) {
        ok = 0;
        for (int j = 0; j < q->n; j++) if (!used[j] && eq(p->a[i], q->a[j])) { used[j] = 1; ok = 1; break; }
    }
    free(used);
    return ok;
}
static node *mk(int t, int n, node **a);
/* like terms of a sum (c*r + d*r = (c+d)*r) and like factors of a product (r^p * r^q = r^(p+q)):
   b[0..m) are the non-constant items, c the constant; returns the new count */
static int like(int t, node **b, int m, double *c)
{
    node **r = malloc(sizeof(node *) * 2 * (m + 1)), **e = r + m + 1;
    double *w = malloc(sizeof(double) * (m + 1));
    for (int i = 0; i < m; i++) {
        node *x = b[i]; r[i] = x; e[i] = NULL; w[i] = 1;
        if (t == ADD && x->t == MUL && x->a[0]->t == NUM) { w[i] = x->a[0]->v; r[i] = x->n == 2 ? x->a[1] : mk(MUL, x->n - 1, x->a + 1); }
        if (t == MUL) { if (x->t == POW) { r[i] = x->a[0]; e[i] = x->a[1]; } else e[i] = num(1); }
    }
    int k = 0;
    for (int i = 0; i < m; i++) {
        if (!b[i]) continue;
        node *x = b[i]; int same = 0;
        for (int j = i + 1; j < m; j++) {
            if (!b[j] || !eq(r[i], r[j])) continue;
            if (t == ADD) w[i] += w[j]; else e[i] = mk(ADD, 2, (node *[]){e[i], e[j]});
            b[j] = NULL; same = 1;
        }
        if (same) {
            if (t == ADD) x = w[i] == 0 ? NULL : w[i] == 1 ? r[i] : mk(MUL, 2, (node *[]){num(w[i]), r[i]});
            else { x = mk(POW, 2, (node *[]){r[i], e[i]}); if (x->t == NUM) { *c *= x->v; x = NULL; } }
        }
        if (x) b[k++] = x;
    }
    free(r); free(w);
    return k;
}
/* build with folding */
static node *mk(int t, int n, node **a)
{
    if (t == ADD || t == MUL) {
        node *r = nw(t, 0); double c = t == ADD ? 0 : 1; int m = 0;
        node **b = malloc(sizeof(node *) * 64 + sizeof(node *) * n * 8); int cap = 64 + n * 8;
        for (int i = 0; i < n; i++) {
            node *x = a[i];
            if (x->t == t) { for (int j = 0; j < x->n; j++) { if (m >= cap) b = realloc(b, sizeof(node *) * (cap *= 2)); if (x->a[j]->t == NUM) c = t == ADD ? c + x->a[j]->v : c * x->a[j]->v; else b[m++] = x->a[j]; } }
            else if (x->t == NUM) c = t == ADD ? c + x->v : c * x->v;
            else { if (m >= cap) b = realloc(b, sizeof(node *) * (cap *= 2)); b[m++] = x; }
        }
        if (t == MUL && c == 0) { free(b); return num(0); }
        m = like(t, b, m, &c);
        if (t == MUL && c == 0) { free(b); return num(0); }
        int keep = t == ADD ? c != 0 : c != 1;
        if (m == 0) { free(b); return num(c); }
        if (m == 1 && !keep) { node *x = b[0]; free(b); return x; }
        r->n = m + keep; r->a = malloc(sizeof(node *) * r->n);
        int k = 0;
        if (keep && t == MUL) r->a[k++] = num(c);
        for (int i = 0; i < m; i++) r->a[k++] = b[i];
        if (keep && t == ADD) r->a[k++] = num(c);
        free(b);
        return r;
    }
    if (t == SUB) { node *b[2] = {a[0], mk(MUL, 2, (node *[]){num(-1), a[1]})}; return mk(ADD, 2, b); }
    if (t == POW) { if (isn(a[1], 1)) return a[0]; if (isn(a[1], 0)) return num(1); if (isn(a[0], 1)) return num(1); }
    if (t == DIV) {
        if (isn(a[1], 1)) return a[0];
        if (isn(a[0], 0)) return num(0);
        if (eq(a[0], a[1])) return num(1);
        /* like factors above and below the line cancel: x^2*y/x = x*y */
        int nf = a[0]->t == MUL ? a[0]->n : 1, ng = a[1]->t == MUL ? a[1]->n : 1, cut = 0;
        node **f = malloc(sizeof(node *) * (nf + ng)), **g = f + nf;
        for (int i = 0; i < nf; i++) f[i] = a[0]->t == MUL ? a[0]->a[i] : a[0];
        for (int j = 0; j < ng; j++) g[j] = a[1]->t == MUL ? a[1]->a[j] : a[1];
        for (int j = 0; j < ng; j++) {
            node *gb = g[j]->t == POW ? g[j]->a[0] : g[j], *ge = g[j]->t == POW ? g[j]->a[1] : num(1);
            if (gb->t == NUM) continue;
            for (int i = 0; i < nf; i++) {
                node *fb = f[i]->t == POW ? f[i]->a[0] : f[i], *fe = f[i]->t == POW ? f[i]->a[1] : num(1);
                if (!eq(fb, gb)) continue;
                f[i] = mk(POW, 2, (node *[]){fb, mk(SUB, 2, (node *[]){fe, ge})}); g[j] = num(1); cut = 1;
                break;
            }
        }
        if (cut) { node *r = mk(DIV, 2, (node *[]){mk(MUL, nf, f), mk(MUL, ng, g)}); free(f); return r; }
        free(f);
    }
    node *r = nw(t, n);
    for (int i = 0; i < n; i++) r->a[i] = a[i];
    int allc = t != DIFF;
    for (int i = 0; i < n && allc; i++) allc = a[i]->t == NUM;
    if (allc) { double v = ev(r); if (v == v && fabs(v - nearbyint(v)) < 1e-300) return num(v); if (t == POW || t == DIV) return num(v); }
    return r;
}
static node *m2(int t, node *a, node *b) { node *x[2] = {a, b}; return mk(t, 2, x); }
static node *m1(int t, node *a) { return mk(t, 1, &a); }

static double f1(int t, double x)
{
    switch (t) {
    case SGN: return (x > 0) - (x < 0);
    case SQRT: return sqrt(x); case LOG: return log(x); case EXP: return exp(x); case ABS: return fabs(x);
    case SIN: return sin(x); case COS: return cos(x); case TAN: return tan(x); case COT: return 1 / tan(x);
    case ASIN: return asin(x); case ACOS: return acos(x); case ATAN: return atan(x); case ACOT: return atan(1 / x);
    case SINH: return sinh(x); case COSH: return cosh(x); case TANH: return tanh(x); case COTH: return 1 / tanh(x);
    case ASINH: return asinh(x); case ACOSH: return acosh(x); case ATANH: return atanh(x); case ACOTH: return atanh(1 / x);
    case ERF: return erf(x); case ERFC: return erfc(x); case GAMMA: return tgamma(x); case LGAMMA: return lgamma(x);
    case DIGAMMA: { gsl_sf_result r; return gsl_sf_psi_e(x, &r) ? NAN : r.val; }
    case ELLK: { gsl_sf_result r; return gsl_sf_ellint_Kcomp_e(sqrt(x), GSL_PREC_DOUBLE, &r) ? NAN : r.val; }
    case ELLE: { gsl_sf_result r; return gsl_sf_ellint_Ecomp_e(sqrt(x), GSL_PREC_DOUBLE, &r) ? NAN : r.val; }
    case LAMBW: { gsl_sf_result r; return gsl_sf_lambert_W0_e(x, &r) ? NAN : r.val; }
    case ERFI: { gsl_sf_result r; return x == 0 ? 0 : (gsl_sf_dawson_e(x, &r) ? NAN : r.val * 2 / sqrt(M_PI) * exp(x * x)); }
    case 91: return gsl_sf_Si(x); case 92: return gsl_sf_Ci(x); case 93: return gsl_sf_Shi(x); case 94: return gsl_sf_Chi(x);
    case 99: return gsl_sf_dawson(x); case 105: return gsl_sf_expint_Ei(x); case 107: return x >= 0;
    default: return NAN;
    }
}
static double f2(int t, double a, double x)
{
    gsl_sf_result r; int e = 0;
    switch (t) {
    case POW: return pow(a, x); case DIV: return a / x;
    case BETA: return exp(lgamma(a) + lgamma(x) - lgamma(a + x)) * (tgamma(a) * tgamma(x) / tgamma(a + x) < 0 ? -1 : 1);
    case BESJ: e = gsl_sf_bessel_Jnu_e(a, x, &r); break;
    case BESY: e = gsl_sf_bessel_Ynu_e(a, x, &r); break;
    case BESI: e = gsl_sf_bessel_Inu_e(a, x, &r); break;
    case BESK: e = gsl_sf_bessel_Knu_e(a, x, &r); break;
    case ELLF: e = gsl_sf_ellint_F_e(a, sqrt(x), GSL_PREC_DOUBLE, &r); break;
    case ELLE: e = gsl_sf_ellint_E_e(a, sqrt(x), GSL_PREC_DOUBLE, &r); break;
    case 82: e = gsl_sf_gamma_inc_e(a, x, &r); break;
    case 95: e = gsl_sf_psi_n_e((int)a, x, &r); break;
    default: return NAN;
    }
    return e ? NAN : r.val;
}
static double ev(node *p)
{
    switch (p->t) {
    case NUM: case SYM: return p->v;
    case ADD: { double s = 0; for (int i = 0; i < p->n; i++) s += ev(p->a[i]); return s; }
    case MUL: { double s = 1; for (int i = 0; i < p->n; i++) s *= ev(p->a[i]); return s; }
    case DIFF: {   /* unevaluated derivative a[0] by symbol a[1]: central difference */
        node *x = p->a[1]; double v = x->v, h = 1e-5 * (1 + fabs(v)), r;
        x->v = v + h; r = ev(p->a[0]); x->v = v - h; r -= ev(p->a[0]); x->v = v;
        return r / (2 * h);
    }
    }
    if (p->n == 1) return f1(p->t, ev(p->a[0]));
    if (p->n == 2) return f2(p->t, ev(p->a[0]), ev(p->a[1]));
    return NAN;
}
/* derivative by symbol x */
static node *df(node *p, node *x)
{
    if (p == x) return num(1);
    if (!hassym(p)) return num(0);
    node *u = p->n ? p->a[0] : NULL, *du = u ? df(u, x) : NULL, *r;
    switch (p->t) {
    case SYM: return num(0);
    case ADD: { node **b = malloc(sizeof(node *) * p->n); for (int i = 0; i < p->n; i++) b[i] = df(p->a[i], x); r = mk(ADD, p->n, b); free(b); return r; }
    case MUL: {
        node **b = malloc(sizeof(node *) * p->n), **c = malloc(sizeof(node *) * p->n);
        for (int i = 0; i < p->n; i++) { for (int j = 0; j < p->n; j++) c[j] = i == j ? df(p->a[j], x) : p->a[j]; b[i] = mk(MUL, p->n, c); }
        r = mk(ADD, p->n, b); free(b); free(c); return r;
    }
    case POW: {
        node *v = p->a[1];
        if (!hassym(v)) return mk(MUL, 3, (node *[]){v, m2(POW, u, m2(ADD, v, num(-1))), du});
        return m2(MUL, p, m2(ADD, m2(MUL, df(v, x), m1(LOG, u)), m2(DIV, m2(MUL, v, du), u)));
    }
    case DIV: { node *v = p->a[1]; return m2(DIV, m2(ADD, m2(MUL, du, v), mk(MUL, 3, (node *[]){num(-1), u, df(v, x)})), m2(POW, v, num(2))); }
    case SGN: return num(0);
    case SQRT: return m2(DIV, du, m2(MUL, num(2), p));
    case LOG: return m2(DIV, du, u);
    case EXP: return m2(MUL, p, du);
    case ABS: return m2(MUL, m1(SGN, u), du);
    case SIN: return m2(MUL, m1(COS, u), du);
    case COS: return mk(MUL, 3, (node *[]){num(-1), m1(SIN, u), du});
    case TAN: return m2(MUL, m2(POW, m1(COS, u), num(-2)), du);
    case COT: return mk(MUL, 3, (node *[]){num(-1), m2(POW, m1(SIN, u), num(-2)), du});
    case ASIN: return m2(DIV, du, m1(SQRT, m2(SUB, num(1), m2(POW, u, num(2)))));
    case ACOS: return m2(DIV, m2(MUL, num(-1), du), m1(SQRT, m2(SUB, num(1), m2(POW, u, num(2)))));
    case ATAN: return m2(DIV, du, m2(ADD, num(1), m2(POW, u, num(2))));
    case ACOT: return m2(DIV, m2(MUL, num(-1), du), m2(ADD, num(1), m2(POW, u, num(2))));
    case SINH: return m2(MUL, m1(COSH, u), du);
    case COSH: return m2(MUL, m1(SINH, u), du);
    case TANH: return m2(MUL, m2(POW, m1(COSH, u), num(-2)), du);
    case COTH: return mk(MUL, 3, (node *[]){num(-1), m2(POW, m1(SINH, u), num(-2)), du});
    case ASINH: return m2(DIV, du, m1(SQRT, m2(ADD, m2(POW, u, num(2)), num(1))));
    case ACOSH: return m2(DIV, du, m1(SQRT, m2(ADD, m2(POW, u, num(2)), num(-1))));
    case ATANH: case ACOTH: return m2(DIV, du, m2(SUB, num(1), m2(POW, u, num(2))));
    case ERF: return mk(MUL, 3, (node *[]){num(2 / sqrt(M_PI)), m1(EXP, m2(MUL, num(-1), m2(POW, u, num(2)))), du});
    case ERFC: return mk(MUL, 3, (node *[]){num(-2 / sqrt(M_PI)), m1(EXP, m2(MUL, num(-1), m2(POW, u, num(2)))), du});
    case ERFI: return mk(MUL, 3, (node *[]){num(2 / sqrt(M_PI)), m1(EXP, m2(POW, u, num(2))), du});
    case GAMMA: return mk(MUL, 3, (node *[]){p, m1(DIGAMMA, u), du});
    case LGAMMA: return m2(MUL, m1(DIGAMMA, u), du);
    }
    return m2(DIFF, p, x);   /* kept unevaluated, computed numerically */
}
static node *subst(node *p, node *from, node *to)
{
    if (p == from) return to;
    if (!p->n) return p;
    node **b = malloc(sizeof(node *) * p->n), *r;
    int ch = 0;
    for (int i = 0; i < p->n; i++) { b[i] = subst(p->a[i], from, to); ch |= b[i] != p->a[i]; }
    r = ch ? mk(p->t, p->n, b) : p;
    free(b);
    return r;
}

/* ---- printing ---- */
typedef struct { char *s; size_t n, cap; } sb;
static void put(sb *b, const char *s)
{
    size_t l = strlen(s);
    if (b->n + l + 1 > b->cap) { b->cap = (b->n + l + 1) * 2; b->s = realloc(b->s, b->cap); }
    memcpy(b->s + b->n, s, l + 1); b->n += l;
}
static const char *fname(int t)
{
    static const struct { int t; const char *s; } T[] = {{SGN, "sign"}, {SQRT, "sqrt"}, {LOG, "ln"}, {EXP, "exp"}, {ABS, "abs"}, {SIN, "sin"}, {COS, "cos"}, {TAN, "tan"}, {COT, "cot"},
        {ASIN, "arcsin"}, {ACOS, "arccos"}, {ATAN, "arctan"}, {ACOT, "arccot"}, {SINH, "sinh"}, {COSH, "cosh"}, {TANH, "tanh"}, {COTH, "coth"}, {ASINH, "arcsinh"},
        {ACOSH, "arccosh"}, {ATANH, "arctanh"}, {ACOTH, "arccoth"}, {ERF, "erf"}, {GAMMA, "gamma"}, {BETA, "beta"}, {LGAMMA, "lngamma"}, {BESI, "besseli"}, {BESJ, "besselj"},
        {BESK, "besselk"}, {BESY, "bessely"}, {DIGAMMA, "digamma"}, {ELLF, "ellipticf"}, {ELLK, "elliptick"}, {ELLE, "elliptice"}, {LAMBW, "lambertw"}, {82, "gamma"}, {95, "polygamma"},
        {ERFI, "erfi"}, {ERFC, "erfc"}, {DIFF, "diff"}, {91, "sinintegral"}, {92, "cosintegral"}, {99, "dawson"}, {105, "expintegral"}, {107, "stepfun"}};
    for (size_t i = 0; i < sizeof T / sizeof *T; i++) if (T[i].t == t) return T[i].s;
    return "f";
}
static int prec(node *p) { return p->t == ADD ? 1 : p->t == MUL || p->t == DIV ? 2 : p->t == POW ? 3 : (p->t == NUM && p->v < 0) ? 1 : 4; }
static void pr(sb *b, node *p, int tex);
static void prp(sb *b, node *p, int tex, int need) { if (prec(p) < need) { put(b, tex ? "\\left(" : "("); pr(b, p, tex); put(b, tex ? "\\right)" : ")"); } else pr(b, p, tex); }
static void pr(sb *b, node *p, int tex)
{
    char t[64];
    switch (p->t) {
    case NUM: snprintf(t, sizeof t, "%.15g", p->v); put(b, t); return;
    case SYM: put(b, p->name); return;
    case ADD:
        for (int i = 0; i < p->n; i++) {
            node *x = p->a[i];
            int neg = (x->t == NUM && x->v < 0) || (x->t == MUL && x->a[0]->t == NUM && x->a[0]->v < 0);
            if (i && !neg) put(b, "+");
            if (neg && x->t == MUL && x->a[0]->v == -1) { put(b, "-"); node y = *x; y.a = x->a + 1; y.n = x->n - 1; if (y.n == 1) prp(b, y.a[0], tex, 2); else pr(b, &y, tex); }
            else pr(b, x, tex);
        }
        return;
    case MUL:
    {
        int s0 = p->n > 1 && isn(p->a[0], -1);
        if (s0) put(b, "-");
        else if (p->n > 1 && p->a[0]->t == NUM && p->a[0]->v < 0) { snprintf(t, sizeof t, "-%.15g", -p->a[0]->v); put(b, t); s0 = 1; put(b, tex ? " \\cdot " : "*"); }
        for (int i = s0; i < p->n; i++) { if (i > s0) put(b, tex ? " \\cdot " : "*"); prp(b, p->a[i], tex, 2); }
        return;
    }
    case POW:
        prp(b, p->a[0], tex, 4); put(b, "^");
        if (tex) { put(b, "{"); pr(b, p->a[1], tex); put(b, "}"); } else prp(b, p->a[1], tex, 4);
        return;
    case DIV:
        if (tex) { put(b, "\\frac{"); pr(b, p->a[0], 1); put(b, "}{"); pr(b, p->a[1], 1); put(b, "}"); }
        else { prp(b, p->a[0], 0, 2); put(b, "/"); prp(b, p->a[1], 0, 3); }
        return;
    }
    if (tex && p->t == SQRT) { put(b, "\\sqrt{"); pr(b, p->a[0], 1); put(b, "}"); return; }
    if (tex && p->t == ABS) { put(b, "\\left|"); pr(b, p->a[0], 1); put(b, "\\right|"); return; }
    if (tex && p->t == EXP) { put(b, "e^{"); pr(b, p->a[0], 1); put(b, "}"); return; }
    if (tex && (p->t == LOG || (p->t >= SIN && p->t <= COTH && p->t != ACOT && p->t != COTH) || p->t == COT)) { put(b, "\\"); }
    put(b, fname(p->t)); put(b, tex ? "\\left(" : "(");
    for (int i = 0; i < p->n; i++) { if (i) put(b, ","); pr(b, p->a[i], tex); }
    put(b, tex ? "\\right)" : ")");
}

/* ---- parser for expression texts ---- */
static const char *ps;
static node *pexpr(void);
static void skip(void) { while (*ps == ' ') ps++; }
static int fcode(const char *s, int nargs)
{
    static const struct { const char *s; int t, n; } F[] = {{"abs", ABS, 1}, {"sign", SGN, 1}, {"sqrt", SQRT, 1}, {"log", LOG, 1}, {"ln", LOG, 1}, {"exp", EXP, 1}, {"erf", ERF, 1}, {"erfc", ERFC, 1},
        {"erfi", ERFI, 1}, {"gamma", GAMMA, 1}, {"gamma", 82, 2}, {"lngamma", LGAMMA, 1}, {"sin", SIN, 1}, {"cos", COS, 1}, {"tan", TAN, 1}, {"cot", COT, 1}, {"arcsin", ASIN, 1},
        {"asin", ASIN, 1}, {"arccos", ACOS, 1}, {"acos", ACOS, 1}, {"arctan", ATAN, 1}, {"atan", ATAN, 1}, {"arccot", ACOT, 1}, {"acot", ACOT, 1}, {"sinh", SINH, 1}, {"cosh", COSH, 1},
        {"tanh", TANH, 1}, {"coth", COTH, 1}, {"arcsinh", ASINH, 1}, {"asinh", ASINH, 1}, {"arccosh", ACOSH, 1}, {"acosh", ACOSH, 1}, {"arctanh", ATANH, 1}, {"atanh", ATANH, 1},
        {"arccoth", ACOTH, 1}, {"acoth", ACOTH, 1}, {"digamma", DIGAMMA, 1}, {"elliptick", ELLK, 1}, {"elliptice", ELLE, 1}, {"elliptice", ELLE, 2}, {"ellipticf", ELLF, 2},
        {"lambertw", LAMBW, 1}, {"pow", POW, 2}, {"beta", BETA, 2}, {"besseli", BESI, 2}, {"besselj", BESJ, 2}, {"besselk", BESK, 2}, {"bessely", BESY, 2}, {"polygamma", 95, 2}};
    for (size_t i = 0; i < sizeof F / sizeof *F; i++) if (F[i].n == nargs && !strcmp(F[i].s, s)) return F[i].t;
    return -1;
}
static node *pprim(void)
{
    skip();
    if (*ps == '(') { ps++; node *r = pexpr(); skip(); if (*ps != ')') return NULL; ps++; return r; }
    if (isdigit((unsigned char)*ps) || *ps == '.') { char *e; double v = strtod(ps, &e); ps = e; return num(v); }
    if (isalpha((unsigned char)*ps) || *ps == '_') {
        char nm[128]; int k = 0;
        while ((isalnum((unsigned char)*ps) || *ps == '_') && k < 127) nm[k++] = (char)tolower((unsigned char)*ps++);
        nm[k] = 0; skip();
        if (*ps != '(') return !strcmp(nm, "pi") ? num(M_PI) : sym(nm);
        node *a[4]; int n = 0; ps++;
        do { if (n == 4 || !(a[n++] = pexpr())) return NULL; skip(); } while (*ps == ',' && ps++);
        if (*ps != ')') return NULL;
        ps++;
        int t = fcode(nm, n);
        return t < 0 ? NULL : mk(t, n, a);
    }
    return NULL;
}
static node *punary(void);
static node *ppow(void) { node *a = pprim(); skip(); if (a && *ps == '^') { ps++; node *b = punary(); return b ? m2(POW, a, b) : NULL; } return a; }
static node *punary(void) { skip(); if (*ps == '-') { ps++; node *a = punary(); return a ? m2(MUL, num(-1), a) : NULL; } if (*ps == '+') ps++; return ppow(); }
static node *pterm(void)
{
    node *a = punary();
    for (skip(); a && (*ps == '*' || *ps == '/'); skip()) { char o = *ps++; node *b = punary(); if (!b) return NULL; a = o == '*' ? m2(MUL, a, b) : m2(DIV, a, b); }
    return a;
}
static node *pexpr(void)
{
    node *a = pterm();
    for (skip(); a && (*ps == '+' || *ps == '-'); skip()) { char o = *ps++; node *b = pterm(); if (!b) return NULL; a = o == '+' ? m2(ADD, a, b) : m2(SUB, a, b); }
    return a;
}
static node *parse(const char *s) { ps = s; node *r = pexpr(); skip(); return r && !*ps ? r : NULL; }

/* ---- matrices ---- */
static smat *newm(int r, int c)
{
    smat *m = calloc(1, sizeof *m);
    m->tag = MMAG; m->r = r > 0 ? r : 1; m->c = c > 0 ? c : 1; m->id = nextid++;
    m->e = malloc(sizeof(node *) * m->r * m->c);
    for (int i = 0; i < m->r * m->c; i++) m->e[i] = num(0);
    m->next = live; live = m;
    return m;
}
static smat *leaf(node *p)
{
    smat *m = newm(1, 1); m->e[0] = p;
    if (ntmp == captmp) tmp = realloc(tmp, sizeof(smat *) * (captmp = captmp * 2 + 16));
    tmp[ntmp++] = m;
    return m;
}
static smat *one(node *p) { smat *m = newm(1, 1); m->e[0] = p; return m; }
static node *at(smat *m, int i, int j) { return m->e[(i % m->r) * m->c + (j % m->c)]; }
static node *sc(void *h) { return ((smat *)h)->e[0]; }

API void *sym_createSymMatrix(int32_t r, int32_t c) { return newm(r, c); }
API void *sym_createDouble(double v) { return leaf(num(v)); }
API void *sym_createBaseSymVar(const char *name) { return leaf(sym(name)); }
API void sym_freeMatrix2d(void *h)
{
    smat *m = h;
    for (smat **p = &live; *p; p = &(*p)->next) if (*p == m) { *p = m->next; break; }
    for (int i = 0; i < ntmp; i++) if (tmp[i] == m) tmp[i] = NULL;
    free(m->e); free(m);
}
API void sym_clearTempVar(void) { for (int i = 0; i < ntmp; i++) if (tmp[i]) { smat *m = tmp[i]; tmp[i] = NULL; sym_freeMatrix2d(m); } ntmp = 0; }
static void keep(smat *m) { for (int i = 0; i < ntmp; i++) if (tmp[i] == m) tmp[i] = NULL; }
/* elementwise: scalar operands pair with every element */
static smat *elem2(smat *a, smat *b, int t)
{
    int r = a->r * a->c == 1 ? b->r : a->r, c = a->r * a->c == 1 ? b->c : a->c;
    smat *m = newm(r, c);
    for (int i = 0; i < r; i++) for (int j = 0; j < c; j++) m->e[i * c + j] = m2(t, at(a, i, j), at(b, i, j));
    return m;
}
static smat *matmul(smat *a, smat *b)
{
    if (a->r * a->c == 1 || b->r * b->c == 1 || a->c != b->r) return elem2(a, b, MUL);
    smat *m = newm(a->r, b->c);
    for (int i = 0; i < a->r; i++) for (int j = 0; j < b->c; j++) {
        node **t = malloc(sizeof(node *) * a->c);
        for (int k = 0; k < a->c; k++) t[k] = m2(MUL, at(a, i, k), at(b, k, j));
        m->e[i * b->c + j] = mk(ADD, a->c, t); free(t);
    }
    return m;
}
API void *sym_funOneParam(void *h, uint8_t t)
{
    smat *a = h, *m = newm(a->r, a->c);
    for (int i = 0; i < a->r * a->c; i++) m->e[i] = m1(t, a->e[i]);
    return m;
}
API void *sym_funTwoParam(void *x, void *y, uint8_t t)
{
    smat *a = x, *b = y;
    if (t == MUL) return matmul(a, b);
    if (t == SUB) return elem2(a, b, SUB);
    return elem2(a, b, t);
}
API void *sym_funMulParam(void **p, int32_t n, uint8_t t)
{
    if (n <= 0) return newm(1, 1);
    node **a = malloc(sizeof(node *) * n);
    for (int i = 0; i < n; i++) a[i] = sc(p[i]);
    smat *m = newm(1, 1); m->e[0] = mk(t, n, a); free(a);
    return m;
}
static node *det(smat *a, int *rows, int n)
{
    if (n == 1) return at(a, rows[0], a->c - 1);
    int col = a->c - n; node **t = malloc(sizeof(node *) * n); int *sub = malloc(sizeof(int) * n);
    for (int k = 0; k < n; k++) {
        int q = 0; for (int i = 0; i < n; i++) if (i != k) sub[q++] = rows[i];
        t[k] = mk(MUL, 3, (node *[]){num(k % 2 ? -1 : 1), at(a, rows[k], col), det(a, sub, n - 1)});
    }
    node *r = mk(ADD, n, t); free(t); free(sub);
    return r;
}
static node *detm(smat *a) { int n = a->r, *rows = malloc(sizeof(int) * n); for (int i = 0; i < n; i++) rows[i] = i; node *r = det(a, rows, n); free(rows); return r; }
API void *sym_oneFun(void *h, uint8_t t)
{
    smat *a = h, *m;
    switch (t) {
    case 200: { node **d = malloc(sizeof(node *) * a->r); int n = a->r < a->c ? a->r : a->c; for (int i = 0; i < n; i++) d[i] = at(a, i, i); m = one(mk(ADD, n, d)); free(d); return m; }
    case 206: return one(mk(ADD, a->r * a->c, a->e));
    case 202: return a->r == a->c ? one(detm(a)) : NULL;
    case 204: m = newm(a->c, a->r); for (int i = 0; i < a->r; i++) for (int j = 0; j < a->c; j++) m->e[j * a->r + i] = at(a, i, j); return m;
    case 208:
        if (a->r * a->c != 3) return NULL;
        m = newm(3, 3);
        m->e[1] = m2(MUL, num(-1), a->e[2]); m->e[2] = a->e[1]; m->e[3] = a->e[2];
        m->e[5] = m2(MUL, num(-1), a->e[0]); m->e[6] = m2(MUL, num(-1), a->e[1]); m->e[7] = a->e[0];
        return m;
    case 201: {
        if (a->r != a->c) return NULL;
        int n = a->r; node *d = detm(a); m = newm(n, n);
        if (n == 1) { m->e[0] = m2(DIV, num(1), d); return m; }
        smat *s = newm(n - 1, n - 1);
        for (int i = 0; i < n; i++) for (int j = 0; j < n; j++) {   /* adjugate / det */
            for (int p = 0, q = 0; p < n; p++) { if (p == j) continue; for (int r = 0, c = 0; r < n; r++) { if (r == i) continue; s->e[q * (n - 1) + c++] = at(a, p, r); } q++; }
            m->e[i * n + j] = m2(DIV, m2(MUL, num((i + j) % 2 ? -1 : 1), detm(s)), d);
        }
        sym_freeMatrix2d(s);
        return m;
    }
    }
    return sym_funOneParam(h, t);
}
API void *sym_sameTwoFun(void *x, void *y, uint8_t t)
{
    smat *a = x, *b = y;
    if (t == 205) { int n = a->r * a->c; node **p = malloc(sizeof(node *) * n); for (int i = 0; i < n; i++) p[i] = m2(MUL, a->e[i], b->e[i % (b->r * b->c)]); smat *m = one(mk(ADD, n, p)); free(p); return m; }
    if (t == 207) {
        if (a->r * a->c != 3 || b->r * b->c != 3) return NULL;
        smat *m = newm(a->r, a->c); node **u = a->e, **v = b->e;
        for (int i = 0; i < 3; i++) m->e[i] = m2(SUB, m2(MUL, u[(i + 1) % 3], v[(i + 2) % 3]), m2(MUL, u[(i + 2) % 3], v[(i + 1) % 3]));
        return m;
    }
    if (t == ADD || t == SUB) return elem2(a, b, t);
    return sym_funTwoParam(x, y, t);
}
API void *sym_cloneMatrix2d(void *h) { smat *a = h, *m = newm(a->r, a->c); memcpy(m->e, a->e, sizeof(node *) * a->r * a->c); return m; }
static int inb(smat *m, int i, int j) { return i >= 0 && j >= 0 && i < m->r && j < m->c; }
API void sym_setSymMatrixData(void *h, int32_t i, int32_t j, void *d) { smat *m = h; if (inb(m, i, j)) m->e[i * m->c + j] = sc(d); keep(h); }
API void sym_setSymMatrixData2(void *h, int32_t i, int32_t j, void *d) { sym_setSymMatrixData(h, i, j, d); }
API void sym_setSymMatrixData3(void *h, int32_t i, int32_t j, double v) { smat *m = h; if (inb(m, i, j)) m->e[i * m->c + j] = num(v); }
API void sym_getDataDim(void *h, int32_t *d) { d[0] = ((smat *)h)->r; d[1] = ((smat *)h)->c; }
API void *sym_getRowCol(void *h, int32_t k, uint8_t isRow)
{
    smat *a = h, *m = isRow ? newm(1, a->c) : newm(a->r, 1);
    for (int i = 0; i < (isRow ? a->c : a->r); i++) m->e[i] = isRow ? at(a, k, i) : at(a, i, k);
    return m;
}
API void *sym_diff(void *h, int32_t n, const char *x)
{
    smat *a = h, *m = newm(a->r, a->c); node *s = sym(x);
    for (int i = 0; i < a->r * a->c; i++) { node *p = a->e[i]; for (int k = 0; k < n; k++) p = df(p, s); m->e[i] = p; }
    return m;
}
API void *sym_diffVector(void *f, void *x)
{
    smat *a = f, *v = x; int nf = a->r * a->c, nx = v->r * v->c;
    smat *m = nf == 1 ? newm(v->r, v->c) : newm(nf, nx);
    for (int i = 0; i < nf; i++) for (int j = 0; j < nx; j++) m->e[i * nx + j] = v->e[j]->t == SYM ? df(a->e[i], v->e[j]) : num(NAN);
    return m;
}
API void *sym_createSO3ByAxis(const char *name, uint8_t axis)
{
    node *t = sym(name), *c = m1(COS, t), *s = m1(SIN, t), *ns = m2(MUL, num(-1), s);
    smat *m = newm(3, 3); int k = (axis + 2) % 3, i = (k + 1) % 3, j = (k + 2) % 3;   /* axis 1=x,2=y,3=z */
    m->e[k * 4] = num(1);
    m->e[i * 3 + i] = c; m->e[j * 3 + j] = c; m->e[i * 3 + j] = ns; m->e[j * 3 + i] = s;
    return m;
}
API void *sym_replaceSym(void *h, const char **src, const char **dst, uint8_t *isSym, int32_t n)
{
    smat *a = h, *m = sym_cloneMatrix2d(h);
    for (int k = 0; k < n; k++) {
        node *to = isSym[k] ? parse(dst[k]) : num(strtod(dst[k], NULL)), *from = sym(src[k]);
        if (!to) continue;
        for (int i = 0; i < a->r * a->c; i++) m->e[i] = subst(m->e[i], from, to);
    }
    return m;
}
API void *sym_taylor(void *h, const char *x, double x0, int32_t n)
{
    smat *a = h, *m = newm(a->r, a->c); node *s = sym(x), *d = m2(ADD, s, num(-x0));
    for (int i = 0; i < a->r * a->c; i++) {
        node *p = a->e[i], **t = malloc(sizeof(node *) * (n + 1)); double f = 1;
        for (int k = 0; k <= n; k++) { if (k) { p = df(p, s); f *= k; } t[k] = mk(MUL, 3, (node *[]){num(1 / f), subst(p, s, num(x0)), m2(POW, d, num(k))}); }
        m->e[i] = mk(ADD, n + 1, t); free(t);
    }
    return m;
}
static int32_t strout(node *p, int tex, char *out, int32_t size)
{
    sb b = {0}; put(&b, ""); pr(&b, p, tex);
    int32_t need = (int32_t)b.n;
    if (out && size > 0) { strncpy(out, b.s, (size_t)size); if (need < size) out[need] = 0; else out[size - 1] = 0; }
    free(b.s);
    return need + (tex ? 1 : 0);
}
API int32_t sym_getSymStr(void *h, int32_t i, int32_t j, char *out, int32_t n) { return inb(h, i, j) ? strout(at(h, i, j), 0, out, n + 1) : 0; }
API int32_t sym_getLatexStr(void *h, int32_t i, int32_t j, char *out, int32_t n) { return inb(h, i, j) ? strout(at(h, i, j), 1, out, n) : 0; }
API double sym_calcExpressValue(void *h, int32_t i, int32_t j) { return inb(h, i, j) ? ev(at(h, i, j)) : NAN; }
API uint8_t sym_toMatrix2dDouble(void *h, double *o)
{
    smat *a = h; int ok = 1;
    for (int i = 0; i < a->r * a->c; i++) { o[i] = ev(a->e[i]); if (o[i] != o[i]) ok = 0; }
    return ok;
}
static node *symof(void *p) { int *t = p; return *t == NMAG ? (node *)p : *t == MMAG ? sc(p) : NULL; }
API double sym_getBaseSymValue(void *p) { node *s = symof(p); return s ? s->v : NAN; }
API int32_t sym_getBaseSymName(void *p, char *out, int32_t n) { node *s = symof(p); return f2_putstr(s && s->t == SYM ? s->name : "", out, n); }
static void collect(node *p, node ***l, int *n)
{
    if (p->t == SYM) { for (int i = 0; i < *n; i++) if ((*l)[i] == p) return; *l = realloc(*l, sizeof(node *) * (*n + 1)); (*l)[(*n)++] = p; return; }
    for (int i = 0; i < p->n; i++) collect(p->a[i], l, n);
}
API int32_t sym_getAllBaseSym(void *h, int32_t i, int32_t j, uint64_t *addr, int32_t n)
{
    node **l = NULL; int k = 0;
    if (inb(h, i, j)) collect(at(h, i, j), &l, &k);
    for (int q = 0; q < k && q < n; q++) addr[q] = (uint64_t)(uintptr_t)l[q];
    free(l);
    return k;
}
/* polynomial degree in the symbols (99: not a polynomial) */
static int deg(node *p)
{
    int d = 0, e;
    if (!hassym(p)) return 0;
    switch (p->t) {
    case SYM: return 1;
    case ADD: for (int i = 0; i < p->n; i++) { e = deg(p->a[i]); if (e > d) d = e; } return d;
    case MUL: for (int i = 0; i < p->n; i++) d += deg(p->a[i]); return d > 99 ? 99 : d;
    case DIV: return hassym(p->a[1]) ? 99 : deg(p->a[0]);
    case SUB: e = deg(p->a[0]); d = deg(p->a[1]); return e > d ? e : d;
    case POW: if (!hassym(p->a[1])) { double k = ev(p->a[1]); if (k >= 0 && k == floor(k) && k < 50) { d = deg(p->a[0]) * (int)k; return d > 99 ? 99 : d; } } return 99;
    }
    return 99;
}
API uint8_t sym_isLineExpress(void *h, int32_t i, int32_t j) { return inb(h, i, j) && deg(at(h, i, j)) <= 1; }
API uint8_t sym_isQuadExpress(void *h, int32_t i, int32_t j) { return inb(h, i, j) && deg(at(h, i, j)) <= 2; }
/* coefficients of a linear expression (symbols at 0); the constant comes last with address 0 */
API int32_t sym_getLineExpress(void *h, int32_t i, int32_t j, uint64_t *addr, double *k)
{
    if (!inb(h, i, j)) return 0;
    node *p = at(h, i, j), **l = NULL; int n = 0;
    collect(p, &l, &n);
    double *sv = malloc(sizeof(double) * (n + 1));
    for (int q = 0; q < n; q++) { sv[q] = l[q]->v; l[q]->v = 0; }
    for (int q = 0; q < n; q++) { addr[q] = (uint64_t)(uintptr_t)l[q]; k[q] = ev(df(p, l[q])); }
    addr[n] = 0; k[n] = ev(p);
    for (int q = 0; q < n; q++) l[q]->v = sv[q];
    free(sv); free(l);
    return n + 1;
}
API int32_t sym_getMatrixID(void *h) { return ((smat *)h)->id; }
API void *sym_getMatrixByID(int32_t id) { for (smat *m = live; m; m = m->next) if (m->id == id) return m; return NULL; }

/* the symbol values as "name=value" lines */
static sb wbuf;
API int32_t sym_write(void)
{
    char t[64]; wbuf.n = 0; put(&wbuf, "");
    for (int i = 0; i < nsym; i++) if (syms[i]->v == syms[i]->v) { put(&wbuf, syms[i]->name); snprintf(t, sizeof t, "=%.17g\n", syms[i]->v); put(&wbuf, t); }
    return (int32_t)wbuf.n;
}
API void sym_getDataStr(uint8_t *out) { if (wbuf.s) memcpy(out, wbuf.s, wbuf.n); }
API void sym_read(uint8_t *in, int32_t n)
{
    char *s = malloc((size_t)n + 1), *line, *save = NULL;
    memcpy(s, in, (size_t)n); s[n] = 0;
    for (line = strtok_r(s, "\n", &save); line; line = strtok_r(NULL, "\n", &save)) {
        char *eq = strchr(line, '=');
        if (eq) { *eq = 0; sym(line)->v = strtod(eq + 1, NULL); }
    }
    free(s);
}

/* ---- numerics ---- */
typedef struct { node *p, *x; } fx;
static double gfun(double t, void *q) { fx *f = q; f->x->v = t; return ev(f->p); }
API void sym_integral1D(void *h, const char *x, double a, double b, double *out)
{
    smat *m = h; node *s = sym(x); double sv = s->v, r, err;
    gsl_integration_workspace *w = gsl_integration_workspace_alloc(1000);
    gsl_set_error_handler_off();
    for (int i = 0; i < m->r * m->c; i++) {
        fx f = {m->e[i], s}; gsl_function F = {gfun, &f};
        out[i] = gsl_integration_qags(&F, a, b, 1e-12, 1e-10, 1000, w, &r, &err) && !(r == r) ? NAN : r;
    }
    gsl_integration_workspace_free(w);
    s->v = sv;
}
/* y' = F(x, y): rows of the matrix are the right-hand sides, the names are "y1,y2,", x is "x" */
API void sym_solveODE(void *h, const char *vars, double x0, double *y0, int32_t yn, double *xs, double *ys, int32_t n, uint8_t tp, double minStep)
{
    smat *m = h; node *X = sym("x"), **Y = malloc(sizeof(node *) * yn);
    char *s = strdup(vars), *tok, *save = NULL; int k = 0;
    for (tok = strtok_r(s, ", ", &save); tok && k < yn; tok = strtok_r(NULL, ", ", &save)) Y[k++] = sym(tok);
    free(s);
    if (k < yn) { free(Y); return; }
    double *y = malloc(sizeof(double) * yn * 6), *k1 = y + yn, *k2 = k1 + yn, *k3 = k2 + yn, *k4 = k3 + yn, *yt = k4 + yn, x = x0, sx = X->v;
    memcpy(y, y0, sizeof(double) * yn);
#define RHS(xx, yy, kk) do { X->v = (xx); for (int q = 0; q < yn; q++) Y[q]->v = (yy)[q]; for (int q = 0; q < yn; q++) (kk)[q] = ev(m->e[q % (m->r * m->c)]); } while (0)
    for (int i = 0; i < n; i++) {
        double span = xs[i] - x; int steps = (int)ceil(fabs(span) / (minStep > 0 ? minStep : fmax(fabs(span) / 200, 1e-9)));
        if (steps > 1000000) steps = 1000000;
        double hh = steps ? span / steps : 0;
        for (int st = 0; st < steps; st++) {
            RHS(x, y, k1);
            for (int q = 0; q < yn; q++) yt[q] = y[q] + hh / 2 * k1[q];
            RHS(x + hh / 2, yt, k2);
            for (int q = 0; q < yn; q++) yt[q] = y[q] + hh / 2 * k2[q];
            RHS(x + hh / 2, yt, k3);
            for (int q = 0; q < yn; q++) yt[q] = y[q] + hh * k3[q];
            RHS(x + hh, yt, k4);
            for (int q = 0; q < yn; q++) y[q] += hh / 6 * (k1[q] + 2 * k2[q] + 2 * k3[q] + k4[q]);
            x += hh;
        }
        x = xs[i];
        memcpy(ys + (size_t)i * yn, y, sizeof(double) * yn);
    }
#undef RHS
    X->v = sx; free(y); free(Y);
}
static double fk(node *f, node *g, node *X, node *T, double x, double t, int kernel)
{
    X->v = x; T->v = t;
    return kernel ? ev(g) : ev(f);
}
/* y(x) = f(x) + int_a^x g(x,t) y(t) dt: trapezoid marching on a fine grid, then interpolation */
API void sym_integralEquByVolterra(void *fh, void *gh, double a, double *xs, double *ys, int32_t n)
{
    node *f = sc(fh), *g = sc(gh), *X = sym("x"), *T = sym("t"); double sx = X->v, st = T->v, b = a;
    for (int i = 0; i < n; i++) if (fabs(xs[i] - a) > fabs(b - a)) b = xs[i];
    int N = 2000; double h = (b - a) / N, *y = malloc(sizeof(double) * (N + 1));
    for (int i = 0; i <= N; i++) {
        double xi = a + i * h, s = 0;
        for (int j = 1; j < i; j++) s += fk(f, g, X, T, xi, a + j * h, 1) * y[j];
        if (i > 0) s += 0.5 * fk(f, g, X, T, xi, a, 1) * y[0];
        double kii = i > 0 ? 0.5 * h * fk(f, g, X, T, xi, xi, 1) : 0;
        y[i] = (fk(f, g, X, T, xi, xi, 0) + h * s) / (1 - kii);
    }
    for (int i = 0; i < n; i++) {
        double u = h != 0 ? (xs[i] - a) / h : 0; int j = (int)floor(u);
        if (j < 0) j = 0;
        if (j >= N) j = N - 1;
        ys[i] = h != 0 ? y[j] + (u - j) * (y[j + 1] - y[j]) : fk(f, g, X, T, a, a, 0);
    }
    X->v = sx; T->v = st; free(y);
}
/* y(x) = f(x) + int_a^b g(x,t) y(t) dt: Nystroem with 64-point Gauss-Legendre; returns the
   largest residual of the discrete system */
API double sym_integralEquByFredholm(void *fh, void *gh, double a, double b, double *xs, double *ys, int32_t n)
{
    node *f = sc(fh), *g = sc(gh), *X = sym("x"), *T = sym("t"); double sx = X->v, st = T->v, res = 0;
    const int M = 64; gsl_integration_glfixed_table *tb = gsl_integration_glfixed_table_alloc(M);
    double *t = malloc(sizeof(double) * M), *w = malloc(sizeof(double) * M), *A = malloc(sizeof(double) * M * M), *r = malloc(sizeof(double) * M), *A0 = malloc(sizeof(double) * M * M);
    for (int i = 0; i < M; i++) gsl_integration_glfixed_point(a, b, (size_t)i, t + i, w + i, tb);
    for (int i = 0; i < M; i++) { r[i] = fk(f, g, X, T, t[i], 0, 0); for (int j = 0; j < M; j++) A[i * M + j] = (i == j) - w[j] * fk(f, g, X, T, t[i], t[j], 1); }
    memcpy(A0, A, sizeof(double) * M * M);
    gsl_matrix_view Av = gsl_matrix_view_array(A, M, M); gsl_vector_view rv = gsl_vector_view_array(r, M);
    gsl_vector *y = gsl_vector_alloc(M); gsl_permutation *pm = gsl_permutation_alloc(M); int sg;
    gsl_linalg_LU_decomp(&Av.matrix, pm, &sg); gsl_linalg_LU_solve(&Av.matrix, pm, &rv.vector, y);
    for (int i = 0; i < M; i++) { double s = -fk(f, g, X, T, t[i], 0, 0); for (int j = 0; j < M; j++) s += A0[i * M + j] * gsl_vector_get(y, j); res = fmax(res, fabs(s)); }
    for (int i = 0; i < n; i++) { double s = fk(f, g, X, T, xs[i], 0, 0); for (int j = 0; j < M; j++) s += w[j] * fk(f, g, X, T, xs[i], t[j], 1) * gsl_vector_get(y, j); ys[i] = s; }
    gsl_vector_free(y); gsl_permutation_free(pm); gsl_integration_glfixed_table_free(tb);
    free(t); free(w); free(A); free(A0); free(r);
    X->v = sx; T->v = st;
    return res;
}
/* z = f(u) for n uniform random u in [a, b], f the APIFunType one-argument function */
/* ---- quadratic programming over symbolic constraints (ClassOptTool): maximise the expression
   h (or find a feasible point) subject to linear constraints e_i (<=, >=, =, <, >) 0; the
   symbols receive the solution. GLPK solves the linear programs; a concave quadratic objective
   is handled by trust-box Frank-Wolfe steps (a boxed linear program for the direction, an exact
   line search). */
#include <glpk.h>
API void *quadProg_createSolver(void) { return calloc(1, sizeof(double) * 4); }
static int lpsolve(node **e, uint8_t *tp, int n, node **v, int nv, const double *c, double *x, const double *cen, double R)
{
    glp_prob *lp = glp_create_prob(); glp_smcp pm; int st, *ia = malloc(sizeof(int) * (n * nv + 1)), *ja = malloc(sizeof(int) * (n * nv + 1)), k = 0;
    double *ar = malloc(sizeof(double) * (n * nv + 1)), *sv = malloc(sizeof(double) * nv);
    glp_set_obj_dir(lp, GLP_MAX);
    if (n) glp_add_rows(lp, n);
    glp_add_cols(lp, nv);
    for (int j = 0; j < nv; j++) { if (cen) glp_set_col_bnds(lp, j + 1, GLP_DB, cen[j] - R, cen[j] + R); else glp_set_col_bnds(lp, j + 1, GLP_FR, 0, 0); glp_set_obj_coef(lp, j + 1, c[j]); sv[j] = v[j]->v; v[j]->v = 0; }
    for (int i = 0; i < n; i++) {
        double c0 = ev(e[i]);
        int t = tp[i] == 2 ? GLP_FX : tp[i] == 1 || tp[i] == 4 ? GLP_LO : GLP_UP;
        glp_set_row_bnds(lp, i + 1, t, -c0, -c0);
        for (int j = 0; j < nv; j++) { double a = ev(df(e[i], v[j])); if (a != 0) { k++; ia[k] = i + 1; ja[k] = j + 1; ar[k] = a; } }
    }
    for (int j = 0; j < nv; j++) v[j]->v = sv[j];
    glp_load_matrix(lp, k, ia, ja, ar);
    glp_init_smcp(&pm); pm.msg_lev = GLP_MSG_OFF; pm.presolve = GLP_ON;
    int r = glp_simplex(lp, &pm);
    st = glp_get_status(lp);
    int res = r == GLP_ENOPFS ? 0 : r == GLP_ENODFS ? 2 : st == GLP_OPT ? 1 : st == GLP_UNBND ? 2 : 0;
    if (res == 1) for (int j = 0; j < nv; j++) x[j] = glp_get_col_prim(lp, j + 1);
    glp_delete_prob(lp); free(ia); free(ja); free(ar); free(sv);
    return res;
}
API uint8_t quadProg_solveSym(uint64_t *edges, uint8_t *tp, int32_t n, void *h)
{
    node **e = malloc(sizeof(node *) * (n + 1)), **v = NULL, *f = h ? sc(h) : num(0); int nv = 0, res;
    for (int i = 0; i < n; i++) { e[i] = sc((void *)(uintptr_t)edges[i]); if (deg(e[i]) > 1) { free(e); return 0; } collect(e[i], &v, &nv); }
    collect(f, &v, &nv);
    if (deg(f) > 2 || nv == 0) { free(e); free(v); return nv == 0 ? 1 : 0; }
    double *x = calloc(nv, sizeof(double)), *y = calloc(nv, sizeof(double)), *g = calloc(nv, sizeof(double));
    node **gr = malloc(sizeof(node *) * nv);
    for (int j = 0; j < nv; j++) gr[j] = df(f, v[j]);
    int quad = deg(f) == 2;
    for (int j = 0; j < nv; j++) { v[j]->v = 0; g[j] = quad ? 0 : ev(gr[j]); }
    res = lpsolve(e, tp, n, v, nv, g, x, NULL, 0);
    double R = 1e3;             /* linear objective, or a feasible start */
    for (int it = 0; quad && res == 1 && it < 500; it++) {
        for (int j = 0; j < nv; j++) v[j]->v = x[j];
        for (int j = 0; j < nv; j++) g[j] = ev(gr[j]);
        int r = lpsolve(e, tp, n, v, nv, g, y, x, R);
        if (r != 1) { res = r; break; }
        double f0 = ev(f), gap = 0;
        for (int j = 0; j < nv; j++) gap += g[j] * (y[j] - x[j]);
        if (gap < 1e-12 * (1 + fabs(f0))) break;
        for (int j = 0; j < nv; j++) v[j]->v = y[j];
        double f1v = ev(f), qa = f1v - f0 - gap, gm = qa < 0 ? fmin(1, -gap / (2 * qa)) : 1;   /* f(x+t d) = f0 + gap t + qa t^2 */
        double step = 0;
        for (int j = 0; j < nv; j++) { step = fmax(step, fabs(gm * (y[j] - x[j]))); x[j] += gm * (y[j] - x[j]); }
        R = gm < 1 ? fmax(2 * step, 1e-12) : 2 * R;       /* trust box: shrink to the step taken, grow at full steps */
        if (R > 1e12) { res = 2; break; }
    }
    if (res == 1) for (int j = 0; j < nv; j++) v[j]->v = x[j];
    free(e); free(v); free(x); free(y); free(g); free(gr);
    return (uint8_t)res;
}
