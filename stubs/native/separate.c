/*
 * Stand-in: separation of objects from a learned background. Written for this repository.
 */
#include <stdlib.h>
#include "engine.h"

void se_separation_free(SEEngineObj *engine)
{
	free(engine->separation);
}
