/* Stand-in for the maker's native MathLib.dll: probability distributions (pdf_*), fitting them to
   data (pdfManger_*), kernel density estimates (pdfManger_KDE*) and the smooth line through points
   (api_SmoothLine_*), as ModuleFun4.vb declares them. Densities and distribution functions come from
   GSL; fitting minimises the squared distance to the empirical CDF with GSL's simplex minimiser. */
#include "fun3.h"
#include <pthread.h>
#include <gsl/gsl_errno.h>
#include <gsl/gsl_randist.h>
#include <gsl/gsl_cdf.h>
#include <gsl/gsl_multimin.h>


/* ---- distributions ---- */
typedef struct { const char *name, *latex; int np; unsigned pos; } dist_t; /* pos: bit k = param k > 0 */
static const dist_t D[] = {
 {"Normal", "f(x)=\\frac{1}{\\sigma\\sqrt{2\\pi}}e^{-\\frac{(x-\\mu)^2}{2\\sigma^2}}", 2, 2},
 {"LogNormal", "f(x)=\\frac{1}{x\\sigma\\sqrt{2\\pi}}e^{-\\frac{(\\ln x-\\mu)^2}{2\\sigma^2}}", 2, 2},
 {"Exponential", "f(x)=\\frac{1}{\\mu}e^{-x/\\mu},\\ x\\ge0", 1, 1},
 {"Gamma", "f(x)=\\frac{x^{a-1}e^{-x/b}}{\\Gamma(a)b^a}", 2, 3},
 {"Weibull", "f(x)=\\frac{b}{a}\\left(\\frac{x}{a}\\right)^{b-1}e^{-(x/a)^b}", 2, 3},
 {"Beta", "f(x)=\\frac{x^{a-1}(1-x)^{b-1}}{B(a,b)}", 2, 3},
 {"Uniform", "f(x)=\\frac{1}{b-a},\\ a\\le x\\le b", 2, 0},
 {"Cauchy", "f(x)=\\frac{1}{\\pi\\gamma\\left[1+\\left(\\frac{x-x_0}{\\gamma}\\right)^2\\right]}", 2, 2},
 {"Logistic", "f(x)=\\frac{e^{-(x-\\mu)/s}}{s\\left(1+e^{-(x-\\mu)/s}\\right)^2}", 2, 2},
 {"Laplace", "f(x)=\\frac{1}{2b}e^{-\\frac{|x-\\mu|}{b}}", 2, 2},
 {"Rayleigh", "f(x)=\\frac{x}{\\sigma^2}e^{-\\frac{x^2}{2\\sigma^2}}", 1, 1},
 {"Gumbel", "f(x)=\\frac{1}{\\beta}e^{-(z+e^{-z})},\\ z=\\frac{x-\\mu}{\\beta}", 2, 2},
 {"Pareto", "f(x)=\\frac{a\\,b^a}{x^{a+1}},\\ x\\ge b", 2, 3},
 {"ChiSquared", "f(x)=\\frac{x^{k/2-1}e^{-x/2}}{2^{k/2}\\Gamma(k/2)}", 1, 1},
 {"StudentT", "f(x)=\\frac{\\Gamma(\\frac{\\nu+1}{2})}{s\\sqrt{\\nu\\pi}\\Gamma(\\frac{\\nu}{2})}\\left(1+\\frac{z^2}{\\nu}\\right)^{-\\frac{\\nu+1}{2}},\\ z=\\frac{x-\\mu}{s}", 3, 6},
 {"F", "f(x)=\\frac{\\sqrt{\\frac{(d_1x)^{d_1}d_2^{d_2}}{(d_1x+d_2)^{d_1+d_2}}}}{xB(\\frac{d_1}{2},\\frac{d_2}{2})}", 2, 3},
};
#define ND ((int)(sizeof D / sizeof D[0]))
typedef struct { int type; double p[3]; double err; } pdf_t;

static double pdf1(const pdf_t *f, double x, int cdf)
{
  const double *p = f->p; double z;
  for (int k = 0; k < D[f->type].np; k++) if (((D[f->type].pos >> k) & 1) && !(p[k] > 0)) return NAN;
  switch (f->type) {
  case 0: return cdf ? gsl_cdf_gaussian_P(x - p[0], p[1]) : gsl_ran_gaussian_pdf(x - p[0], p[1]);
  case 1: if (x <= 0) return 0; return cdf ? gsl_cdf_lognormal_P(x, p[0], p[1]) : gsl_ran_lognormal_pdf(x, p[0], p[1]);
  case 2: if (x < 0) return 0; return cdf ? gsl_cdf_exponential_P(x, p[0]) : gsl_ran_exponential_pdf(x, p[0]);
  case 3: if (x < 0) return 0; return cdf ? gsl_cdf_gamma_P(x, p[0], p[1]) : gsl_ran_gamma_pdf(x, p[0], p[1]);
  case 4: if (x < 0) return 0; return cdf ? gsl_cdf_weibull_P(x, p[0], p[1]) : gsl_ran_weibull_pdf(x, p[0], p[1]);
  case 5: if (x <= 0) return 0; if (x >= 1) return cdf ? 1 : 0;
          return cdf ? gsl_cdf_beta_P(x, p[0], p[1]) : gsl_ran_beta_pdf(x, p[0], p[1]);
  case 6: if (!(p[1] > p[0])) return NAN; if (!cdf) return gsl_ran_flat_pdf(x, p[0], p[1]);
          return x <= p[0] ? 0 : x >= p[1] ? 1 : (x - p[0]) / (p[1] - p[0]);
  case 7: return cdf ? gsl_cdf_cauchy_P(x - p[0], p[1]) : gsl_ran_cauchy_pdf(x - p[0], p[1]);
  case 8: return cdf ? gsl_cdf_logistic_P(x - p[0], p[1]) : gsl_ran_logistic_pdf(x - p[0], p[1]);
  case 9: return cdf ? gsl_cdf_laplace_P(x - p[0], p[1]) : gsl_ran_laplace_pdf(x - p[0], p[1]);
  case 10: if (x < 0) return 0; return cdf ? gsl_cdf_rayleigh_P(x, p[0]) : gsl_ran_rayleigh_pdf(x, p[0]);
  case 11: z = (x - p[0]) / p[1]; return cdf ? exp(-exp(-z)) : exp(-(z + exp(-z))) / p[1];
  case 12: if (x < p[1]) return 0; return cdf ? gsl_cdf_pareto_P(x, p[0], p[1]) : gsl_ran_pareto_pdf(x, p[0], p[1]);
  case 13: if (x < 0) return 0; return cdf ? gsl_cdf_chisq_P(x, p[0]) : gsl_ran_chisq_pdf(x, p[0]);
  case 14: z = (x - p[0]) / p[1]; return cdf ? gsl_cdf_tdist_P(z, p[2]) : gsl_ran_tdist_pdf(z, p[2]) / p[1];
  case 15: if (x < 0) return 0; return cdf ? gsl_cdf_fdist_P(x, p[0], p[1]) : gsl_ran_fdist_pdf(x, p[0], p[1]);
  }
  return NAN;
}

static pdf_t *pdf_new(int type)
{
  if (type < 0 || type >= ND) return NULL;
  gsl_set_error_handler_off();
  pdf_t *f = NEW3(pdf_t, NULL);
  f->type = type; f->err = 1e300;
  f->p[0] = type == 6 ? 0 : 1; f->p[1] = 1; f->p[2] = 5;
  if (type == 0 || type >= 7) f->p[0] = (type == 12 || type == 13 || type == 15 || type == 10) ? 1 : 0;
  if (type == 15) f->p[0] = 5, f->p[1] = 5;
  return f;
}

API int32_t pdf_getAllPDFFun(int32_t *outType, int32_t n)
{ for (int i = 0; outType && i < n && i < ND; i++) outType[i] = i; return ND; }
API void *pdf_initPDFFun(int32_t t) { return pdf_new(t); }
API void *pdf_initPDFFunByName(const char *name)
{ for (int i = 0; name && i < ND; i++) if (!strcasecmp(name, D[i].name)) return pdf_new(i); return NULL; }
API int32_t pdf_getType(pdf_t *f) { return f ? f->type : -1; }
API void *pdf_clone(pdf_t *f) { pdf_t *g = pdf_new(f ? f->type : -1); if (g) *g = *f; return g; }
API const char *pdf_getName(pdf_t *f) { return f ? D[f->type].name : ""; }
API const char *pdf_getLatexExpress(pdf_t *f) { return f ? D[f->type].latex : ""; }
API int32_t pdf_getParam(pdf_t *f, double *p, int32_t n)
{ int np = D[f->type].np; for (int i = 0; p && i < n && i < np; i++) p[i] = f->p[i]; return np; }
API uint8_t pdf_setParam(pdf_t *f, const double *p, int32_t n)
{ if (n != D[f->type].np) return 0; for (int i = 0; i < n; i++) f->p[i] = p[i]; f->err = 1e300; return 1; }
API void pdf_calcPDF(pdf_t *f, const double *x, double *y, int32_t n) { for (int i = 0; i < n; i++) y[i] = pdf1(f, x[i], 0); }
API void pdf_calcCDF(pdf_t *f, const double *x, double *y, int32_t n) { for (int i = 0; i < n; i++) y[i] = pdf1(f, x[i], 1); }
API double pdf_getError(pdf_t *f) { return f ? f->err : 1e300; }

/* ---- fitting the distributions to data ---- */
typedef struct {
  int n, process, num; volatile int run, stop;
  double *x, *cdf, *pdf;                   /* sorted sample, empirical CDF and density */
  pdf_t **all; double *er; pthread_mutex_t mx;
} mgr_t;
static void mgr_fin(mgr_t *m) { free(m->x); free(m->cdf); free(m->pdf); free(m->all); free(m->er); }
API void *pdfManger_create(void) { mgr_t *m = NEW3(mgr_t, mgr_fin); pthread_mutex_init(&m->mx, NULL); return m; }

typedef struct { double x, w; } xw_t;
static int cmpxw(const void *a, const void *b) { return cmp3(a, b); }
static void mgr_set(mgr_t *m, xw_t *d, int n)
{
  qsort(d, n, sizeof *d, cmpxw);
  double sw = 0, c = 0; for (int i = 0; i < n; i++) sw += d[i].w;
  free(m->x); free(m->cdf); free(m->pdf);
  m->x = malloc(sizeof(double) * n); m->cdf = malloc(sizeof(double) * n); m->pdf = malloc(sizeof(double) * n); m->n = n;
  for (int i = 0; i < n; i++) { m->x[i] = d[i].x; m->cdf[i] = sw > 0 ? (c + d[i].w / 2) / sw : 0; c += d[i].w; }
  int k = (int)sqrt(n); if (k < 1) k = 1;          /* density: slope of the CDF over a window */
  for (int i = 0; i < n; i++) {
    int a = i - k < 0 ? 0 : i - k, b = i + k >= n ? n - 1 : i + k;
    double dx = m->x[b] - m->x[a];
    m->pdf[i] = dx > 0 ? (m->cdf[b] - m->cdf[a]) / dx : 0;
  }
}
API void pdfManger_setData(mgr_t *m, const double *d, int32_t n)
{ xw_t *t = malloc(sizeof *t * (n > 0 ? n : 1)); for (int i = 0; i < n; i++) t[i].x = d[i], t[i].w = 1; mgr_set(m, t, n); free(t); }
API uint8_t pdfManger_setXYData(mgr_t *m, const double *d, int32_t rows)
{
  xw_t *t = malloc(sizeof *t * (rows > 0 ? rows : 1));
  for (int i = 0; i < rows; i++) { t[i].x = d[2 * i]; t[i].w = d[2 * i + 1]; if (t[i].w < 0) { free(t); return 0; } }
  mgr_set(m, t, rows); free(t); return 1;
}
API void pdfManger_getSrcData(mgr_t *m, double *d) { if (m->n) memcpy(d, m->x, sizeof(double) * m->n); }
API void pdfManger_getCDFData(mgr_t *m, double *d) { if (m->n) memcpy(d, m->cdf, sizeof(double) * m->n); }
API void pdfManger_getPDFData(mgr_t *m, double *d) { if (m->n) memcpy(d, m->pdf, sizeof(double) * m->n); }
API int32_t pdfManger_getProcess(mgr_t *m) { return m->process; }
API int32_t pdfManger_getDataSize(mgr_t *m) { return m->n; }
API uint8_t pdfManger_isRun(mgr_t *m) { return m->run != 0; }
API void pdfManger_stop(mgr_t *m) { m->stop = 1; }

typedef struct { mgr_t *m; pdf_t *f; } fitctx_t;
static void unpack(const pdf_t *f, const gsl_vector *v, double *p)
{ for (int k = 0; k < D[f->type].np; k++) p[k] = ((D[f->type].pos >> k) & 1) ? exp(gsl_vector_get(v, k)) : gsl_vector_get(v, k); }
static double cdf_err(const pdf_t *f, const mgr_t *m)
{
  double s = 0;
  for (int i = 0; i < m->n; i++) { double d = pdf1(f, m->x[i], 1) - m->cdf[i]; if (!isfinite(d)) return 1e300; s += d * d; }
  return m->n ? s / m->n : 1e300;
}
static double fit_fn(const gsl_vector *v, void *c)
{ fitctx_t *q = c; pdf_t t = *q->f; unpack(&t, v, t.p); return cdf_err(&t, q->m); }
static void guess(pdf_t *f, const mgr_t *m)
{
  double mu = 0, v = 0, lm = 0, lv = 0; int n = m->n, pos = m->x[0] > 0;
  for (int i = 0; i < n; i++) mu += m->x[i] / n;
  for (int i = 0; i < n; i++) v += (m->x[i] - mu) * (m->x[i] - mu) / (n > 1 ? n - 1 : 1);
  double s = sqrt(v) > 0 ? sqrt(v) : 1, *p = f->p;
  if (pos) { for (int i = 0; i < n; i++) lm += log(m->x[i]) / n; for (int i = 0; i < n; i++) lv += pow(log(m->x[i]) - lm, 2) / n; }
  double am = fabs(mu) > 0 ? fabs(mu) : 1;
  switch (f->type) {
  case 0: case 7: case 8: case 9: case 11: p[0] = mu; p[1] = s; break;
  case 1: p[0] = lm; p[1] = lv > 0 ? sqrt(lv) : 1; break;
  case 2: p[0] = am; break;
  case 3: p[0] = am * am / (s * s); p[1] = s * s / am; break;
  case 4: p[0] = am; p[1] = 1.5; break;
  case 5: { double t = mu * (1 - mu) / (s * s) - 1; p[0] = fabs(mu * t) + .1; p[1] = fabs((1 - mu) * t) + .1; } break;
  case 6: p[0] = m->x[0]; p[1] = m->x[n - 1] > m->x[0] ? m->x[n - 1] : m->x[0] + 1; break;
  case 10: p[0] = am * sqrt(2 / M_PI); break;
  case 12: p[0] = 2; p[1] = m->x[0] > 0 ? m->x[0] : 1; break;
  case 13: p[0] = am; break;
  case 14: p[0] = mu; p[1] = s; p[2] = 5; break;
  case 15: p[0] = 5; p[1] = 5; break;
  }
}
static void fit_one(mgr_t *m, pdf_t *f, int iter, double limit)
{
  int np = D[f->type].np; fitctx_t q = { m, f };
  guess(f, m);
  gsl_vector *v = gsl_vector_alloc(np), *st = gsl_vector_alloc(np);
  for (int k = 0; k < np; k++) {
    int lg = (D[f->type].pos >> k) & 1;
    gsl_vector_set(v, k, lg ? log(f->p[k] > 0 ? f->p[k] : 1) : f->p[k]);
    gsl_vector_set(st, k, lg ? 0.5 : 0.5 * (fabs(f->p[k]) + (m->x[m->n - 1] - m->x[0]) / 4 + 1e-9));
  }
  gsl_multimin_function fn = { fit_fn, np, &q };
  gsl_multimin_fminimizer *s = gsl_multimin_fminimizer_alloc(gsl_multimin_fminimizer_nmsimplex2, np);
  gsl_multimin_fminimizer_set(s, &fn, v, st);
  for (int it = 0; it < iter && !m->stop; it++) {
    if (gsl_multimin_fminimizer_iterate(s)) break;
    if (s->fval < limit || gsl_multimin_test_size(gsl_multimin_fminimizer_size(s), 1e-10) == GSL_SUCCESS) break;
  }
  double e0 = cdf_err(f, m), p[3];
  unpack(f, s->x, p);
  if (s->fval <= e0) { memcpy(f->p, p, sizeof(double) * np); f->err = s->fval; } else f->err = e0;
  gsl_multimin_fminimizer_free(s); gsl_vector_free(v); gsl_vector_free(st);
}
API void pdfManger_optimizer(mgr_t *m, uint64_t *all, int32_t num, const uint8_t *solver, int32_t solverNum,
                             int32_t nbird, int32_t iter, int32_t threads, double limit)
{
  if (m->n < 2 || num < 1) return;
  m->run = 1; m->stop = 0; m->process = 0;
  pthread_mutex_lock(&m->mx);
  free(m->all); free(m->er);
  m->all = malloc(sizeof(pdf_t *) * num); m->er = malloc(sizeof(double) * num); m->num = num;
  for (int i = 0; i < num; i++) { m->all[i] = (pdf_t *)(uintptr_t)all[i]; m->er[i] = m->all[i] ? m->all[i]->err : 1e300; }
  pthread_mutex_unlock(&m->mx);
  if (iter < 1) iter = 200;
  for (int i = 0; i < num && !m->stop; i++) {
    if (m->all[i]) fit_one(m, m->all[i], iter, limit);
    pthread_mutex_lock(&m->mx); m->er[i] = m->all[i] ? m->all[i]->err : 1e300; pthread_mutex_unlock(&m->mx);
    m->process = (int)(1000.0 * (i + 1) / num);
  }
  m->run = 0;
}
API void pdfManger_getSortPDF(mgr_t *m, uint64_t *outPtr, double *outEr)
{
  pthread_mutex_lock(&m->mx);
  int n = m->num, *ix = malloc(sizeof(int) * (n > 0 ? n : 1));
  for (int i = 0; i < n; i++) ix[i] = i;
  for (int i = 1; i < n; i++) for (int j = i; j > 0 && m->er[ix[j]] < m->er[ix[j - 1]]; j--) { int t = ix[j]; ix[j] = ix[j - 1]; ix[j - 1] = t; }
  for (int i = 0; i < n; i++) { outPtr[i] = (uint64_t)(uintptr_t)m->all[ix[i]]; outEr[i] = m->er[ix[i]]; }
  free(ix); pthread_mutex_unlock(&m->mx);
}

/* ---- kernel density estimate: the sample x_i given with the error calls are the kernel centres;
   they are its parameters. An estimator made by its kernel type (not Auto) holds three centres,
   at 0 until kdesetparam gives them. ---- */
typedef struct { int type, n, byW; double w, r, *c; char *expr; } kde_t;
static void kde_fin(kde_t *k) { free(k->c); free(k->expr); }
API void *pdfManger_createKDEFun(uint8_t tp)
{
  if (tp > 7 && tp != 100) return NULL;
  kde_t *k = NEW3(kde_t, kde_fin); k->type = tp ? tp : 1;
  if (tp) { k->n = 3; k->c = calloc(3, sizeof(double)); }
  return k;
}
static double kde_h(const kde_t *k)   /* the width set, the data range over the ratio set, else Silverman's rule */
{
  if (k->byW) return k->w;
  double mu = 0, v = 0, lo = INFINITY, hi = -INFINITY;
  for (int i = 0; i < k->n; i++) { mu += k->c[i] / k->n; if (k->c[i] < lo) lo = k->c[i]; if (k->c[i] > hi) hi = k->c[i]; }
  if (k->r > 0 && hi > lo) return (hi - lo) / k->r;
  for (int i = 0; i < k->n; i++) v += (k->c[i] - mu) * (k->c[i] - mu) / (k->n > 1 ? k->n - 1 : 1);
  double h = 1.06 * sqrt(v) * pow(k->n, -0.2); return h > 0 ? h : 1;
}
static double kern(int t, double u, int cdf)   /* kernel K(u) and its integral */
{
  double a = fabs(u);
  switch (t) {
  case 2: if (a > 1) return cdf ? (u > 0) : 0; return cdf ? 0.5 + 0.5 * sin(M_PI * u / 2) : M_PI / 4 * cos(M_PI * u / 2);
  case 3: return cdf ? 1 / (1 + exp(-u)) : 1 / (exp(u) + 2 + exp(-u));
  case 4: case 100: if (a > 1) return cdf ? (u > 0) : 0; return cdf ? 0.5 + 0.75 * (u - u * u * u / 3) : 0.75 * (1 - u * u);
  case 5: if (a > 1) return cdf ? (u > 0) : 0; return cdf ? (u < 0 ? 0.5 * (1 + u) * (1 + u) : 1 - 0.5 * (1 - u) * (1 - u)) : 1 - a;
  case 6: if (a > 1) return cdf ? (u > 0) : 0; return cdf ? 0.5 * (1 + u + sin(M_PI * u) / M_PI) : 0.5 * (1 + cos(M_PI * u));
  case 7: if (a > 1) return cdf ? (u > 0) : 0; return cdf ? 0.5 * (1 + u) : 0.5;
  default: return cdf ? gsl_cdf_ugaussian_P(u) : gsl_ran_ugaussian_pdf(u);
  }
}
static void kde_calc(const kde_t *k, const double *x, double *y, int n, int cdf)
{
  double h = kde_h(k);
  for (int i = 0; i < n; i++) {
    double s = 0; for (int j = 0; j < k->n; j++) s += kern(k->type, (x[i] - k->c[j]) / h, cdf);
    y[i] = k->n ? (cdf ? s / k->n : s / (k->n * h)) : 0;
  }
}
API void pdfManger_KDECalcPDF(kde_t *k, const double *x, double *y, int32_t n) { kde_calc(k, x, y, n, 0); }
API void pdfManger_KDECalcCDF(kde_t *k, const double *x, double *y, int32_t n) { kde_calc(k, x, y, n, 1); }
static double kde_err(kde_t *k, const double *x, const double *v, int n, int cdf)
{
  free(k->c); k->c = dup3(x, n); k->n = n;
  double *y = malloc(sizeof(double) * (n > 0 ? n : 1)), s = 0;
  kde_calc(k, x, y, n, cdf); for (int i = 0; i < n; i++) s += (y[i] - v[i]) * (y[i] - v[i]);
  free(y); return s;
}
API double pdfManger_KDECalcPDFSumError(kde_t *k, const double *x, const double *p, int32_t n) { return kde_err(k, x, p, n, 0); }
API double pdfManger_KDECalcCDFSumError(kde_t *k, const double *x, const double *c, int32_t n) { return kde_err(k, x, c, n, 1); }
API void pdfManger_KDESetWidth(kde_t *k, double w) { if (w > 0) { k->w = w; k->byW = 1; } }
API void pdfManger_KDESetWidthByR(kde_t *k, double r) { if (r > 0) { k->r = r; k->byW = 0; } }
API void pdfManger_KDESetParam(kde_t *k, const double *p) { if (k->n) memcpy(k->c, p, sizeof(double) * k->n); }
API int32_t pdfManger_KDEGetParamSize(kde_t *k) { return k->n; }
API const char *pdfManger_KDEGetFunExpress(kde_t *k)
{
  static const char *K[] = { "", "\\frac{1}{\\sqrt{2\\pi}}e^{-u^2/2}", "\\frac{\\pi}{4}\\cos\\frac{\\pi u}{2},\\ |u|\\le1",
    "\\frac{1}{e^{u}+2+e^{-u}}", "\\frac{3}{4}(1-u^2),\\ |u|\\le1", "1-|u|,\\ |u|\\le1",
    "\\frac{1}{2}(1+\\cos\\pi u),\\ |u|\\le1", "\\frac{1}{2},\\ |u|\\le1" };
  char b[512];
  snprintf(b, sizeof b, "\\hat{f}(x)=\\frac{1}{nh}\\sum_{i=1}^{n}K\\left(\\frac{x-x_i}{h}\\right),\\ K(u)=%s,\\ n=%d,\\ h=%g",
           K[k->type == 100 ? 4 : k->type], k->n, k->n ? kde_h(k) : (k->byW ? k->w : 0));
  return keep3(&k->expr, b);
}

/* ---- smooth line: Catmull-Rom spline through the points, sampled every dist along its length ---- */
typedef struct { int n, dim; double *r; } sline_t;
static void sline_fin(sline_t *s) { free(s->r); }
API void *api_SmoothLine_Create(const double *d, int32_t len, int32_t dim, double dist)
{
  sline_t *s = NEW3(sline_t, sline_fin);
  if (len < 1 || dim < 1) return s;
  s->dim = dim;
  if (!(dist > 0)) dist = 1;
  int cap = 64, sub = 64; double acc = 0, *prev = malloc(sizeof(double) * dim), *q = malloc(sizeof(double) * dim);
  s->r = malloc(sizeof(double) * cap * dim);
  memcpy(s->r, d, sizeof(double) * dim); s->n = 1; memcpy(prev, d, sizeof(double) * dim);
  for (int i = 0; i + 1 < len; i++) {
    const double *p0 = d + dim * (i ? i - 1 : 0), *p1 = d + dim * i, *p2 = d + dim * (i + 1), *p3 = d + dim * (i + 2 < len ? i + 2 : i + 1);
    for (int j = 1; j <= sub; j++) {
      double t = (double)j / sub, t2 = t * t, t3 = t2 * t, l = 0;
      for (int k = 0; k < dim; k++) {
        q[k] = 0.5 * (2 * p1[k] + (p2[k] - p0[k]) * t + (2 * p0[k] - 5 * p1[k] + 4 * p2[k] - p3[k]) * t2 + (3 * p1[k] - p0[k] - 3 * p2[k] + p3[k]) * t3);
        l += (q[k] - prev[k]) * (q[k] - prev[k]);
      }
      acc += sqrt(l); memcpy(prev, q, sizeof(double) * dim);
      if (acc >= dist || (i + 2 == len && j == sub)) {
        if (s->n == cap) { cap *= 2; s->r = realloc(s->r, sizeof(double) * cap * dim); }
        memcpy(s->r + dim * s->n++, q, sizeof(double) * dim); acc = 0;
      }
    }
  }
  free(prev); free(q); return s;
}
API int32_t api_SmoothLine_GetRes(sline_t *s, double *d, int32_t len)
{
  if (!s || !s->r) return 0;
  if (len > 0) memcpy(d, s->r, sizeof(double) * (len < s->n ? len : s->n) * s->dim);
  return s->n;
}
