/* Stand-in for the maker's native MathLib.dll: shared declarations of the C files here. */
#ifndef MATHLIB_H
#define MATHLIB_H
#include <stdint.h>
#include <stddef.h>
#include <math.h>
#define API __attribute__((visibility("default")))
#endif
