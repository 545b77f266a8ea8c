/* Stand-in for the maker's native MathLib.dll: the os_* optimizer-solver handles of ModuleFun2.vb.
   One derivative-free global search serves every solver type the caller names: differential
   evolution (rand/1/bin) inside the [min, max] box for iterCount generations of populationSize
   members, then a compass (pattern) search of localIter steps around the best point; runNum
   tries, stopping early when the best value reaches stopError or os_stop is called. The target
   and the caller's NormVar are the VB callbacks passed as function pointers; the gradient
   callback is not used. os_solve runs the search on its own thread (state 4 while running) and
   calls the done callback at the end, as ClassRandSolver expects. */
#include "mathlib.h"
#include <stdlib.h>
#include <string.h>
#include <pthread.h>
#include <time.h>

typedef double (*os_fun)(double *x);
typedef void (*os_diff)(double *x, double *dx);
typedef void (*os_done)(int32_t n);

typedef struct {
    int runNum, n, pop, localIter, hasInit;
    int64_t iterCount;
    double stopErr;
    os_fun f, norm;
    os_done done;
    double *xmax, *xmin, *init, *best, bestF, curF, tryNum, iterNum;
    volatile int state, stop;
    uint64_t rng;
    pthread_mutex_t mu;
} os_t;

static double urand(os_t *s)
{
    s->rng ^= s->rng << 13; s->rng ^= s->rng >> 7; s->rng ^= s->rng << 17;
    return (double)(s->rng >> 11) / 9007199254740992.0;
}
static double *vec(double *old, int n) { free(old); return calloc((size_t)(n > 0 ? n : 1), sizeof(double)); }

API void *os_createOptSolver(int32_t runNum)
{
    os_t *s = calloc(1, sizeof *s);
    s->runNum = runNum > 0 ? runNum : 1; s->pop = 20; s->iterCount = 100; s->localIter = 100;
    s->bestF = s->curF = HUGE_VAL; s->rng = 88172645463325252ULL;
    pthread_mutex_init(&s->mu, NULL);
    return s;
}
API void os_setFun(void *h, os_fun f, os_diff diff, os_fun vNorm, uint8_t diffIsNull, int32_t varSize)
{
    os_t *s = h;
    s->f = f; s->norm = vNorm; s->n = varSize > 0 ? varSize : 1;
    s->xmax = vec(s->xmax, s->n); s->xmin = vec(s->xmin, s->n); s->best = vec(s->best, s->n);
    s->init = vec(s->init, s->n); s->hasInit = 0;
    for (int i = 0; i < s->n; i++) { s->xmax[i] = 1; s->xmin[i] = -1; }
}
API void os_setDoneFun(void *h, os_done f) { ((os_t *)h)->done = f; }
static void setv(double *d, const double *x, int n, int m) { if (d) for (int i = 0; i < n && i < m; i++) d[i] = x[i]; }
API void os_setInitValue(void *h, double *x, int32_t n) { os_t *s = h; setv(s->init, x, n, s->n); s->hasInit = s->init != NULL; }
API void os_setMaxVar(void *h, double *x, int32_t n) { os_t *s = h; setv(s->xmax, x, n, s->n); }
API void os_setMinVar(void *h, double *x, int32_t n) { os_t *s = h; setv(s->xmin, x, n, s->n); }
API void os_setOptimizer(void *h, int32_t ty, int32_t diffNum, int32_t pop, int32_t localIter, int32_t localAnchorIter, int64_t iterCount, double stopError)
{
    os_t *s = h;
    s->pop = pop >= 4 ? pop : 4; s->localIter = localIter > 0 ? localIter : 0;
    s->iterCount = iterCount > 0 ? iterCount : 1; s->stopErr = stopError;
}
API int32_t os_getState(void *h) { return ((os_t *)h)->state; }
API uint8_t os_stop(void *h) { ((os_t *)h)->stop = 1; return 1; }
API uint8_t os_randValue(void *h)
{
    os_t *s = h;
    s->rng ^= (uint64_t)time(NULL) * 2654435761ULL + (uint64_t)clock();
    if (!s->rng) s->rng = 1;
    s->hasInit = 0; s->bestF = HUGE_VAL;
    return 1;
}
API uint8_t os_getCurrentInfo(void *h, double *res)
{
    os_t *s = h;
    pthread_mutex_lock(&s->mu);
    res[0] = s->tryNum; res[1] = s->iterNum; res[2] = s->bestF; res[3] = s->curF;
    pthread_mutex_unlock(&s->mu);
    return s->state == 4;
}
API double os_getOptVar(void *h, double *res)
{
    os_t *s = h;
    pthread_mutex_lock(&s->mu);
    if (s->best) memcpy(res, s->best, sizeof(double) * s->n);
    double v = s->bestF;
    pthread_mutex_unlock(&s->mu);
    return v;
}

static void clampn(os_t *s, double *x)
{
    for (int i = 0; i < s->n; i++) {
        double lo = s->xmin[i] < s->xmax[i] ? s->xmin[i] : s->xmax[i], hi = s->xmin[i] < s->xmax[i] ? s->xmax[i] : s->xmin[i];
        if (x[i] < lo) x[i] = lo;
        if (x[i] > hi) x[i] = hi;
    }
    if (s->norm) s->norm(x);
}
static double eval(os_t *s, double *x)
{
    double v = s->f(x);
    if (v != v) v = HUGE_VAL;
    pthread_mutex_lock(&s->mu);
    s->curF = v;
    if (v < s->bestF) { s->bestF = v; memcpy(s->best, x, sizeof(double) * s->n); }
    pthread_mutex_unlock(&s->mu);
    return v;
}
static int finished(os_t *s) { return s->stop || s->bestF <= s->stopErr; }

static void *os_run(void *arg)
{
    os_t *s = arg;
    int n = s->n, P = s->pop;
    double *X = malloc(sizeof(double) * (size_t)n * P), *F = malloc(sizeof(double) * P), *y = malloc(sizeof(double) * n);
    for (int t = 0; t < s->runNum && !finished(s); t++) {
        s->tryNum = t + 1;
        for (int p = 0; p < P; p++) {
            double *x = X + (size_t)p * n;
            for (int i = 0; i < n; i++) x[i] = s->xmin[i] + urand(s) * (s->xmax[i] - s->xmin[i]);
            if (p == 0 && s->hasInit) memcpy(x, s->init, sizeof(double) * n);
            if (p == 1 && s->bestF < HUGE_VAL) memcpy(x, s->best, sizeof(double) * n);
            clampn(s, x); F[p] = eval(s, x);
        }
        for (int64_t g = 0; g < s->iterCount && !finished(s); g++) {
            s->iterNum = g + 1;
            for (int p = 0; p < P && !finished(s); p++) {
                int a, b, c, jr = (int)(urand(s) * n);
                do a = (int)(urand(s) * P); while (a == p);
                do b = (int)(urand(s) * P); while (b == p || b == a);
                do c = (int)(urand(s) * P); while (c == p || c == a || c == b);
                double Fw = 0.5 + 0.3 * urand(s);
                for (int i = 0; i < n; i++)
                    y[i] = (i == jr || urand(s) < 0.9) ? X[(size_t)a * n + i] + Fw * (X[(size_t)b * n + i] - X[(size_t)c * n + i]) : X[(size_t)p * n + i];
                clampn(s, y);
                double fy = eval(s, y);
                if (fy <= F[p]) { F[p] = fy; memcpy(X + (size_t)p * n, y, sizeof(double) * n); }
            }
        }
        /* compass search around the best point */
        double st = 0.1;
        memcpy(y, s->best, sizeof(double) * n);
        for (int k = 0; k < s->localIter && st > 1e-12 && !finished(s); k++) {
            int better = 0;
            for (int i = 0; i < n && !finished(s); i++)
                for (int sg = -1; sg <= 1; sg += 2) {
                    memcpy(y, s->best, sizeof(double) * n);
                    y[i] += sg * st * (s->xmax[i] - s->xmin[i]);
                    clampn(s, y);
                    double old = s->bestF;
                    if (eval(s, y) < old) better = 1;
                }
            if (!better) st *= 0.5;
        }
    }
    free(X); free(F); free(y);
    s->state = 5;
    if (s->done) s->done(s->n);
    return NULL;
}
API uint8_t os_solve(void *h)
{
    os_t *s = h;
    pthread_t th;
    if (s->state == 4 || !s->f) return 0;
    s->stop = 0; s->state = 4; s->tryNum = s->iterNum = 0;
    if (pthread_create(&th, NULL, os_run, s) != 0) { s->state = 5; return 0; }
    pthread_detach(th);
    return 1;
}
