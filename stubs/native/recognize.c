/*
 * Stand-in: recognition of the added models in an image. Written for this repository.
 */
#include <stdlib.h>
#include "engine.h"

void se_recognition_free(SEEngineObj *engine)
{
	free(engine->recognition);
}
