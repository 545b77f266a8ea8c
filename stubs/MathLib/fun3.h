/* Stand-in for the maker's native MathLib.dll: shared helpers of the fun3_*.c files (the functions
   that ModuleFun4.vb, ModuleNet.vb, SVMModule.vb, ModuleCART.vb and ModuleExpressSearch.vb call). */
#ifndef FUN3_H
#define FUN3_H
#include "mathlib.h"
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdio.h>
/* Handles given to the program come from ml_handle (fun.c registers them for api_FreeHandle);
*/
void *ml_handle(size_t size, void (*fin)(void *));
#define NEW3(T, fin) ((T *)ml_handle(sizeof(T), (void (*)(void *))(fin)))
static inline double *dup3(const double *p, int n)
{ double *q = malloc(sizeof(double) * (n > 0 ? n : 1)); if (p && n > 0) memcpy(q, p, sizeof(double) * n); return q; }
static inline int cmp3(const void *a, const void *b)
{ double x = *(const double *)a, y = *(const double *)b; return x < y ? -1 : x > y; }
/* text returned to the program as a char* that stays valid: kept in a buffer owned by a handle */
static inline const char *keep3(char **slot, const char *s)
{ free(*slot); *slot = strdup(s ? s : ""); return *slot; }
#endif
