/* Stand-in for the maker's native MathLib.dll: the functions that ModuleFun.vb declares. */
#include "mathlib.h"
