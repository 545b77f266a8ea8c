/* Stand-in for the maker's native MathLib.dll: matrix decompositions and matrix functions
   (SVD, EVD, eigenvalues, Schur, det, rank, Sylvester, A X B + C X D = G), handed on to GSL;
   the matrix functions computed on the Schur form. */
#include "fun2.h"
#include <gsl/gsl_linalg.h>
#include <gsl/gsl_eigen.h>
#include <gsl/gsl_blas.h>
#include <gsl/gsl_complex_math.h>
#include <gsl/gsl_errno.h>
static double f2_re(gsl_complex z) { return GSL_REAL(z); }
static double f2_im(gsl_complex z) { return GSL_IMAG(z); }

static gsl_matrix *f2_mat(const double *a, int m, int n)
{
    gsl_matrix *r = gsl_matrix_alloc(m, n);
    memcpy(r->data, a, sizeof(double) * m * n);
    return r;
}
static void f2_out(const gsl_matrix *r, double *a) { memcpy(a, r->data, sizeof(double) * r->size1 * r->size2); }

/* thin SVD for any shape: A(m,n) = U(m,k) S(k) V(n,k)^T with k = min(m,n) */
static void f2_svd(const double *A, int m, int n, gsl_matrix **U, gsl_vector **S, gsl_matrix **V)
{
    static int once;
    if (!once) { gsl_set_error_handler_off(); once = 1; }
    int tr = m < n, r = tr ? n : m, c = tr ? m : n;
    gsl_matrix *a = gsl_matrix_alloc(r, c), *v = gsl_matrix_alloc(c, c);
    gsl_vector *s = gsl_vector_alloc(c), *w = gsl_vector_alloc(c);
    for (int i = 0; i < m; i++)
        for (int j = 0; j < n; j++) gsl_matrix_set(a, tr ? j : i, tr ? i : j, A[i * n + j]);
    gsl_linalg_SV_decomp(a, v, s, w);
    gsl_vector_free(w);
    *S = s;
    if (tr) { *U = v; *V = a; } else { *U = a; *V = v; }
}
/* complete the k orthonormal columns of u (r x k) to a full r x r orthogonal matrix */
static gsl_matrix *f2_complete(const gsl_matrix *u)
{
    int r = u->size1, k = u->size2;
    gsl_matrix *q = gsl_matrix_alloc(r, r), *rr = gsl_matrix_alloc(r, k), *t = gsl_matrix_alloc(r, k);
    gsl_vector *tau = gsl_vector_alloc(k);
    gsl_matrix_memcpy(t, u);
    gsl_linalg_QR_decomp(t, tau);
    gsl_linalg_QR_unpack(t, tau, q, rr);
    for (int j = 0; j < k; j++) {
        gsl_vector_const_view c = gsl_matrix_const_column(u, j);
        gsl_matrix_set_col(q, j, &c.vector);
    }
    gsl_matrix_free(rr); gsl_matrix_free(t); gsl_vector_free(tau);
    return q;
}

API void matrixSVD(double *A, int32_t m, int32_t n, double *U, double *D, double *V)
{
    gsl_matrix *u, *v; gsl_vector *s;
    f2_svd(A, m, n, &u, &s, &v);
    gsl_matrix *uf = f2_complete(u), *vf = f2_complete(v);
    f2_out(uf, U); f2_out(vf, V);
    memset(D, 0, sizeof(double) * m * n);
    for (size_t i = 0; i < s->size; i++) D[i * n + i] = gsl_vector_get(s, i);
    gsl_matrix_free(u); gsl_matrix_free(v); gsl_matrix_free(uf); gsl_matrix_free(vf); gsl_vector_free(s);
}

/* reduced SVD: m > n: U m x n, D n x n, V n x n (A = U D V^T);
   otherwise U m x m, D m x m and V m x n holding V^T (A = U D V) */
API void matrixSVD2(double *A, int32_t m, int32_t n, double *U, double *D, double *V)
{
    gsl_matrix *u, *v; gsl_vector *s;
    f2_svd(A, m, n, &u, &s, &v);
    int k = s->size;
    f2_out(u, U);
    memset(D, 0, sizeof(double) * k * k);
    for (int i = 0; i < k; i++) D[i * k + i] = gsl_vector_get(s, i);
    if (m > n) f2_out(v, V);
    else for (int i = 0; i < k; i++) for (int j = 0; j < n; j++) V[i * n + j] = gsl_matrix_get(v, j, i);
    gsl_matrix_free(u); gsl_matrix_free(v); gsl_vector_free(s);
}

API int32_t matrixSingularValues(double *A, int32_t m, int32_t n, double *v)
{
    gsl_matrix *u, *w; gsl_vector *s;
    if (m <= 0 || n <= 0) return 0;
    f2_svd(A, m, n, &u, &s, &w);
    int k = s->size;
    memcpy(v, s->data, sizeof(double) * k);
    gsl_matrix_free(u); gsl_matrix_free(w); gsl_vector_free(s);
    return k;
}

API int32_t matrixRank(double *A, int32_t m, int32_t n)
{
    if (m <= 0 || n <= 0) return 0;
    double *s = malloc(sizeof(double) * (m < n ? m : n));
    int k = matrixSingularValues(A, m, n, s), r = 0;
    double tol = (m > n ? m : n) * (k ? s[0] : 0) * 2.220446049250313e-16;
    for (int i = 0; i < k; i++) r += s[i] > tol;
    free(s);
    return r;
}

API double matrixDet(double *A, int32_t n)
{
    if (n <= 0) return NAN;
    gsl_matrix *a = f2_mat(A, n, n);
    gsl_permutation *p = gsl_permutation_alloc(n);
    int sg;
    gsl_linalg_LU_decomp(a, p, &sg);
    double d = gsl_linalg_LU_det(a, sg);
    gsl_matrix_free(a); gsl_permutation_free(p);
    return d;
}

static int f2_issym(const double *A, int n)
{
    for (int i = 0; i < n; i++)
        for (int j = 0; j < i; j++)
            if (fabs(A[i * n + j] - A[j * n + i]) > 1e-12 * (fabs(A[i * n + j]) + fabs(A[j * n + i]) + 1e-300)) return 0;
    return 1;
}
/* eigen decomposition: eigenvalues eval, eigenvectors (columns) evec; returns 0 on failure */
static int f2_eig(const double *A, int n, gsl_vector_complex *eval, gsl_matrix_complex *evec)
{
    gsl_matrix *a = f2_mat(A, n, n);
    int st;
    if (f2_issym(A, n)) {
        gsl_vector *e = gsl_vector_alloc(n); gsl_matrix *v = gsl_matrix_alloc(n, n);
        gsl_eigen_symmv_workspace *w = gsl_eigen_symmv_alloc(n);
        st = gsl_eigen_symmv(a, e, v, w);
        gsl_eigen_symmv_sort(e, v, GSL_EIGEN_SORT_VAL_DESC);
        for (int i = 0; i < n; i++) {
            gsl_vector_complex_set(eval, i, gsl_complex_rect(gsl_vector_get(e, i), 0));
            for (int j = 0; j < n; j++) gsl_matrix_complex_set(evec, i, j, gsl_complex_rect(gsl_matrix_get(v, i, j), 0));
        }
        gsl_eigen_symmv_free(w); gsl_vector_free(e); gsl_matrix_free(v);
    } else {
        gsl_eigen_nonsymmv_workspace *w = gsl_eigen_nonsymmv_alloc(n);
        st = gsl_eigen_nonsymmv(a, eval, evec, w);
        gsl_eigen_nonsymmv_sort(eval, evec, GSL_EIGEN_SORT_ABS_DESC);
        gsl_eigen_nonsymmv_free(w);
    }
    gsl_matrix_free(a);
    return st == 0;
}

API uint8_t matrixEVD(double *A, int32_t n, double *U, double *D)
{
    gsl_vector_complex *e = gsl_vector_complex_alloc(n);
    gsl_matrix_complex *v = gsl_matrix_complex_alloc(n, n);
    int ok = f2_eig(A, n, e, v);
    for (int i = 0; ok && i < n; i++)
        if (fabs(f2_im(gsl_vector_complex_get(e, i))) > 1e-12 * (1 + gsl_complex_abs(gsl_vector_complex_get(e, i)))) ok = 0;
    if (ok) {
        memset(D, 0, sizeof(double) * n * n);
        for (int i = 0; i < n; i++) {
            D[i * n + i] = f2_re(gsl_vector_complex_get(e, i));
            for (int j = 0; j < n; j++) U[i * n + j] = f2_re(gsl_matrix_complex_get(v, i, j));
        }
    }
    gsl_vector_complex_free(e); gsl_matrix_complex_free(v);
    return ok;
}

/* value: n x 2 (real, imaginary part of each eigenvalue); real/imag: eigenvectors by column */
API void matrixEig(double *A, int32_t n, double *value, double *re, double *im)
{
    gsl_vector_complex *e = gsl_vector_complex_alloc(n);
    gsl_matrix_complex *v = gsl_matrix_complex_alloc(n, n);
    f2_eig(A, n, e, v);
    for (int i = 0; i < n; i++) {
        value[2 * i] = f2_re(gsl_vector_complex_get(e, i));
        value[2 * i + 1] = f2_im(gsl_vector_complex_get(e, i));
        for (int j = 0; j < n; j++) {
            re[i * n + j] = f2_re(gsl_matrix_complex_get(v, i, j));
            im[i * n + j] = f2_im(gsl_matrix_complex_get(v, i, j));
        }
    }
    gsl_vector_complex_free(e); gsl_matrix_complex_free(v);
}

/* f(A) = V f(L) V^-1 through the eigen decomposition; tp < 0 means z^p */
static uint8_t f2_matfun(double *A, int n, double *re, double *im, int tp, double p)
{
    gsl_vector_complex *e = gsl_vector_complex_alloc(n);
    gsl_matrix_complex *v = gsl_matrix_complex_alloc(n, n), *vi = gsl_matrix_complex_alloc(n, n),
                       *lu = gsl_matrix_complex_alloc(n, n), *t = gsl_matrix_complex_alloc(n, n),
                       *r = gsl_matrix_complex_alloc(n, n);
    gsl_permutation *pm = gsl_permutation_alloc(n);
    int ok = f2_eig(A, n, e, v), sg;
    gsl_matrix_complex_memcpy(lu, v);
    ok = ok && gsl_linalg_complex_LU_decomp(lu, pm, &sg) == 0;
    for (int i = 0; ok && i < n; i++) if (gsl_complex_abs(gsl_matrix_complex_get(lu, i, i)) < 1e-13) ok = 0;
    if (ok) {
        gsl_linalg_complex_LU_invert(lu, pm, vi);
        for (int j = 0; j < n; j++) {
            gsl_complex l = gsl_vector_complex_get(e, j);
            double complex z = f2_re(l) + I * f2_im(l);
            double complex f = tp < 0 ? cpow(z, p) : f2_cfun(z, tp);
            for (int i = 0; i < n; i++) {
                gsl_complex c = gsl_matrix_complex_get(v, i, j);
                double complex w = (f2_re(c) + I * f2_im(c)) * f;
                gsl_matrix_complex_set(t, i, j, gsl_complex_rect(creal(w), cimag(w)));
            }
        }
        gsl_blas_zgemm(CblasNoTrans, CblasNoTrans, GSL_COMPLEX_ONE, t, vi, GSL_COMPLEX_ZERO, r);
        for (int i = 0; i < n * n; i++) { re[i] = r->data[2 * i]; im[i] = r->data[2 * i + 1]; }
    }
    gsl_vector_complex_free(e); gsl_matrix_complex_free(v); gsl_matrix_complex_free(vi);
    gsl_matrix_complex_free(lu); gsl_matrix_complex_free(t); gsl_matrix_complex_free(r);
    gsl_permutation_free(pm);
    return ok;
}

/* Matrix functions that hold for matrices that are not diagonalisable: A = Q T Q^H with T the
   complex Schur form (GSL's real Schur form, its 2 x 2 blocks split by Givens rotations), f(T)
   from exp (scaling and squaring), sqrt (Bjorck-Hammarling recurrence) and log (inverse scaling
   and squaring), the other functions from these. Codes as APIFunType_E. */
enum { mACos = 1, mACosh = 2, mACot = 3, mACoth = 4, mSin = 10, mASinh = 15, mASin = 21, mATan = 22, mATanh = 23,
       mCos = 38, mCosh = 39, mCot = 42, mCoth = 43, mExp = 103, mLog = 119, mSinh = 141, mSqrt = 147, mTan = 151, mTanh = 152 };
typedef double complex dc;
static dc *cm_new(int n) { return calloc((size_t)n * n, sizeof(dc)); }
static double cm_norm(int n, const dc *a)
{
    double m = 0;
    for (int i = 0; i < n; i++) { double s = 0; for (int j = 0; j < n; j++) s += cabs(a[i * n + j]); if (s > m) m = s; }
    return m;
}
static void cm_mul(int n, const dc *a, const dc *b, dc *c)   /* c = a b, c may be a or b */
{
    dc *t = cm_new(n);
    for (int i = 0; i < n; i++) for (int k = 0; k < n; k++) if (a[i * n + k] != 0) for (int j = 0; j < n; j++) t[i * n + j] += a[i * n + k] * b[k * n + j];
    memcpy(c, t, sizeof(dc) * n * n); free(t);
}
static void cm_lin(int n, dc *r, dc p, const dc *x, dc q, const dc *y, dc d)   /* r = p x + q y + d I */
{
    for (int i = 0; i < n * n; i++) r[i] = p * x[i] + (y ? q * y[i] : 0) + (i % (n + 1) == 0 ? d : 0);
}
static int cm_inv(int n, const dc *a, dc *r)     /* upper triangular inverse */
{
    dc *t = cm_new(n);
    for (int j = 0; j < n; j++) {
        if (a[j * n + j] == 0) { free(t); return 0; }
        t[j * n + j] = 1 / a[j * n + j];
        for (int i = j - 1; i >= 0; i--) { dc s = 0; for (int k = i + 1; k <= j; k++) s += a[i * n + k] * t[k * n + j]; t[i * n + j] = -s / a[i * n + i]; }
    }
    memcpy(r, t, sizeof(dc) * n * n); free(t);
    return 1;
}
static int cm_sqrt(int n, const dc *a, dc *u)     /* upper triangular principal square root */
{
    dc *t = cm_new(n);
    for (int j = 0; j < n; j++) {
        t[j * n + j] = csqrt(a[j * n + j]);
        for (int i = j - 1; i >= 0; i--) {
            dc s = a[i * n + j], d = t[i * n + i] + t[j * n + j];
            for (int k = i + 1; k < j; k++) s -= t[i * n + k] * t[k * n + j];
            if (d == 0 && s != 0) { free(t); return 0; }
            t[i * n + j] = d == 0 ? 0 : s / d;
        }
    }
    memcpy(u, t, sizeof(dc) * n * n); free(t);
    return 1;
}
static void cm_exp(int n, const dc *a, dc *e)
{
    double nm = cm_norm(n, a);
    int s = nm > 0.5 ? (int)ceil(log2(nm / 0.5)) : 0;
    dc *x = cm_new(n), *t = cm_new(n);
    cm_lin(n, x, ldexp(1, -s), a, 0, NULL, 0);
    cm_lin(n, t, 0, x, 0, NULL, 1);
    cm_lin(n, e, 0, x, 0, NULL, 1);
    for (int k = 1; k < 40 && cm_norm(n, t) > 1e-18 * cm_norm(n, e); k++) { cm_mul(n, t, x, t); cm_lin(n, t, 1.0 / k, t, 0, NULL, 0); cm_lin(n, e, 1, e, 1, t, 0); }
    for (int k = 0; k < s; k++) cm_mul(n, e, e, e);
    free(x); free(t);
}
static int cm_log(int n, const dc *a, dc *l)
{
    dc *x = cm_new(n), *s = cm_new(n), *p = cm_new(n), *s2 = cm_new(n);
    int k = 0, ok = 1;
    memcpy(x, a, sizeof(dc) * n * n);
    for (int i = 0; i < n; i++) if (a[i * n + i] == 0) ok = 0;
    for (;;) {                                      /* square roots until the eigenvalues are near 1 */
        double d = 0;
        for (int i = 0; i < n; i++) if (cabs(x[i * n + i] - 1) > d) d = cabs(x[i * n + i] - 1);
        if (!ok || (d < 0.1 && cm_norm(n, x) < 4) || k > 60) break;
        ok = cm_sqrt(n, x, x); k++;
    }
    if (ok) {                                       /* log X = 2 atanh S, S = (X - I)(X + I)^-1 */
        cm_lin(n, p, 1, x, 0, NULL, 1);
        ok = cm_inv(n, p, p);
        cm_lin(n, s, 1, x, 0, NULL, -1);
        cm_mul(n, s, p, s);
        cm_mul(n, s, s, s2);
        memcpy(p, s, sizeof(dc) * n * n);
        cm_lin(n, l, 0, s, 0, NULL, 0);
        for (int j = 0; j < 200 && cm_norm(n, p) > 1e-18 * cm_norm(n, l); j++) { cm_lin(n, l, 1, l, 2.0 / (2 * j + 1), p, 0); cm_mul(n, p, s2, p); }
        cm_lin(n, l, ldexp(1, k), l, 0, NULL, 0);
    }
    free(x); free(s); free(p); free(s2);
    return ok;
}
/* f(T) for upper triangular T; tp < 0: T^p */
static int cm_fun(int n, const dc *t, dc *f, int tp, double p)
{
    dc *a = cm_new(n), *b = cm_new(n);
    int ok = 1;
    switch (tp) {
    case mExp: cm_exp(n, t, f); break;
    case mLog:                                      /* no log where an eigenvalue is 0 */
        for (int i = 0; i < n; i++) if (cabs(t[i * n + i]) <= n * GSL_DBL_EPSILON * cm_norm(n, t)) ok = 0;
        ok = ok && cm_log(n, t, f); break;
    case mSqrt: ok = cm_sqrt(n, t, f); break;
    case mSin: case mCos: case mSinh: case mCosh: {        /* from exp(+-iT) or exp(+-T) */
        dc u = tp == mSin || tp == mCos ? I : 1;
        cm_lin(n, a, u, t, 0, NULL, 0); cm_exp(n, a, a);
        cm_lin(n, b, -u, t, 0, NULL, 0); cm_exp(n, b, b);
        if (tp == mCos || tp == mCosh) cm_lin(n, f, 0.5, a, 0.5, b, 0);
        else cm_lin(n, f, 0.5 / u, a, -0.5 / u, b, 0);
        break;
    }
    case mTan: case mCot: case mTanh: case mCoth: {
        int s = tp == mTan || tp == mCot ? mSin : mSinh, c = s == mSin ? mCos : mCosh;
        ok = cm_fun(n, t, a, tp == mTan || tp == mTanh ? s : c, 0) && cm_fun(n, t, b, tp == mTan || tp == mTanh ? c : s, 0) && cm_inv(n, b, b);
        cm_mul(n, a, b, f);
        break;
    }
    case mASin: case mACos:                         /* asin T = -i log(iT + sqrt(I - T^2)) */
        cm_mul(n, t, t, a); cm_lin(n, a, -1, a, 0, NULL, 1);
        ok = cm_sqrt(n, a, a); cm_lin(n, a, 1, a, I, t, 0);
        ok = ok && cm_log(n, a, a);
        cm_lin(n, f, tp == mASin ? -I : I, a, 0, NULL, tp == mASin ? 0 : M_PI / 2);
        break;
    case mASinh:                                    /* log(T + sqrt(T^2 + I)) */
        cm_mul(n, t, t, a); cm_lin(n, a, 1, a, 0, NULL, 1);
        ok = cm_sqrt(n, a, a); cm_lin(n, a, 1, a, 1, t, 0);
        ok = ok && cm_log(n, a, f);
        break;
    case mACosh:                                    /* log(T + sqrt(T + I) sqrt(T - I)) */
        cm_lin(n, a, 1, t, 0, NULL, 1); cm_lin(n, b, 1, t, 0, NULL, -1);
        ok = cm_sqrt(n, a, a) && cm_sqrt(n, b, b);
        cm_mul(n, a, b, a); cm_lin(n, a, 1, a, 1, t, 0);
        ok = ok && cm_log(n, a, f);
        break;
    case mATan: case mATanh:                        /* atanh T = (log(I + T) - log(I - T)) / 2, atan T = -i atanh(iT) */
        cm_lin(n, b, tp == mATan ? I : 1, t, 0, NULL, 0);
        cm_lin(n, a, 1, b, 0, NULL, 1); cm_lin(n, b, -1, b, 0, NULL, 1);
        ok = cm_log(n, a, a) && cm_log(n, b, b);
        cm_lin(n, f, tp == mATan ? -0.5 * I : 0.5, a, tp == mATan ? 0.5 * I : -0.5, b, 0);
        break;
    case mACot: case mACoth:
        ok = cm_inv(n, t, a) && cm_fun(n, a, f, tp == mACot ? mATan : mATanh, 0);
        break;
    default:
        if (tp >= 0) ok = 0;
        else { ok = cm_log(n, t, a); cm_lin(n, a, p, a, 0, NULL, 0); cm_exp(n, a, f); }   /* T^p = exp(p log T) */
    }
    free(a); free(b);
    return ok;
}
/* A = Q T Q^H, T upper triangular: GSL's real Schur form, each 2 x 2 block made triangular by a
   complex Givens rotation */
static void cm_schur(const double *A, int n, dc *t, dc *q)
{
    gsl_matrix *a = f2_mat(A, n, n), *z = gsl_matrix_alloc(n, n);
    gsl_vector_complex *e = gsl_vector_complex_alloc(n);
    gsl_eigen_nonsymm_workspace *w = gsl_eigen_nonsymm_alloc(n);
    gsl_eigen_nonsymm_params(1, 0, w);
    gsl_eigen_nonsymm_Z(a, e, z, w);
    for (int i = 0; i < n * n; i++) { t[i] = i / n > i % n + 1 ? 0 : a->data[i]; q[i] = z->data[i]; }
    for (int m = n - 1; m > 0; m--) {
        dc x = t[m * n + m - 1];
        if (x == 0) continue;
        dc p = t[(m - 1) * n + m - 1], r = t[(m - 1) * n + m], d = t[m * n + m];
        dc mu = (p + d) / 2 + csqrt((p - d) * (p - d) / 4 + r * x) - d;
        double h = hypot(cabs(mu), cabs(x));
        dc c = mu / h, s = x / h;
        for (int j = m - 1; j < n; j++) {
            dc u = t[(m - 1) * n + j], v = t[m * n + j];
            t[(m - 1) * n + j] = conj(c) * u + conj(s) * v; t[m * n + j] = -s * u + c * v;
        }
        for (int i = 0; i < n; i++)
            for (dc *g = i <= m ? t : q; g; g = g == t ? q : NULL) {
                dc u = g[i * n + m - 1], v = g[i * n + m];
                g[i * n + m - 1] = u * c + v * s; g[i * n + m] = -u * conj(s) + v * conj(c);
            }
        t[m * n + m - 1] = 0;
    }
    gsl_eigen_nonsymm_free(w); gsl_matrix_free(a); gsl_matrix_free(z); gsl_vector_complex_free(e);
}
/* f(A) = Q f(T) Q^H; a real A whose real eigenvalues f maps to reals has a real f(A). Falls back
   on the eigen decomposition where f(T) has no value (a power of a singular matrix) */
static uint8_t f2_matfun2(double *A, int n, double *re, double *im, int tp, double p)
{
    dc *t = cm_new(n), *q = cm_new(n), *f = cm_new(n);
    cm_schur(A, n, t, q);
    int ok = cm_fun(n, t, f, tp, p), real = 1;
    if (ok) {
        for (int i = 0; i < n; i++) {
            dc l = t[i * n + i], v = tp < 0 ? cpow(l, p) : f2_cfun(l, tp);
            if (cimag(l) == 0 && cimag(v) != 0) real = 0;
        }
        cm_mul(n, q, f, f);
        for (int i = 0; i < n; i++) for (int j = 0; j < n; j++) {
            dc s = 0;
            for (int k = 0; k < n; k++) s += f[i * n + k] * conj(q[j * n + k]);
            re[i * n + j] = creal(s); im[i * n + j] = real ? 0 : cimag(s);
        }
    }
    free(t); free(q); free(f);
    return ok || (tp != mLog && f2_matfun(A, n, re, im, tp, p));
}
/* integer powers by repeated squaring (the inverse for negative powers) */
static uint8_t f2_matpowi(double *A, int n, double *re, double *im, double v)
{
    gsl_matrix *a = f2_mat(A, n, n), *r = gsl_matrix_alloc(n, n), *t = gsl_matrix_alloc(n, n);
    int ok = 1, sg;
    if (v < 0) {
        gsl_permutation *pm = gsl_permutation_alloc(n);
        gsl_linalg_LU_decomp(a, pm, &sg);
        for (int i = 0; i < n; i++) if (gsl_matrix_get(a, i, i) == 0) ok = 0;
        if (ok) { gsl_linalg_LU_invert(a, pm, t); gsl_matrix_memcpy(a, t); }
        gsl_permutation_free(pm);
    }
    gsl_matrix_set_identity(r);
    for (double e = fabs(v); ok && e >= 1; e = floor(e / 2)) {
        if (fmod(e, 2) == 1) { gsl_blas_dgemm(CblasNoTrans, CblasNoTrans, 1, r, a, 0, t); gsl_matrix_memcpy(r, t); }
        gsl_blas_dgemm(CblasNoTrans, CblasNoTrans, 1, a, a, 0, t); gsl_matrix_memcpy(a, t);
    }
    if (ok) { f2_out(r, re); memset(im, 0, sizeof(double) * n * n); }
    gsl_matrix_free(a); gsl_matrix_free(r); gsl_matrix_free(t);
    return ok;
}
API uint8_t matrixFunByPlural(double *A, int32_t n, double *re, double *im, uint8_t tp) { return f2_matfun2(A, n, re, im, tp, 0); }
API uint8_t matrixFunForPow(double *A, int32_t n, double *re, double *im, double v)
{
    return v == floor(v) && fabs(v) < 1e15 ? f2_matpowi(A, n, re, im, v) : f2_matfun2(A, n, re, im, -1, v);
}

/* real Schur form A = U T U^T */
API void matrixSchur(double *src, double *outT, double *outU, int32_t n)
{
    gsl_matrix *a = f2_mat(src, n, n), *z = gsl_matrix_alloc(n, n);
    gsl_vector_complex *e = gsl_vector_complex_alloc(n);
    gsl_eigen_nonsymm_workspace *w = gsl_eigen_nonsymm_alloc(n);
    gsl_eigen_nonsymm_params(1, 0, w);
    gsl_eigen_nonsymm_Z(a, e, z, w);
    for (int i = 0; i < n; i++) for (int j = 0; j < i - 1; j++) gsl_matrix_set(a, i, j, 0);
    f2_out(a, outT); f2_out(z, outU);
    gsl_eigen_nonsymm_free(w); gsl_matrix_free(a); gsl_matrix_free(z); gsl_vector_complex_free(e);
}

/* least-squares solve of M x = g (rows x cols) by SVD; returns the residual norm */
static double f2_lsq(gsl_matrix *M, const double *g, double *x)
{
    int r = M->size1, c = M->size2;
    gsl_matrix *u, *v; gsl_vector *s;
    f2_svd(M->data, r, c, &u, &s, &v);
    int k = s->size;
    double tol = (r > c ? r : c) * gsl_vector_get(s, 0) * 2.2e-16;
    memset(x, 0, sizeof(double) * c);
    for (int i = 0; i < k; i++) {
        double si = gsl_vector_get(s, i), d = 0;
        if (si <= tol) continue;
        for (int j = 0; j < r; j++) d += gsl_matrix_get(u, j, i) * g[j];
        for (int j = 0; j < c; j++) x[j] += gsl_matrix_get(v, j, i) * d / si;
    }
    double res = 0;
    for (int i = 0; i < r; i++) {
        double d = -g[i];
        for (int j = 0; j < c; j++) d += gsl_matrix_get(M, i, j) * x[j];
        res += d * d;
    }
    gsl_matrix_free(u); gsl_matrix_free(v); gsl_vector_free(s);
    return sqrt(res);
}

/* shared: least-squares solve of the r x c row-major system M x = g */
double f2_lsqsolve(const double *M, int r, int c, const double *g, double *x)
{
    gsl_matrix *m = f2_mat(M, r, c);
    double e = f2_lsq(m, g, x);
    gsl_matrix_free(m);
    return e;
}
/* A X + X B = C: A m x m, B n x n, C and X m x n; returns the residual norm */
API double lineEqu_solveEquBySylvester(double *a, double *b, double *c, int32_t m, int32_t n, double *x)
{
    gsl_matrix *M = gsl_matrix_calloc(m * n, m * n);
    for (int i = 0; i < m; i++)
        for (int j = 0; j < n; j++) {
            int r = i * n + j;
            for (int k = 0; k < m; k++) *gsl_matrix_ptr(M, r, k * n + j) += a[i * m + k];
            for (int k = 0; k < n; k++) *gsl_matrix_ptr(M, r, i * n + k) += b[k * n + j];
        }
    double e = f2_lsq(M, c, x);
    gsl_matrix_free(M);
    return e;
}

/* sum_k A_k X B_k + sum_k C_k X D_k = G */
typedef struct { int n[5]; int m[5][16], c[5][16]; double *d[5][16]; } f2_spequ;
API void *specialEqu_create(void) { return calloc(1, sizeof(f2_spequ)); }
static void f2_spadd(f2_spequ *s, int w, double *x, int m, int n)
{
    if (!s || (w < 4 && s->n[w] >= 16)) return;
    int k = w == 4 ? 0 : s->n[w]++;
    if (w == 4) { free(s->d[4][0]); s->n[4] = 1; }
    s->d[w][k] = malloc(sizeof(double) * m * n);
    memcpy(s->d[w][k], x, sizeof(double) * m * n);
    s->m[w][k] = m; s->c[w][k] = n;
}
API void specialEqu_addA(void *o, double *x, int32_t m, int32_t n) { f2_spadd(o, 0, x, m, n); }
API void specialEqu_addB(void *o, double *x, int32_t m, int32_t n) { f2_spadd(o, 1, x, m, n); }
API void specialEqu_addC(void *o, double *x, int32_t m, int32_t n) { f2_spadd(o, 2, x, m, n); }
API void specialEqu_addD(void *o, double *x, int32_t m, int32_t n) { f2_spadd(o, 3, x, m, n); }
API void specialEqu_setG(void *o, double *x, int32_t m, int32_t n) { f2_spadd(o, 4, x, m, n); }
API uint8_t specialEqu_solve(void *o, double *x)
{
    f2_spequ *s = o;
    if (!s || !s->n[4] || !(s->n[0] || s->n[2])) return 0;
    int gm = s->m[4][0], gn = s->c[4][0];
    int p = s->n[0] ? s->c[0][0] : s->c[2][0], q = s->n[1] ? s->m[1][0] : s->m[3][0];
    gsl_matrix *M = gsl_matrix_calloc(gm * gn, p * q);
    for (int w = 0; w < 4; w += 2)
        for (int k = 0; k < s->n[w] && k < s->n[w + 1]; k++) {
            double *L = s->d[w][k], *R = s->d[w + 1][k];
            if (s->m[w][k] != gm || s->c[w][k] != p || s->m[w + 1][k] != q || s->c[w + 1][k] != gn) { gsl_matrix_free(M); return 0; }
            for (int i = 0; i < gm; i++) for (int j = 0; j < gn; j++)
                for (int a = 0; a < p; a++) for (int b = 0; b < q; b++)
                    *gsl_matrix_ptr(M, i * gn + j, a * q + b) += L[i * p + a] * R[b * gn + j];
        }
    f2_lsq(M, s->d[4][0], x);
    gsl_matrix_free(M);
    return 1;
}
