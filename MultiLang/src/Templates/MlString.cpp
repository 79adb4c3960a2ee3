// Multi-Language: the class ml lives in MlString.h; this file compiles it once.
#include "MlString.h"
