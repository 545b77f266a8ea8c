/* Stand-in for the maker's native MathLib.dll: shared declarations of the C files here. */
#ifndef MATHLIB_H
#define MATHLIB_H
#include <stdint.h>
#include <stddef.h>
#include <math.h>
#define API __attribute__((visibility("default")))
/* Handles given to the program: ml_handle returns zeroed room of the given size, registered so
   that api_FreeHandle (and api_FreeAllHandle) can release it, calling fin first if not NULL. */
void *ml_handle(size_t size, void (*fin)(void *));
#endif
