/* Stand-in for the maker's native MathLib.dll: the optFun_* "vibration" model handle of
   ModuleFun2.vb (ClassByOptFunForVibration, FormOptFun). The maker's model is not known; this is
   a plain model of our own that fits what the callers do with it (six term counts, fit to (t, x[,
   weight]) rows, centre ranges for c/u/s peaks, error, value and derivatives, text as LaTeX):
     x(t) = a0 + sum_{k=1..n1} p_k t^k                          (trend)
               + sum_{i<n2} A sin(w t + f)                       (vibration)
               + sum_{i<n3} A e^{-b t} sin(w t + f)              (damped vibration)
               + sum_{i<n4} h exp(-(t-c)^2/(2 s^2))              (Gaussian peaks, centre c)
               + sum_{i<n5} h / (1 + ((t-u)/g)^2)                (Lorentz peaks, centre u)
               + sum_{i<n6} h / (1 + exp(-(t-s)/r))              (logistic steps, centre s)
   Parameters in that order; with the const flag a0 is held and left out of the optimised
   variables. Texts end with "|" as the caller expects. */
#include "mathlib.h"
#include <stdlib.h>
#include <string.h>
#include <stdio.h>

static const int NP[6] = {1, 3, 4, 3, 3, 3};   /* parameters per term of each family */
typedef struct {
    int n[6], np, isConst, rows, cols;
    double *p, *lo, *hi, *data;
    uint8_t *user;
} of_t;

static double model(const of_t *f, const double *p, double t)
{
    double y = p[0]; int k = 1;
    for (int j = 0; j < f->n[0]; j++) y += p[k++] * pow(t, j + 1);
    for (int j = 0; j < f->n[1]; j++, k += 3) y += p[k] * sin(p[k + 1] * t + p[k + 2]);
    for (int j = 0; j < f->n[2]; j++, k += 4) y += p[k] * exp(-p[k + 1] * t) * sin(p[k + 2] * t + p[k + 3]);
    for (int j = 0; j < f->n[3]; j++, k += 3) { double z = (t - p[k + 1]) / p[k + 2]; y += p[k] * exp(-z * z / 2); }
    for (int j = 0; j < f->n[4]; j++, k += 3) { double z = (t - p[k + 1]) / p[k + 2]; y += p[k] / (1 + z * z); }
    for (int j = 0; j < f->n[5]; j++, k += 3) y += p[k] / (1 + exp(-(t - p[k + 1]) / p[k + 2]));
    return y;
}
API void *optFun_createVibration(int32_t n1, int32_t n2, int32_t n3, int32_t n4, int32_t n5, int32_t n6)
{
    of_t *f = calloc(1, sizeof *f);
    int32_t n[6] = {n1, n2, n3, n4, n5, n6};
    f->np = 1;
    for (int i = 0; i < 6; i++) { f->n[i] = n[i] > 0 ? n[i] : 0; f->np += f->n[i] * NP[i]; }
    f->p = calloc(f->np, sizeof(double)); f->lo = calloc(f->np, sizeof(double)); f->hi = calloc(f->np, sizeof(double)); f->user = calloc(f->np, 1);
    for (int i = 0; i < f->np; i++) { f->lo[i] = -1; f->hi[i] = 1; }
    int k = 1 + f->n[0];   /* sensible non-zero widths / frequencies */
    for (int j = 0; j < f->n[1]; j++, k += 3) f->p[k + 1] = 1;
    for (int j = 0; j < f->n[2]; j++, k += 4) f->p[k + 2] = 1;
    for (int j = 0; j < f->n[3] + f->n[4] + f->n[5]; j++, k += 3) f->p[k + 2] = 1;
    return f;
}
static int off(const of_t *f) { return f->isConst ? 1 : 0; }
API int32_t optFun_getVarSize(void *h) { of_t *f = h; return f->np - off(f); }
API void optFun_setConstFlag(void *h, uint8_t flag) { ((of_t *)h)->isConst = flag != 0; }
API void optFun_setVar(void *h, double *v) { of_t *f = h; memcpy(f->p + off(f), v, sizeof(double) * (f->np - off(f))); }
API int32_t optFun_setAllParam(void *h, double *v, int32_t n)
{
    of_t *f = h; int m = n < f->np ? n : f->np;
    memcpy(f->p, v, sizeof(double) * (m > 0 ? m : 0));
    return m;
}
API int32_t optFun_getAllParam(void *h, double *v, int32_t n)
{
    of_t *f = h;
    if (n >= f->np) memcpy(v, f->p, sizeof(double) * f->np);
    return f->np;
}
API void optFun_setData(void *h, double *d, int32_t rows, int32_t cols)
{
    of_t *f = h;
    free(f->data); f->data = malloc(sizeof(double) * (size_t)rows * cols + 1);
    memcpy(f->data, d, sizeof(double) * (size_t)rows * cols);
    f->rows = rows; f->cols = cols;
}
API double optFun_calcError(void *h)
{
    of_t *f = h; double s = 0;
    for (int i = 0; i < f->rows; i++) {
        const double *r = f->data + (size_t)i * f->cols;
        double e = model(f, f->p, r[0]) - r[1];
        s += (f->cols > 2 ? r[2] : 1) * e * e;
    }
    return s;
}
API void optFun_calcExpress(void *h, double *t, int32_t n, double *y) { for (int i = 0; i < n; i++) y[i] = model(h, ((of_t *)h)->p, t[i]); }
API void optFun_calcFirstDiff(void *h, double *t, int32_t n, double *y)
{
    for (int i = 0; i < n; i++) {
        double e = 1e-5 * (1 + fabs(t[i]));
        y[i] = (model(h, ((of_t *)h)->p, t[i] + e) - model(h, ((of_t *)h)->p, t[i] - e)) / (2 * e);
    }
}
API void optFun_calcSecondDiff(void *h, double *t, int32_t n, double *y)
{
    for (int i = 0; i < n; i++) {
        double e = 1e-4 * (1 + fabs(t[i])), *p = ((of_t *)h)->p;
        y[i] = (model(h, p, t[i] + e) - 2 * model(h, p, t[i]) + model(h, p, t[i] - e)) / (e * e);
    }
}
API void optFun_setRange(void *h, double mn, double mx)
{
    of_t *f = h;
    for (int i = 0; i < f->np; i++) { f->lo[i] = mn; f->hi[i] = mx; }
}
API void optFun_getRangeVar(void *h, double *mn, double *mx)
{
    of_t *f = h; int o = off(f);
    memcpy(mn, f->lo + o, sizeof(double) * (f->np - o)); memcpy(mx, f->hi + o, sizeof(double) * (f->np - o));
}
/* index of the centre of the idx-th (1-based) peak of family tp (0 c, 1 u, 2 s) */
static int centre(const of_t *f, int tp, int idx)
{
    int k = 1 + f->n[0] + 3 * f->n[1] + 4 * f->n[2];
    for (int q = 0; q < tp; q++) k += 3 * f->n[3 + q];
    return idx >= 1 && idx <= f->n[3 + tp] ? k + 3 * (idx - 1) + 1 : -1;
}
API void optFun_setOptVarRange(void *h, double *mn, double *mx, int32_t *idx, int32_t num, uint8_t tp)
{
    of_t *f = h;
    for (int i = 0; i < num; i++) {
        int k = tp <= 2 ? centre(f, tp, idx[i]) : -1;
        if (k >= 0) { f->lo[k] = mn[i]; f->hi[k] = mx[i]; f->p[k] = 0.5 * (mn[i] + mx[i]); f->user[k] = 1; }
    }
}
/* ranges and start values from the data; centre ranges the user set are kept */
API void optFun_autoRange(void *h)
{
    of_t *f = h;
    if (f->rows < 1) return;
    double t0 = HUGE_VAL, t1 = -HUGE_VAL, x0 = HUGE_VAL, x1 = -HUGE_VAL, xm = 0;
    for (int i = 0; i < f->rows; i++) {
        double t = f->data[(size_t)i * f->cols], x = f->data[(size_t)i * f->cols + 1];
        t0 = fmin(t0, t); t1 = fmax(t1, t); x0 = fmin(x0, x); x1 = fmax(x1, x); xm += x / f->rows;
    }
    double T = t1 > t0 ? t1 - t0 : 1, X = x1 > x0 ? x1 - x0 : 1, tm = fmax(fabs(t0), fabs(t1)), W = M_PI * f->rows / T, dt = T / (f->rows > 1 ? f->rows - 1 : 1);
    int k = 0;
#define R(a, b, v) do { if (!f->user[k]) { f->lo[k] = (a); f->hi[k] = (b); f->p[k] = (v); } k++; } while (0)
    if (!f->isConst) R(x0 - X, x1 + X, xm); else k++;
    for (int j = 0; j < f->n[0]; j++) { double c = 2 * X / pow(tm > 0 ? tm : 1, j + 1); R(-c, c, 0); }
    for (int j = 0; j < f->n[1]; j++) { R(-X, X, X / 4); R(0, W, W * (j + 1) / (f->n[1] + 1)); R(-M_PI, M_PI, 0); }
    for (int j = 0; j < f->n[2]; j++) { R(-2 * X, 2 * X, X / 4); R(-5 / T, 10 / T, 1 / T); R(0, W, W * (j + 1) / (f->n[2] + 1)); R(-M_PI, M_PI, 0); }
    for (int q = 0; q < 3; q++)
        for (int j = 0; j < f->n[3 + q]; j++) {
            R(-2 * X, 2 * X, X / 2);
            R(t0, t1, t0 + T * (j + 1) / (f->n[3 + q] + 1));
            R(dt, T, T / (2 * (f->n[3 + q] + 1)));
        }
#undef R
}
API void optFun_getInitOptVar(void *h, double *v) { of_t *f = h; memcpy(v, f->p + off(f), sizeof(double) * (f->np - off(f))); }

/* text: 0 symbols, 1 numbers */
static int text(of_t *f, int num, char *out, int32_t size)
{
    static const char *fam[6] = {"", "A_{%d}\\sin(\\omega_{%d}t+\\varphi_{%d})", "A'_{%d}e^{-\\beta_{%d}t}\\sin(\\omega'_{%d}t+\\varphi'_{%d})",
        "h_{%d}e^{-\\frac{(t-c_{%d})^2}{2\\sigma_{%d}^2}}", "\\frac{h'_{%d}}{1+(\\frac{t-u_{%d}}{\\gamma_{%d}})^2}", "\\frac{h''_{%d}}{1+e^{-\\frac{t-s_{%d}}{\\tau_{%d}}}}"};
    size_t cap = 256 + 160 * (size_t)f->np, len = 0; char *s = malloc(cap);
    const double *p = f->p; int k = 1;
#define AP(...) (len += (size_t)snprintf(s + len, cap - len, __VA_ARGS__))
    AP("x(t)=");
    if (num) AP("%.10g", p[0]); else AP("a_0");
    for (int j = 0; j < f->n[0]; j++, k++) { if (num) AP("%+.10gt^{%d}", p[k], j + 1); else AP("+p_{%d}t^{%d}", j + 1, j + 1); }
    for (int q = 1; q < 6; q++)
        for (int j = 0; j < f->n[q]; j++, k += NP[q]) {
            if (!num) { AP("+"); AP(fam[q], j + 1, j + 1, j + 1, j + 1); continue; }
            const double *a = p + k;
            switch (q) {
            case 1: AP("%+.10g\\sin(%.10gt%+.10g)", a[0], a[1], a[2]); break;
            case 2: AP("%+.10ge^{%.10gt}\\sin(%.10gt%+.10g)", a[0], -a[1], a[2], a[3]); break;
            case 3: AP("%+.10ge^{-\\frac{(t%+.10g)^2}{%.10g}}", a[0], -a[1], 2 * a[2] * a[2]); break;
            case 4: AP("%+.10g\\frac{1}{1+(\\frac{t%+.10g}{%.10g})^2}", a[0], -a[1], a[2]); break;
            default: AP("%+.10g\\frac{1}{1+e^{-\\frac{t%+.10g}{%.10g}}}", a[0], -a[1], a[2]); break;
            }
        }
    AP("|");
#undef AP
    int need = (int)len + 1;
    if (out && size > 0) { strncpy(out, s, (size_t)size - 1); out[size - 1] = 0; }
    free(s);
    return need;
}
API int32_t optFun_getLatexInfo(void *h, char *out, int32_t n) { return text(h, 0, out, n); }
API int32_t optFun_getCurrentInfo(void *h, char *out, int32_t n) { return text(h, 0, out, n); }
API int32_t optFun_getResult(void *h, char *out, int32_t n) { return text(h, 1, out, n); }
