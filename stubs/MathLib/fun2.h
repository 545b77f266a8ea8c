/* Stand-in for the maker's native MathLib.dll: shared declarations of the fun2_*.c files
   (the functions that ModuleFun2.vb declares). */
#ifndef FUN2_H
#define FUN2_H
#include "mathlib.h"
#include <stdlib.h>
#include <string.h>
#include <complex.h>
/* copy a C string into a caller buffer of size n; returns the size it needs */
static inline int32_t f2_putstr(const char *s, char *out, int32_t n)
{
    int32_t need = (int32_t)strlen(s) + 1;
    if (out && n > 0) { strncpy(out, s, (size_t)n - 1); out[n - 1] = 0; }
    return need;
}
int f2_cmpd(const void *a, const void *b);
double complex f2_cfun(double complex z, int tp);            /* one-argument complex function */
double f2_fun1(double x, int tp);                             /* one-argument real function */
double f2_fun2(double a, double x, int tp);                   /* two-argument real function */
double f2_median(double *x, int n);                            /* sorts x */
double f2_lsqsolve(const double *M, int r, int c, const double *g, double *x);
#endif
