/* Stand-in for the maker's native MathLib.dll: the high-precision complex-number expression
   engine behind ClassHPCmd/ClassPluralExpress/ClassHPPlural (math_Plural*), handed on to MPC
   and MPFR (256-bit complex numbers). A command owns expression nodes; a node is a value or a
   function of earlier nodes; math_PluralRun evaluates the root (the node that no other node
   uses, the last created one if several) or, when sort expressions were added, those in turn. */
#include "fun2.h"
#include <stdio.h>
#include <mpc.h>

#define F2_PREC 256
#define F2_RND MPC_RNDNN
typedef struct f2_pe { mpc_t v; int hasv, fun, np, cap, used, done; struct f2_pe **p; } f2_pe;
typedef struct { f2_pe **e; int n, cap; f2_pe **s; int ns, caps; } f2_pc;

static void *f2_push(void *arr, int *n, int *cap, void *x)
{
    void **a = arr;
    if (*n == *cap) { *cap = *cap ? *cap * 2 : 8; a = realloc(a, sizeof(void *) * *cap); }
    a[(*n)++] = x;
    return a;
}
static mpc_ptr f2_newv(void) { mpc_ptr v = malloc(sizeof(mpc_t)); mpc_init2(v, F2_PREC); mpc_set_ui(v, 0, F2_RND); return v; }

API void *math_PluralNewCmd(void) { return calloc(1, sizeof(f2_pc)); }
API void *math_PluralNewExpress(void *cmd)
{
    f2_pc *c = cmd;
    f2_pe *e = calloc(1, sizeof(f2_pe));
    mpc_init2(e->v, F2_PREC);
    mpc_set_ui(e->v, 0, F2_RND);
    e->fun = -1;
    if (c) c->e = f2_push(c->e, &c->n, &c->cap, e);
    return e;
}
API void math_PluralAddSortExpress(void *cmd, void *e) { f2_pc *c = cmd; if (c && e) c->s = f2_push(c->s, &c->ns, &c->caps, e); }
API void math_PluralSetExpressValue(void *e, const char *re, const char *im)
{
    f2_pe *x = e;
    mpfr_set_str(mpc_realref(x->v), re && *re ? re : "0", 10, MPFR_RNDN);
    mpfr_set_str(mpc_imagref(x->v), im && *im ? im : "0", 10, MPFR_RNDN);
    x->hasv = 1; x->fun = -1;
}
API void math_PluralSetExpressValue2(void *e, void *value)
{
    f2_pe *x = e;
    if (!value) return;
    mpc_set(x->v, (mpc_ptr)value, F2_RND);
    x->hasv = 1; x->fun = -1;
}
API void math_PluralAddExpressParam(void *e, void *param)
{
    f2_pe *x = e, *p = param;
    if (!x || !p) return;
    x->p = f2_push(x->p, &x->np, &x->cap, p);
    p->used = 1;
}
API void math_PluralSetExpressFun(void *e, uint8_t fun) { ((f2_pe *)e)->fun = fun; ((f2_pe *)e)->hasv = 0; }

/* one-argument function on z in place */
static void f2_mpfun(mpc_ptr r, mpc_ptr z, int tp)
{
    mpc_t t; mpc_init2(t, F2_PREC);
    switch (tp) {
    case 0: mpc_abs(mpc_realref(r), z, MPFR_RNDN); mpfr_set_ui(mpc_imagref(r), 0, MPFR_RNDN); break;
    case 147: mpc_sqrt(r, z, F2_RND); break;
    case 119: mpc_log(r, z, F2_RND); break;
    case 114: mpc_log10(r, z, F2_RND); break;
    case 103: mpc_exp(r, z, F2_RND); break;
    case 10: mpc_sin(r, z, F2_RND); break;
    case 38: mpc_cos(r, z, F2_RND); break;
    case 151: mpc_tan(r, z, F2_RND); break;
    case 42: mpc_tan(t, z, F2_RND); mpc_ui_div(r, 1, t, F2_RND); break;
    case 21: mpc_asin(r, z, F2_RND); break;
    case 1: mpc_acos(r, z, F2_RND); break;
    case 22: mpc_atan(r, z, F2_RND); break;
    case 3: mpc_ui_div(t, 1, z, F2_RND); mpc_atan(r, t, F2_RND); break;
    case 141: mpc_sinh(r, z, F2_RND); break;
    case 39: mpc_cosh(r, z, F2_RND); break;
    case 152: mpc_tanh(r, z, F2_RND); break;
    case 43: mpc_tanh(t, z, F2_RND); mpc_ui_div(r, 1, t, F2_RND); break;
    case 15: mpc_asinh(r, z, F2_RND); break;
    case 2: mpc_acosh(r, z, F2_RND); break;
    case 23: mpc_atanh(r, z, F2_RND); break;
    case 4: mpc_ui_div(t, 1, z, F2_RND); mpc_atanh(r, t, F2_RND); break;
    case 118: /* sign: z/|z| */
        if (mpc_cmp_si(z, 0) == 0) mpc_set_ui(r, 0, F2_RND);
        else { mpc_abs(mpc_realref(t), z, MPFR_RNDN); mpc_div_fr(r, z, mpc_realref(t), F2_RND); }
        break;
    default: mpfr_set_nan(mpc_realref(r)); mpfr_set_nan(mpc_imagref(r));
    }
    mpc_clear(t);
}
static int f2_eval(f2_pe *e, int depth)
{
    if (e->hasv || e->done) return 1;
    if (depth > 10000 || e->fun < 0) return 0;
    for (int i = 0; i < e->np; i++) if (!f2_eval(e->p[i], depth + 1)) return 0;
    mpc_ptr a = e->np > 0 ? e->p[0]->v : NULL, b = e->np > 1 ? e->p[1]->v : NULL;
    switch (e->fun) {
    case 7: if (!b) return 0; mpc_add(e->v, a, b, F2_RND); break;
    case 150: if (!b) return 0; mpc_sub(e->v, a, b, F2_RND); break;
    case 124: if (!b) return 0; mpc_mul(e->v, a, b, F2_RND); break;
    case 146: if (!b) return 0; mpc_div(e->v, a, b, F2_RND); break;
    case 132: if (!b) return 0; mpc_pow(e->v, a, b, F2_RND); break;
    default: if (!a) return 0; f2_mpfun(e->v, a, e->fun);
    }
    e->done = 1;
    return 1;
}
API uint8_t math_PluralFreeCmd(void *cmd);
/* returns a new value handle (freed by math_PluralFreeData), NULL when nothing can be evaluated */
API void *math_PluralRun(void *cmd, uint8_t freecmd)
{
    f2_pc *c = cmd;
    if (!c) return NULL;
    f2_pe *root = NULL;
    for (int i = 0; i < c->n; i++) c->e[i]->done = 0;
    if (c->ns) { for (int i = 0; i < c->ns; i++) if (f2_eval(c->s[i], 0)) root = c->s[i]; }
    else {
        for (int i = c->n - 1; i >= 0 && !root; i--) if (!c->e[i]->used) root = c->e[i];
        if (root && !f2_eval(root, 0)) root = NULL;
    }
    mpc_ptr v = NULL;
    if (root) { v = f2_newv(); mpc_set(v, root->v, F2_RND); }
    if (freecmd) math_PluralFreeCmd(c);
    return v;
}
API uint8_t math_PluralFreeCmd(void *cmd)
{
    f2_pc *c = cmd;
    if (!c) return 0;
    for (int i = 0; i < c->n; i++) { mpc_clear(c->e[i]->v); free(c->e[i]->p); free(c->e[i]); }
    free(c->e); free(c->s); free(c);
    return 1;
}
API int32_t math_PluralFreeData(void *v) { if (!v) return 0; mpc_clear((mpc_ptr)v); free(v); return 1; }
/* text "re+imi," (or "re,", when the imaginary part is 0); returns the size it needs */
API int32_t math_PluralGetStrValue(void *v, char *out, int32_t n)
{
    char *s = NULL, *a = NULL, *b = NULL;
    if (!v) return f2_putstr("", out, n);
    mpc_ptr z = v;
    mpfr_asprintf(&a, "%.40Rg", mpc_realref(z));
    mpfr_asprintf(&b, "%.40Rg", mpc_imagref(z));
    if (mpfr_zero_p(mpc_imagref(z))) mpfr_asprintf(&s, "%s,", a);
    else if (mpfr_zero_p(mpc_realref(z))) mpfr_asprintf(&s, "%si,", b);
    else mpfr_asprintf(&s, "%s%s%si,", a, b[0] == '-' ? "" : "+", b);
    int32_t r = f2_putstr(s, out, n);
    mpfr_free_str(a); mpfr_free_str(b); mpfr_free_str(s);
    return r;
}
