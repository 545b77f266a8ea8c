/* Stand-in for the maker's native MathLib.dll: support vector machines (svm_*) of SVMModule.vb.
   Training and prediction are handed on to libsvm (Debian's libsvm-dev): a two-class C-SVC on the
   samples given, labels y of sign +/-1. Kernels that libsvm has (line, gauss, poly, sigmod) are its
   own; the others named in ClassSVM_c.SetType, and a kernel matrix given by svm_setKernelData, go to
   libsvm as a precomputed kernel. The handle keeps what the program sets and reads back: alpha of
   every sample, b, the weights of the linear kernel; a model read back from a file (setW/setA/setB)
   is rebuilt as a libsvm model for prediction. The score is the share of training samples
   classified right. libsvm has no iteration limit or stop: svm_limit keeps its values and
   svm_stop only keeps a training not yet begun from starting. */
#include "fun3.h"
/* libsvm's own svm_predict has another signature than the program's svm_predict below, which
   this library must export under that name; it is not called here. */
#define svm_predict libsvm_svm_predict_unused
#include <libsvm/svm.h>
#undef svm_predict

typedef struct {
  int type, dim, m, ny, iter, lp; volatile int stop; double o[3], C, b, score, limit;
  double *x, *y, *a, *w, *K;   /* x: m rows of dim; K: a precomputed m x m kernel (svm_setKernelData) */
  struct svm_model *model; struct svm_node *nodes, **rows;   /* the libsvm model and its samples */
} svm_t;
static void svm_drop(svm_t *s)
{
  if (s->model) svm_free_and_destroy_model(&s->model);
  free(s->nodes); free(s->rows); s->nodes = NULL; s->rows = NULL;
}
static void svm_fin(svm_t *s) { svm_drop(s); free(s->x); free(s->y); free(s->a); free(s->w); free(s->K); }
API void *svm_create(void) { svm_t *s = NEW3(svm_t, svm_fin); s->o[0] = s->o[1] = s->o[2] = 1; s->C = 1e6; s->iter = 1000; return s; }
API void svm_setXDim(svm_t *s, int32_t n) { s->dim = n; }
API void svm_setType(svm_t *s, int32_t t) { s->type = t; svm_drop(s); }
API int32_t svm_getType(svm_t *s) { return s->type; }
API void svm_setOther(svm_t *s, const double *v, double C) { memcpy(s->o, v, sizeof s->o); s->C = C; svm_drop(s); }
API void svm_getOther(svm_t *s, double *v) { memcpy(v, s->o, sizeof s->o); }
API void svm_setData(svm_t *s, const double *x, const double *y, int32_t m, int32_t n)
{ svm_drop(s); free(s->x); free(s->y); free(s->K); s->K = NULL; s->x = dup3(x, m * n); s->y = dup3(y, m); s->m = s->ny = m; s->dim = n; }
API void svm_setY(svm_t *s, const double *y, int32_t n) { svm_drop(s); free(s->y); s->y = dup3(y, n); s->ny = n; if (s->m > n) s->m = 0; free(s->K); s->K = NULL; }
API void svm_addX(svm_t *s, const double *x, int32_t n)
{ svm_drop(s); if (s->ny > 0 && s->m >= s->ny) s->m = 0;
  s->dim = n; s->x = realloc(s->x, sizeof(double) * n * (s->m + 1)); memcpy(s->x + (size_t)n * s->m++, x, sizeof(double) * n); }
API void svm_limit(svm_t *s, double sc, int32_t num, int32_t lp) { s->limit = sc; if (num > 0) s->iter = num; s->lp = lp; }
API int32_t svm_setKernelData(svm_t *s, const double *y, int32_t yn, const double *k, int32_t kn)
{
  if (yn != kn || yn < 1) return 0;
  svm_drop(s); free(s->y); free(s->K); s->y = dup3(y, yn); s->K = dup3(k, yn * kn); s->m = s->ny = yn; return 1;
}
/* the kernels that libsvm lacks, computed here and handed on as a precomputed kernel */
static double kf(const svm_t *s, const double *u, const double *v)
{
  double d = 0, q = 0, g = s->o[0], c = s->o[1], p = s->o[2];
  for (int i = 0; i < s->dim; i++) { d += u[i] * v[i]; q += (u[i] - v[i]) * (u[i] - v[i]); }
  double r = sqrt(q);
  switch (s->type) {
  case 1: return exp(-g * q);
  case 2: return pow(g * d + c, p);
  case 3: return exp(-g * r);
  case 4: return tanh(g * d + c);
  case 5: return 1 - q / (q + c);
  case 6: return sqrt(q + c * c);
  case 7: return 1 / sqrt(q + c * c);
  case 8: return r < g ? 2 / M_PI * acos(r / g) - 2 / M_PI * r / g * sqrt(1 - r * r / (g * g)) : 0;
  case 9: return r < g ? 1 - 1.5 * r / g + 0.5 * pow(r / g, 3) : 0;
  case 10: return 1 / (1 + q / (g * g));
  default: return d;
  }
}
static int kernel_of(const svm_t *s)
{
  if (s->K) return PRECOMPUTED;
  switch (s->type) { case 0: return LINEAR; case 1: return RBF; case 2: return POLY; case 4: return SIGMOID; }
  return PRECOMPUTED;
}
static void param_of(const svm_t *s, struct svm_parameter *p)
{
  memset(p, 0, sizeof *p);
  p->svm_type = C_SVC; p->kernel_type = kernel_of(s); p->gamma = s->o[0]; p->coef0 = s->o[1]; p->degree = (int)s->o[2];
  p->cache_size = 100; p->eps = 1e-3; p->C = s->C; p->shrinking = 1;
}
/* the libsvm form of a sample u (precomputed: its kernel values against the m training samples) */
static struct svm_node *row_of(const svm_t *s, const double *u, int serial, struct svm_node *r, int pre)
{
  int n = 0;
  if (pre) {
    r[n].index = 0; r[n++].value = serial;
    for (int j = 0; j < s->m; j++, n++) { r[n].index = j + 1; r[n].value = s->K && serial ? s->K[(serial - 1) * s->m + j] : kf(s, u, s->x + (size_t)j * s->dim); }
  } else
    for (int k = 0; k < s->dim; k++, n++) { r[n].index = k + 1; r[n].value = u[k]; }
  r[n].index = -1;
  return r;
}
static int width_of(const svm_t *s) { return (kernel_of(s) == PRECOMPUTED ? s->m + 1 : s->dim) + 1; }
/* decision value, positive on the side of label +1 */
static double decide(const svm_t *s, const struct svm_node *r)
{
  double d = 0, l = svm_predict_values(s->model, r, &d);
  if (svm_get_nr_class(s->model) < 2) return l;
  return s->model->label[0] > 0 ? d : -d;
}
/* a model read back from the handle's values (b, and w or alpha with the samples) */
static void rebuild(svm_t *s)
{
  int lin = s->type == 0 && s->w && !s->a, l = 0, wd = lin ? s->dim + 1 : width_of(s);
  if (!lin) { if (!s->a || !s->y || !s->x) return; for (int j = 0; j < s->m; j++) l += s->a[j] != 0; }
  else l = 1;
  struct svm_model *M = calloc(1, sizeof *M);
  param_of(s, &M->param); if (lin) M->param.kernel_type = LINEAR;
  M->nr_class = 2; M->l = l; M->free_sv = 1;
  M->SV = malloc(sizeof(struct svm_node *) * (l ? l : 1)); M->sv_coef = malloc(sizeof(double *));
  M->sv_coef[0] = malloc(sizeof(double) * (l ? l : 1)); M->rho = malloc(sizeof(double));
  M->label = malloc(2 * sizeof(int)); M->nSV = malloc(2 * sizeof(int));
  M->label[0] = 1; M->label[1] = -1; M->nSV[0] = l; M->nSV[1] = 0; M->rho[0] = -s->b;
  struct svm_node *blk = malloc(sizeof(struct svm_node) * (size_t)wd * (l ? l : 1));
  if (lin) { M->SV[0] = blk; row_of(s, s->w, 0, blk, 0); M->sv_coef[0][0] = 1; }
  else for (int j = 0, k = 0; j < s->m; j++) if (s->a[j] != 0) {
    struct svm_node *r = blk + (size_t)k * wd;
    M->SV[k] = r; M->sv_coef[0][k++] = s->a[j] * (s->y[j] > 0 ? 1 : -1);
    if (M->param.kernel_type == PRECOMPUTED) { r[0].index = 0; r[0].value = j + 1; r[1].index = -1; }
    else row_of(s, s->x + (size_t)j * s->dim, j + 1, r, 0);
  }
  if (!l) M->SV[0] = blk;
  s->model = M;
}
static void quiet(const char *t) { (void)t; }
API double svm_solve(svm_t *s)
{
  if (s->ny < s->m) s->m = s->ny;
  int m = s->m; s->stop = 0; if (m < 2 || !s->y || (!s->x && !s->K)) return 0;
  svm_drop(s);
  int wd = width_of(s);
  double *lab = malloc(sizeof(double) * m);
  s->nodes = malloc(sizeof(struct svm_node) * (size_t)wd * m); s->rows = malloc(sizeof(struct svm_node *) * m);
  for (int i = 0; i < m; i++) { lab[i] = s->y[i] > 0 ? 1 : -1; s->rows[i] = row_of(s, s->x ? s->x + (size_t)i * s->dim : NULL, i + 1, s->nodes + (size_t)i * wd, kernel_of(s) == PRECOMPUTED); }
  struct svm_problem pb = { m, lab, s->rows };
  struct svm_parameter pa; param_of(s, &pa);
  svm_set_print_string_function(quiet);
  if (svm_check_parameter(&pb, &pa) || s->stop) { free(lab); svm_drop(s); return s->score = 0; }
  s->model = svm_train(&pb, &pa);
  free(lab);
  free(s->a); s->a = calloc(m, sizeof(double));
  int sg = s->model->label[0] > 0 ? 1 : -1;
  if (svm_get_nr_class(s->model) == 2) {
    int *ix = malloc(sizeof(int) * s->model->l);
    svm_get_sv_indices(s->model, ix);
    for (int k = 0; k < s->model->l; k++) s->a[ix[k] - 1] = fabs(s->model->sv_coef[0][k]);
    s->b = -sg * s->model->rho[0]; free(ix);
  } else s->b = s->model->label[0];
  if (s->x && s->dim > 0) {                                /* weights of the linear kernel */
    free(s->w); s->w = calloc(s->dim, sizeof(double));
    for (int j = 0; j < m; j++) for (int k = 0; k < s->dim; k++) s->w[k] += s->a[j] * (s->y[j] > 0 ? 1 : -1) * s->x[j * s->dim + k];
  }
  int ok = 0;
  for (int i = 0; i < m; i++) ok += (decide(s, s->rows[i]) >= 0) == (s->y[i] > 0);
  return s->score = (double)ok / m;
}
API void svm_stop(svm_t *s) { s->stop = 1; }
API double svm_getScore(svm_t *s) { return s->score; }
API double svm_predict(svm_t *s, const double *x, int32_t flag)
{
  if (!s->model) rebuild(s);
  if (!s->model) return 0;
  int pre = s->model->param.kernel_type == PRECOMPUTED;
  if (pre && !s->x) return 0;
  struct svm_node *r = malloc(sizeof(struct svm_node) * (pre ? s->m + 2 : s->dim + 1));
  row_of(s, x, 0, r, pre);
  double f = decide(s, r);
  free(r);
  return flag ? (f >= 0 ? 1 : -1) : f;
}
API void svm_getA(svm_t *s, double *a) { for (int i = 0; i < s->m; i++) a[i] = s->a ? s->a[i] : 0; }
API void svm_getW(svm_t *s, double *w) { for (int i = 0; i < s->dim; i++) w[i] = s->w ? s->w[i] : 0; }
API void svm_getY(svm_t *s, double *y) { if (s->y) memcpy(y, s->y, sizeof(double) * s->m); }
API void svm_getX(svm_t *s, double *x, int32_t i) { if (s->x && i >= 0 && i < s->m) memcpy(x, s->x + i * s->dim, sizeof(double) * s->dim); }
API double svm_getB(svm_t *s) { return s->b; }
API void svm_setB(svm_t *s, double b) { svm_drop(s); s->b = b; }
API void svm_setA(svm_t *s, const double *a, int32_t n) { svm_drop(s); free(s->a); s->a = dup3(a, n); }
API void svm_setW(svm_t *s, const double *w, int32_t n) { svm_drop(s); free(s->w); s->w = dup3(w, n); s->dim = n; free(s->a); s->a = NULL; }
