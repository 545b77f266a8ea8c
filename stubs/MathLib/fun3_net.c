/* Stand-in for the maker's native MathLib.dll: neural networks (api_* of ModuleNet.vb, action_*).
   A plain stand-in for the maker's network engine: variables, layers, networks, optimizers and
   actions keep what the program sets and give it back. A network evaluates forward from its input
   layer through each layer's inputs, for the layer functions W.x (+ bias), x+a, x*a, x1+x2, x1-x2,
   x1*x2 and the common elementwise functions; any other function passes its input through
   unchanged. Training is plain gradient descent with finite-difference gradients on the squared
   error; the solver kinds, cost kinds, regularisation and preprocessing are kept, not applied. */
#include "fun3.h"

typedef struct { int m, n, fixed, flag; double *v; } nvar_t;
typedef struct layer {
  int size, fun, index, nsub, nvars; double *val, reg; nvar_t *w, *b, **vars;
  struct layer *in1, *in2, **sub; int dims[6];
} layer_t;
typedef struct { layer_t *in, *out; int nv, ok; nvar_t **vars; double *diff; } net_t;
typedef struct { int type; double p[6]; } solver_t;
typedef struct {
  net_t *net; solver_t *sol; int cost, tries, pre, iters, batch, run, xs, ys, ntr, nte, triesDone, it;
  volatile int stop; double *trx, *try_, *tex, *tey, eval, res[7], alpha, maxStep;
} opt_t;
static void var_fin(nvar_t *v) { free(v->v); }
static void layer_fin(layer_t *l) { free(l->val); free(l->vars); free(l->sub); }
static void net_fin(net_t *n) { free(n->vars); free(n->diff); }
static void opt_fin(opt_t *o) { free(o->trx); free(o->try_); free(o->tex); free(o->tey); }

API void *api_CreateNetVar(int32_t m, int32_t n)
{ nvar_t *v = NEW3(nvar_t, var_fin); v->m = m > 0 ? m : 1; v->n = n > 0 ? n : 1; v->v = calloc(v->m * v->n, sizeof(double)); return v; }
API void api_SetNetVarValue(nvar_t *v, const double *x) { memcpy(v->v, x, sizeof(double) * v->m * v->n); }
API void api_SetNetVarV(nvar_t *v, double x) { for (int i = 0; i < v->m * v->n; i++) v->v[i] = x; }
API void api_GetNetVarValue(nvar_t *v, double *x) { memcpy(x, v->v, sizeof(double) * v->m * v->n); }
API void api_SetNetVarFixed(nvar_t *v, int32_t f) { v->fixed = f; }
API void api_SetVarFlag(nvar_t *v, int32_t f) { v->flag = f; }

API void *api_CreateNetLayer(int32_t size, int32_t fun)
{ layer_t *l = NEW3(layer_t, layer_fin); l->size = size > 0 ? size : 1; l->fun = fun; l->val = calloc(l->size, sizeof(double)); return l; }
API void api_AddAssemblyLayer(layer_t *l, layer_t *s) { l->sub = realloc(l->sub, sizeof(void *) * (l->nsub + 1)); l->sub[l->nsub++] = s; }
API void api_GetNetLayerValue(layer_t *l, double *x) { memcpy(x, l->val, sizeof(double) * l->size); }
API void api_SetNetLayerValue(layer_t *l, const double *x) { memcpy(l->val, x, sizeof(double) * l->size); }
API void api_SetLayerIndex(layer_t *l, int32_t i) { l->index = i; }
API void api_SetVarToNetLayer(layer_t *l, nvar_t *v) { l->w = v; }
API void api_SetVar2ToNetLayer(layer_t *l, nvar_t *v) { l->b = v; }
API void api_AddVarToNetLayer(layer_t *l, nvar_t *v) { l->vars = realloc(l->vars, sizeof(void *) * (l->nvars + 1)); l->vars[l->nvars++] = v; if (!l->w) l->w = v; }
API void api_SetInput1ToNetLayer(layer_t *l, layer_t *i) { l->in1 = i; }
API void api_SetInput2ToNetLayer(layer_t *l, layer_t *i) { l->in2 = i; }
API void api_SetLayerInputDim(layer_t *l, int32_t r, int32_t c) { l->dims[0] = r; l->dims[1] = c; }
API void api_SetLayerWindowDim(layer_t *l, int32_t r, int32_t c) { l->dims[2] = r; l->dims[3] = c; }
API void api_SetMoveDiff(layer_t *l, int32_t dx, int32_t dy) { l->dims[4] = dx; l->dims[5] = dy; }

static double act(int f, double x)
{
  switch (f) {
  case 61: return sin(x); case 62: return cos(x); case 63: return tan(x); case 64: return sinh(x); case 65: return cosh(x);
  case 66: return tanh(x); case 67: return asin(x); case 68: return acos(x); case 69: return atan(x); case 70: return log(x);
  case 71: return exp(x); case 72: return sqrt(x); case 73: return fabs(x); case 74: return (x > 0) - (x < 0);
  case 77: return 1 / (1 + exp(-x)); case 78: return x > 0 ? x : 0; case 79: return x / (1 + fabs(x));
  case 80: return log1p(exp(x)); case 82: return exp(-x * x); case 85: return -x; case 90: return erf(x);
  default: return x;
  }
}
static void eval(layer_t *l, layer_t *in, const double *x, int gen)
{
  if (l == in) { memcpy(l->val, x, sizeof(double) * l->size); return; }
  for (int s = 0; s < l->nsub; s++) eval(l->sub[s], in, x, gen);
  if (l->in1) eval(l->in1, in, x, gen);
  if (l->in2) eval(l->in2, in, x, gen);
  layer_t *a = l->in1 ? l->in1 : l->nsub ? l->sub[0] : NULL, *b = l->in2;
  for (int i = 0; i < l->size; i++) {
    double u = a ? a->val[i % a->size] : 0, w = l->w ? l->w->v[i % (l->w->m * l->w->n)] : 0, r;
    switch (l->fun) {
    case 1: r = 0;
      if (a && l->w) for (int j = 0; j < a->size; j++) r += l->w->v[(i * a->size + j) % (l->w->m * l->w->n)] * a->val[j];
      break;
    case 11: r = u + w; break;
    case 12: r = u - w; break;
    case 15: r = u * w; break;
    case 41: r = u + (b ? b->val[i % b->size] : 0); break;
    case 42: r = u - (b ? b->val[i % b->size] : 0); break;
    case 43: r = u * (b ? b->val[i % b->size] : 1); break;
    default: r = act(l->fun, u);
    }
    if (l->b && l->fun == 1) r += l->b->v[i % (l->b->m * l->b->n)];
    l->val[i] = r;
  }
}
static void collect(net_t *n, layer_t *l, int depth)
{
  if (!l || depth > 10000) return;
  nvar_t *c[] = { l->w, l->b };
  for (int k = 0; k < 2 + l->nvars; k++) {
    nvar_t *v = k < 2 ? c[k] : l->vars[k - 2]; int dup = !v;
    for (int i = 0; i < n->nv && !dup; i++) dup = n->vars[i] == v;
    if (!dup) { n->vars = realloc(n->vars, sizeof(void *) * (n->nv + 1)); n->vars[n->nv++] = v; }
  }
  for (int s = 0; s < l->nsub; s++) collect(n, l->sub[s], depth + 1);
  collect(n, l->in1, depth + 1); collect(n, l->in2, depth + 1);
}
API void *api_CreateNetWork(void) { return NEW3(net_t, net_fin); }
API int32_t api_NetWorkInit(net_t *n, layer_t *in, layer_t *out)
{
  if (!in || !out) return 0;
  n->in = in; n->out = out; n->nv = 0; collect(n, out, 0); n->ok = 1; return 1;
}
static int nvals(const net_t *n) { int s = 0; for (int i = 0; i < n->nv; i++) s += n->vars[i]->m * n->vars[i]->n; return s; }
static void getvar(const net_t *n, double *x, int all)
{ for (int i = 0, k = 0; i < n->nv; i++) for (int j = 0; j < n->vars[i]->m * n->vars[i]->n; j++) if (all || !n->vars[i]->fixed) x[k++] = n->vars[i]->v[j]; }
static void setvar(net_t *n, const double *x, int all)
{ for (int i = 0, k = 0; i < n->nv; i++) for (int j = 0; j < n->vars[i]->m * n->vars[i]->n; j++) if (all || !n->vars[i]->fixed) n->vars[i]->v[j] = x[k++]; }
static int nfree(const net_t *n) { int s = 0; for (int i = 0; i < n->nv; i++) if (!n->vars[i]->fixed) s += n->vars[i]->m * n->vars[i]->n; return s; }
API int32_t api_GetOutputSize(net_t *n) { return n->out ? n->out->size : 0; }
API int32_t api_GetInputSize(net_t *n) { return n->in ? n->in->size : 0; }
API int32_t api_NetWorkGetVarSize(net_t *n) { return nvals(n); }
API int32_t api_NetActionGetVarSize(net_t *n) { return nvals(n); }
API int32_t api_RunWork(net_t *n, const double *x, double *y)
{ if (!n->ok) return 0; eval(n->out, n->in, x, 0); memcpy(y, n->out->val, sizeof(double) * n->out->size); return 1; }
API void api_NetWorkSetVar(net_t *n, const double *v) { setvar(n, v, 1); }
API void api_NetActionSetVar(net_t *n, const double *v) { setvar(n, v, 1); }
API void api_NetWorkGetVar(net_t *n, double *v) { getvar(n, v, 1); }
API void api_NetActionGetVar(net_t *n, double *v) { getvar(n, v, 1); }
API void api_NetWorkGetDiffValue(net_t *n, double *d) { int k = nvals(n); for (int i = 0; i < k; i++) d[i] = n->diff ? n->diff[i] : 0; }
API void api_NetRandValue(net_t *n, double amp)
{ unsigned sd = 7; for (int i = 0; i < n->nv; i++) if (!n->vars[i]->fixed) for (int j = 0; j < n->vars[i]->m * n->vars[i]->n; j++) n->vars[i]->v[j] = amp * (2.0 * rand_r(&sd) / RAND_MAX - 1); }
API void api_NetExportInfo(net_t *n, const char *file)
{
  FILE *f = fopen(file, "w"); if (!f) return;
  fprintf(f, "input %d output %d variables %d values %d\n", api_GetInputSize(n), api_GetOutputSize(n), n->nv, nvals(n));
  for (int i = 0; i < n->nv; i++) { fprintf(f, "var %d %dx%d%s:", i, n->vars[i]->m, n->vars[i]->n, n->vars[i]->fixed ? " fixed" : "");
    for (int j = 0; j < n->vars[i]->m * n->vars[i]->n; j++) fprintf(f, " %.17g", n->vars[i]->v[j]);
    fputc('\n', f); }
  fclose(f);
}

API void *api_CreateSolver(int32_t type) { solver_t *s = NEW3(solver_t, NULL); s->type = type; s->p[3] = 0.01; return s; }
API void *api_CreateNetDenseSolver(int32_t type) { return api_CreateSolver(type); }
API void api_SetSolverVar(solver_t *s, double b1, double b2, double b3, double a0, double a1, double it)
{ double p[6] = { b1, b2, b3, a0, a1, it }; memcpy(s->p, p, sizeof p); }
API void *api_CreateOptimizer(void) { opt_t *o = NEW3(opt_t, opt_fin); o->iters = 100; o->tries = 1; o->alpha = 0.01; return o; }
API void api_SetEvaluateByClass(opt_t *o, double s) { o->eval = s; }
API void api_SetEvaluateBySquaredError(opt_t *o, double s) { o->eval = s; }
API void api_SetNewWork(opt_t *o, net_t *n) { o->net = n; }
API void api_SetSolver(opt_t *o, solver_t *s) { o->sol = s; if (s && s->p[3] > 0) o->alpha = s->p[3]; }
API void api_SetCostFun(opt_t *o, int32_t t) { o->cost = t; }
API void api_SetTryNum(opt_t *o, int32_t t) { o->tries = t > 0 ? t : 1; }
API void api_SetPreprocessType(opt_t *o, int32_t t) { o->pre = t; }
API void api_SetIterCount(opt_t *o, double it, double cal, double batch) { if (it >= 1) o->iters = (int)it; o->batch = (int)batch; }
static void setdata(opt_t *o, const double *x, const double *y, int n, int xs, int ys, int train)
{
  double **px = train ? &o->trx : &o->tex, **py = train ? &o->try_ : &o->tey;
  free(*px); free(*py); *px = dup3(x, n * xs); *py = dup3(y, n * ys); o->xs = xs; o->ys = ys;
  if (train) o->ntr = n; else o->nte = n;
}
API void api_SetTrainData(opt_t *o, const double *x, const double *y, int32_t n, int32_t xs, int32_t ys) { setdata(o, x, y, n, xs, ys, 1); }
API void api_SetTestData(opt_t *o, const double *x, const double *y, int32_t n, int32_t xs, int32_t ys) { setdata(o, x, y, n, xs, ys, 0); }
API void api_OptSetData2(opt_t *o, const double *v, int32_t m, int32_t n, int32_t isX, int32_t train)
{
  double **p = train ? (isX ? &o->trx : &o->try_) : (isX ? &o->tex : &o->tey);
  free(*p); *p = dup3(v, m * n); if (isX) o->xs = n; else o->ys = n;
  if (train) o->ntr = m; else o->nte = m;
}
API void api_OptSetData(opt_t *o, nvar_t *v, int32_t isX, int32_t train) { if (v) api_OptSetData2(o, v->v, v->m, v->n, isX, train); }
API void api_ClearData(opt_t *o, int32_t train)
{ if (train) { free(o->trx); free(o->try_); o->trx = o->try_ = NULL; o->ntr = 0; } else { free(o->tex); free(o->tey); o->tex = o->tey = NULL; o->nte = 0; } }
API void api_OptReadDataFromFile(opt_t *o, const char *file, int32_t n, int32_t xs, int32_t ys, int32_t train)
{ /* text file: n rows of xs inputs then ys outputs */
  FILE *f = fopen(file, "r"); if (!f || n < 1) { if (f) fclose(f); return; }
  double *x = calloc(n * xs + 1, sizeof(double)), *y = calloc(n * ys + 1, sizeof(double));
  for (int i = 0; i < n; i++) { for (int j = 0; j < xs; j++) if (fscanf(f, " %lf%*[,; \t]", &x[i * xs + j]) != 1) goto done;
    for (int j = 0; j < ys; j++) if (fscanf(f, " %lf%*[,; \t]", &y[i * ys + j]) != 1) goto done; }
done: fclose(f); setdata(o, x, y, n, xs, ys, train); free(x); free(y);
}
static double sqerr(opt_t *o, const double *x, const double *y, int n)
{
  double e = 0, *out = malloc(sizeof(double) * (o->net->out->size));
  for (int i = 0; i < n; i++) { api_RunWork(o->net, x + i * o->xs, out); for (int j = 0; j < o->ys && j < o->net->out->size; j++) { double d = out[j] - y[i * o->ys + j]; e += d * d; } }
  free(out); return n ? e / n : 0;
}
API int32_t api_SolveInit(opt_t *o)
{
  return o->run ? 10 : !o->ntr || !o->trx || !o->try_ ? 11 : !o->net ? 12 : !o->net->ok ? 13 : o->xs != o->net->in->size ? 14
       : o->ys != o->net->out->size ? 15 : !nfree(o->net) ? 16 : 1;
}
API void api_Solve(opt_t *o)
{
  if (api_SolveInit(o) != 1) return;
  o->run = 1; o->stop = 0;
  int k = nfree(o->net); double *v = malloc(sizeof(double) * k), *g = malloc(sizeof(double) * k);
  free(o->net->diff); o->net->diff = calloc(nvals(o->net), sizeof(double));
  getvar(o->net, v, 0);
  for (o->triesDone = 0; o->triesDone < o->tries && !o->stop; o->triesDone++)
    for (o->it = 0; o->it < o->iters && !o->stop; o->it++) {
      double e0 = sqerr(o, o->trx, o->try_, o->ntr), gn = 0;
      for (int i = 0; i < k; i++) { double h = 1e-6 * (1 + fabs(v[i])), t = v[i]; v[i] += h; setvar(o->net, v, 0);
        g[i] = (sqerr(o, o->trx, o->try_, o->ntr) - e0) / h; v[i] = t; gn += g[i] * g[i]; }
      double step = o->alpha; if (o->maxStep > 0 && step * sqrt(gn) > o->maxStep) step = o->maxStep / sqrt(gn);
      for (int i = 0; i < k; i++) v[i] -= step * g[i];
      setvar(o->net, v, 0);
      double e = sqerr(o, o->trx, o->try_, o->ntr), te = o->nte ? sqerr(o, o->tex, o->tey, o->nte) : 0;
      double r[7] = { 2, o->triesDone + 1, o->it + 1, e, te, e < o->res[5] || !o->res[5] ? e : o->res[5], sqrt(gn) };
      memcpy(o->res, r, sizeof r);
    }
  for (int i = 0, q = 0, p = 0; i < o->net->nv; i++) /* last gradient, 0 for fixed variables */
    for (int j = 0; j < o->net->vars[i]->m * o->net->vars[i]->n; j++, q++) o->net->diff[q] = o->net->vars[i]->fixed || !o->it ? 0 : g[p++];
  free(v); free(g); o->run = 0;
}
API void api_Stop(opt_t *o) { o->stop = 1; }
API int32_t api_GetOptVarSize(opt_t *o) { return o->net ? nfree(o->net) : 0; }
API void api_GetOptRes(opt_t *o, double *r) { memcpy(r, o->res, sizeof o->res); }
API void api_setRegForVar(opt_t *o, nvar_t *v, double r, int32_t f) { (void)o; (void)v; }
API void api_setRegForAllVar(opt_t *o, double r, int32_t f) { (void)o; }
API void api_setRegForLayer(opt_t *o, layer_t *l, double r) { if (l) l->reg = r; }
API void api_OptSetOptVarValue(opt_t *o, const double *v, int32_t n) { if (o->net && n == nfree(o->net)) setvar(o->net, v, 0); }
API void api_OptGetOptVarValue(opt_t *o, double *v) { if (o->net) getvar(o->net, v, 0); }
API void api_OptSetDxCorrectByMaxStep(opt_t *o, double m) { o->maxStep = m; }
API void api_optSetLookahead(opt_t *o, double a, double n) { (void)o; }

/* ---- actions: a set of network optimisations (type 0) or a set of networks to predict with ---- */
typedef struct act { int type, n, preDot, dm, dn; volatile int stop; struct act **sub; net_t *net; opt_t *opt, *cur;
  double *data[4]; int rows[4], cols[4]; } act_t;
static void act_fin(act_t *a) { free(a->sub); for (int i = 0; i < 4; i++) free(a->data[i]); }
API void *action_Create(int32_t type) { act_t *a = NEW3(act_t, act_fin); a->type = type; return a; }
static void act_add(act_t *a, act_t *s) { a->sub = realloc(a->sub, sizeof(void *) * (a->n + 1)); a->sub[a->n++] = s; }
API void action_OptNetSet_SetDataByArray(act_t *a, const double *d, int32_t m, int32_t n, uint8_t t)
{ t &= 3; free(a->data[t]); a->data[t] = dup3(d, m * n); a->rows[t] = m; a->cols[t] = n; }
API void action_OptNetSet_SetDataByData2D(act_t *a, void *d, uint8_t t)
{
  extern int32_t api_Data2D_GetRowNum(void *); extern int32_t api_Data2D_GetColNum(void *);
  extern void api_Data2D_GetValue(void *, double *);
  if (!d) return;
  int m = api_Data2D_GetRowNum(d), n = api_Data2D_GetColNum(d); double *v = malloc(sizeof(double) * (m * n + 1));
  api_Data2D_GetValue(d, v); action_OptNetSet_SetDataByArray(a, v, m, n, t); free(v);
}
API void action_OptNetSet_SetDataDim(act_t *a, int32_t m, int32_t n, uint8_t t)
{ t &= 3; free(a->data[t]); a->data[t] = calloc(m * n + 1, sizeof(double)); a->rows[t] = m; a->cols[t] = n; }
API void action_OptNetSet_SetDataByRow(act_t *a, const double *d, int32_t r, uint8_t t)
{ t &= 3; if (a->data[t] && r >= 0 && r < a->rows[t]) memcpy(a->data[t] + r * a->cols[t], d, sizeof(double) * a->cols[t]); }
API void action_OptNetSet_SetRoot(act_t *a, act_t *r) { act_add(a, r); }
API void action_OptNetSetAction_AddOptNet(act_t *a, act_t *n) { act_add(a, n); }
API void action_NetSetAction_AddAction(act_t *a, act_t *f) { act_add(a, f); }
API void action_OptNetAction_SetNetOptimizer(act_t *a, opt_t *o) { a->opt = o; }
API void action_NetAction_SetNetWork(act_t *a, net_t *n) { a->net = n; }
API void action_OptNetSet_SetPreDotValue(act_t *a, int32_t f) { a->preDot = f; }
static void opts(act_t *a, void (*f)(act_t *, opt_t *), act_t *top, int depth)
{ if (!a || depth > 100) return; if (a->opt) f(top, a->opt); for (int i = 0; i < a->n; i++) opts(a->sub[i], f, top, depth + 1); }
static int initRes;
static void o_init(act_t *top, opt_t *o)
{ /* data set on the set (types 0/1: train x/y, 2/3: test x/y) go to every optimizer */
  if (top->data[0] && top->data[1] && top->rows[0] == top->rows[1]) api_SetTrainData(o, top->data[0], top->data[1], top->rows[0], top->cols[0], top->cols[1]);
  if (top->data[2] && top->data[3] && top->rows[2] == top->rows[3]) api_SetTestData(o, top->data[2], top->data[3], top->rows[2], top->cols[2], top->cols[3]);
  int r = api_SolveInit(o); if (r != 1 && initRes == 1) initRes = r;
}
static void o_run(act_t *top, opt_t *o) { if (!top->stop) { top->cur = o; api_Solve(o); } }
static void o_stop(act_t *top, opt_t *o) { api_Stop(o); }
API int32_t action_OptNetSet_Init(act_t *a) { initRes = 1; int any = 0; for (int i = 0; i < a->n; i++) any |= a->sub[i] != NULL; if (!any) return 0; opts(a, o_init, a, 0); return initRes; }
API void action_OptNetSet_Optimize(act_t *a) { a->stop = 0; opts(a, o_run, a, 0); }
API void action_OptNetSet_Stop(act_t *a) { a->stop = 1; opts(a, o_stop, a, 0); }
API void *action_OptNetSet_CurrentOptimizer(act_t *a) { return a->cur; }
static net_t *first_net(act_t *a, int d) { if (!a || d > 100) return NULL; if (a->net) return a->net; if (a->opt && a->opt->net) return a->opt->net;
  for (int i = 0; i < a->n; i++) { net_t *n = first_net(a->sub[i], d + 1); if (n) return n; } return NULL; }
API void action_NetAction_Predict(act_t *a, const double *x, double *y) { net_t *n = first_net(a, 0); if (n) api_RunWork(n, x, y); }
API int32_t action_NetAction_Check(act_t *a) { net_t *n = first_net(a, 0); return n && n->ok; }
API int32_t action_NetAction_GetInputSize(act_t *a) { net_t *n = first_net(a, 0); return n ? api_GetInputSize(n) : 0; }
API int32_t action_NetAction_GetOutputSize(act_t *a) { net_t *n = first_net(a, 0); return n ? api_GetOutputSize(n) : 0; }
