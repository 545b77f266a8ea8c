/* Stand-in for the maker's native MathLib.dll: linear programming (lineProg_*, handed on to
   GLPK, with integer and binary slots through its MIP solver) and convex quadratic programming
   (quadProg_solve: a primal active-set method started from a GLPK feasible point). */
#include "fun2.h"
#include <glpk.h>

enum { NoSolution = 0, Best = 1, NoBoundary = 2 };
typedef struct { int n; uint8_t *tp; int nc; int **id; double **v; int *cn; uint8_t *ctp; double *b;
                 int no; int *oid; double *ov; double *x; double best; } f2_lp;

static void f2_glpquiet(void) { static int once; if (!once) { glp_term_out(GLP_OFF); once = 1; } }
API void *lineProg_CreateSolver(void) { f2_glpquiet(); return calloc(1, sizeof(f2_lp)); }
API void lineProg_SetVarCount(void *h, uint8_t *tp, int32_t n)
{
    f2_lp *s = h;
    s->n = n; s->tp = realloc(s->tp, n ? n : 1); memcpy(s->tp, tp, n);
    s->x = realloc(s->x, sizeof(double) * (n ? n : 1));
}
API void lineProg_AddConstraint(void *h, int32_t *var, double *v, int32_t n, uint8_t tp, double b)
{
    f2_lp *s = h;
    int k = s->nc++;
    s->id = realloc(s->id, sizeof(int *) * s->nc); s->v = realloc(s->v, sizeof(double *) * s->nc);
    s->cn = realloc(s->cn, sizeof(int) * s->nc); s->ctp = realloc(s->ctp, s->nc); s->b = realloc(s->b, sizeof(double) * s->nc);
    s->id[k] = malloc(sizeof(int) * n); memcpy(s->id[k], var, sizeof(int) * n);
    s->v[k] = malloc(sizeof(double) * n); memcpy(s->v[k], v, sizeof(double) * n);
    s->cn[k] = n; s->ctp[k] = tp; s->b[k] = b;
}
API void lineProg_SetMaxExpress(void *h, int32_t *var, double *v, int32_t n)
{
    f2_lp *s = h;
    s->no = n;
    s->oid = realloc(s->oid, sizeof(int) * (n ? n : 1)); memcpy(s->oid, var, sizeof(int) * n);
    s->ov = realloc(s->ov, sizeof(double) * (n ? n : 1)); memcpy(s->ov, v, sizeof(double) * n);
}
/* maximise; columns are the n slots (>= 0, Float/Integer/Binary), rows the constraints
   (LessEqual 0, GreaterEqual 1, Equal 2, Less 3, Greater 4; strict ones as non-strict) */
API uint8_t lineProg_Solve(void *h)
{
    f2_lp *s = h;
    if (!s || s->n < 1) return NoSolution;
    glp_prob *P = glp_create_prob();
    glp_set_obj_dir(P, GLP_MAX);
    glp_add_cols(P, s->n);
    int mip = 0;
    for (int j = 0; j < s->n; j++) {
        glp_set_col_bnds(P, j + 1, GLP_LO, 0, 0);
        if (s->tp[j] == 1) { glp_set_col_kind(P, j + 1, GLP_IV); mip = 1; }
        if (s->tp[j] == 2) { glp_set_col_kind(P, j + 1, GLP_BV); mip = 1; }
    }
    for (int k = 0; k < s->no; k++) if (s->oid[k] >= 0 && s->oid[k] < s->n) glp_set_obj_coef(P, s->oid[k] + 1, glp_get_obj_coef(P, s->oid[k] + 1) + s->ov[k]);
    if (s->nc) glp_add_rows(P, s->nc);
    for (int k = 0; k < s->nc; k++) {
        int *ind = malloc(sizeof(int) * (s->cn[k] + 1)), m = 0;
        double *val = malloc(sizeof(double) * (s->cn[k] + 1));
        for (int i = 0; i < s->cn[k]; i++) {           /* merge repeated slots */
            int c = s->id[k][i] + 1, f = 0;
            if (c < 1 || c > s->n) continue;
            for (int q = 1; q <= m; q++) if (ind[q] == c) { val[q] += s->v[k][i]; f = 1; }
            if (!f) { ind[++m] = c; val[m] = s->v[k][i]; }
        }
        glp_set_mat_row(P, k + 1, m, ind, val);
        int t = s->ctp[k];
        glp_set_row_bnds(P, k + 1, t == 2 ? GLP_FX : (t == 1 || t == 4) ? GLP_LO : GLP_UP, s->b[k], s->b[k]);
        free(ind); free(val);
    }
    glp_smcp sp; glp_init_smcp(&sp); sp.presolve = GLP_ON;
    int r = glp_simplex(P, &sp), st = glp_get_status(P), res;
    if (r == GLP_ENOPFS || st == GLP_NOFEAS) res = NoSolution;
    else if (r == GLP_ENODFS || st == GLP_UNBND) res = NoBoundary;
    else if (r) res = NoSolution;
    else {
        res = Best;
        if (mip) {
            glp_iocp ip; glp_init_iocp(&ip);
            if (glp_intopt(P, &ip) || (glp_mip_status(P) != GLP_OPT && glp_mip_status(P) != GLP_FEAS)) res = NoSolution;
        }
    }
    if (res == Best) {
        for (int j = 0; j < s->n; j++) s->x[j] = mip ? glp_mip_col_val(P, j + 1) : glp_get_col_prim(P, j + 1);
        s->best = mip ? glp_mip_obj_val(P) : glp_get_obj_val(P);
    }
    glp_delete_prob(P);
    return res;
}
API void lineProg_GetVar(void *h, double *x) { f2_lp *s = h; memcpy(x, s->x, sizeof(double) * s->n); }
API double lineProg_GetMaxValue(void *h) { return ((f2_lp *)h)->best; }

/* bound tightening from sum a_i x_index_i <= c: rMax/rMin are the bounds of every slot, ty the
   slot types (integer bounds are rounded inwards); returns 1 when some bound changed */
API uint8_t lineProg_ResetMaxMin(double *rMax, double *rMin, double *a, int32_t *index, uint8_t *ty, double c, int32_t n)
{
    uint8_t ch = 0;
    for (int i = 0; i < n; i++) {
        if (a[i] == 0) continue;
        double rest = 0;        /* smallest value of the other terms */
        for (int k = 0; k < n; k++) if (k != i) rest += a[k] > 0 ? a[k] * rMin[index[k]] : a[k] * rMax[index[k]];
        if (!isfinite(rest)) continue;
        double lim = (c - rest) / a[i];
        int j = index[i];
        if (a[i] > 0) { if (ty[i]) lim = floor(lim + 1e-9); if (lim < rMax[j] - 1e-12) { rMax[j] = lim; ch = 1; } }
        else { if (ty[i]) lim = ceil(lim - 1e-9); if (lim > rMin[j] + 1e-12) { rMin[j] = lim; ch = 1; } }
    }
    return ch;
}

/* LP with free variables: maximise c'x s.t. A x <= va (an rows), B x = vb (bn rows);
   returns the maximum, NaN if infeasible, +inf if unbounded */
static double f2_lpfree(const double *c, const double *A, const double *va, const double *B, const double *vb, int n, int an, int bn, double *x)
{
    f2_glpquiet();
    glp_prob *P = glp_create_prob();
    glp_set_obj_dir(P, GLP_MAX);
    glp_add_cols(P, n);
    for (int j = 0; j < n; j++) { glp_set_col_bnds(P, j + 1, GLP_FR, 0, 0); glp_set_obj_coef(P, j + 1, c ? c[j] : 0); }
    if (an + bn) glp_add_rows(P, an + bn);
    int *ind = malloc(sizeof(int) * (n + 1));
    for (int j = 0; j < n; j++) ind[j + 1] = j + 1;
    for (int i = 0; i < an; i++) { glp_set_mat_row(P, i + 1, n, ind, A + (size_t)i * n - 1); glp_set_row_bnds(P, i + 1, GLP_UP, 0, va[i]); }
    for (int i = 0; i < bn; i++) { glp_set_mat_row(P, an + i + 1, n, ind, B + (size_t)i * n - 1); glp_set_row_bnds(P, an + i + 1, GLP_FX, vb[i], vb[i]); }
    glp_smcp sp; glp_init_smcp(&sp); sp.presolve = GLP_ON;
    int r = glp_simplex(P, &sp), st = glp_get_status(P);
    double v = NAN;
    if (!r && st == GLP_OPT) { v = glp_get_obj_val(P); for (int j = 0; j < n; j++) x[j] = glp_get_col_prim(P, j + 1); }
    else if (r == GLP_ENODFS || st == GLP_UNBND) v = INFINITY;
    free(ind); glp_delete_prob(P);
    return v;
}
API double lineProg_solve2(double *vg, double *A, double *va, double *B, double *vb, int32_t n, int32_t an, int32_t bn, double *x)
{
    return f2_lpfree(vg, A, va, B, vb, n, an, bn, x);
}

/* min 1/2 x'Gx + vg'x s.t. A x <= va, B x = vb; returns the minimum or NaN (G NULL: a
   feasible point, value 0) */
API double quadProg_solve(double *G, double *vg, double *A, double *va, double *B, double *vb, int32_t n, int32_t an, int32_t bn, double *x)
{
    if (n < 1) return NAN;
    double f = f2_lpfree(NULL, A, va, B, vb, n, an, bn, x);
    if (isnan(f)) return NAN;
    if (!G) return 0;
    int m = an + bn, *W = calloc(an + 1, sizeof(int));
    int K = n + m;
    double *M = malloc(sizeof(double) * K * K), *r = malloc(sizeof(double) * K), *s = malloc(sizeof(double) * K);
    for (int it = 0; it < 50 * (n + m + 1); it++) {
        int k = 0, wi[1024], nw = 0;
        /* rows of the working set: all equalities, then active inequalities */
        for (int i = 0; i < an && nw < 1024; i++) if (W[i]) wi[nw++] = i;
        int mw = bn + nw, D = n + mw;
        memset(M, 0, sizeof(double) * D * D);
        for (int i = 0; i < n; i++) {
            double gr = vg ? vg[i] : 0;
            for (int j = 0; j < n; j++) { M[i * D + j] = G[i * n + j]; gr += G[i * n + j] * x[j]; }
            r[i] = -gr;
        }
        for (int q = 0; q < mw; q++) {
            const double *row = q < bn ? B + (size_t)q * n : A + (size_t)wi[q - bn] * n;
            for (int j = 0; j < n; j++) { M[(n + q) * D + j] = row[j]; M[j * D + n + q] = row[j]; }
            r[n + q] = 0;
        }
        f2_lsqsolve(M, D, D, r, s);
        double pn = 0, xn = 0;
        for (int j = 0; j < n; j++) { pn += s[j] * s[j]; xn += x[j] * x[j]; }
        if (sqrt(pn) <= 1e-10 * (1 + sqrt(xn))) {
            int worst = -1; double wl = -1e-10;
            for (int q = 0; q < nw; q++) if (s[n + bn + q] < wl) { wl = s[n + bn + q]; worst = wi[q]; }
            if (worst < 0) break;
            W[worst] = 0;
            continue;
        }
        double al = 1; int blk = -1;
        for (int i = 0; i < an; i++) {
            if (W[i]) continue;
            double ap = 0, ax = 0;
            for (int j = 0; j < n; j++) { ap += A[(size_t)i * n + j] * s[j]; ax += A[(size_t)i * n + j] * x[j]; }
            if (ap > 1e-14) { double t = (va[i] - ax) / ap; if (t < al) { al = t > 0 ? t : 0; blk = i; } }
        }
        for (int j = 0; j < n; j++) x[j] += al * s[j];
        if (blk >= 0) W[blk] = 1;
        (void)k;
    }
    double v = 0;
    for (int i = 0; i < n; i++) { v += (vg ? vg[i] : 0) * x[i]; for (int j = 0; j < n; j++) v += 0.5 * x[i] * G[i * n + j] * x[j]; }
    free(W); free(M); free(r); free(s);
    return v;
}
