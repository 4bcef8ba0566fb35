/*
 * Stand-in: the SentiSight engine object, its named settings, the module and the native types.
 * Written for this repository.
 */
#include <stdlib.h>
#include <string.h>
#include "engine.h"

/* Settings by the names the wrapper passes; the defaults lie inside the options dialogs' ranges. */
static const struct
{
	const char *name;
	int kind;
	double min, max, value;
} properties[P_COUNT] = {
	{ "EnhanceMask", NV_BOOLEAN, 0, 1, 0 },
	{ "LrnMode", NV_INT32, 0, 2, 1 },
	{ "GeneralizationThreshold", NV_DOUBLE, 0, 2147483647.0, 60 },
	{ "LrnFeatureType", NV_INT32, 1, 3, 3 },
	{ "LrnShapeScalingLevel", NV_INT32, 0, 32768, 2 },
	{ "LrnImageRescaleFactor", NV_DOUBLE, 0.01, 5, 1 },
	{ "LrnUseColorInformation", NV_BOOLEAN, 0, 1, 0 },
	{ "UseTracking", NV_BOOLEAN, 0, 1, 0 },
	{ "RecSpeed", NV_INT32, 0, 0x100, 0 },
	{ "RecTransformType", NV_INT32, 0, 3, 0 },
	{ "RecThreshold", NV_DOUBLE, 0, 2147483647.0, 60 },
	{ "RecFeatureType", NV_INT32, 1, 3, 3 },
	{ "RecShapeScalingLevel", NV_INT32, 0, 32768, 2 },
	{ "RecImageRescaleFactor", NV_DOUBLE, 0.01, 5, 1 },
	{ "RecTrackingRecognitionPeriod", NV_INT32, 1, 32768, 25 },
	{ "RecUseColorInformation", NV_BOOLEAN, 0, 1, 0 },
	{ "AdaptingSep", NV_BOOLEAN, 0, 1, 0 },
	{ "NumThreads", NV_INT32, 1, 1024, 1 },
};

static int find_property(const char *name)
{
	int i;
	for (i = 0; i < P_COUNT; i++)
		if (strcmp(properties[i].name, name) == 0)
			return i;
	return -1;
}

static int engine_get_property(NObj *obj, const char *name, NObj **value)
{
	SEEngineObj *engine = (SEEngineObj *)obj;
	int index = find_property(name);
	NValueObj *result;
	if (index < 0)
		return n_error(N_E_ARGUMENT, "unknown property");
	result = n_value_new(properties[index].kind);
	if (!result)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	if (properties[index].kind == NV_DOUBLE)
		result->d = engine->props[index];
	else
		result->i = (int64_t)engine->props[index];
	*value = &result->base;
	return N_OK;
}

static int engine_set_property(NObj *obj, const char *name, const NObj *value)
{
	SEEngineObj *engine = (SEEngineObj *)obj;
	int index = find_property(name);
	double number;
	if (index < 0)
		return n_error(N_E_ARGUMENT, "unknown property");
	if (n_value_double(value, &number) < 0)
		return N_E_ARGUMENT;
	if (!(number >= properties[index].min && number <= properties[index].max))
		return n_error(N_E_ARGUMENT_OUT_OF_RANGE, "property value is out of range");
	engine->props[index] = properties[index].kind == NV_DOUBLE ? number : (double)(int64_t)number;
	return N_OK;
}

static void engine_destroy(NObj *obj)
{
	SEEngineObj *engine = (SEEngineObj *)obj;
	se_recognition_free(engine);
	se_separation_free(engine);
	pthread_mutex_destroy(&engine->lock);
}

const NTypeInfo SEEngineType = { "SEEngine", engine_destroy, NULL, engine_get_property, engine_set_property };

static void details_destroy(NObj *obj)
{
	SEDetailsObj *details = (SEDetailsObj *)obj;
	n_unref(details->model_id);
	n_unref((NObj *)details->shape);
	n_unref((NObj *)details->model_shape);
}

const NTypeInfo SEDetailsType = { "SERecognitionDetails", details_destroy };

static const NTypeInfo SEStatusType = { "SEStatus" }, SEFeatureTypeType = { "SEFeatureType" },
	SELrnModeType = { "SELrnMode" }, SERecSpeedType = { "SERecSpeed" }, SERecTransformTypeType = { "SERecTransformType" };

N_TYPE_OF(SEEngineTypeOf, SEEngineType)
N_TYPE_OF(SERecognitionDetailsTypeOf, SEDetailsType)
N_TYPE_OF(SEStatusTypeOf, SEStatusType)
N_TYPE_OF(SEFeatureTypeTypeOf, SEFeatureTypeType)
N_TYPE_OF(SELrnModeTypeOf, SELrnModeType)
N_TYPE_OF(SERecSpeedTypeOf, SERecSpeedType)
N_TYPE_OF(SERecTransformTypeTypeOf, SERecTransformTypeType)

N_API int SentiSightModuleOf(NObj **value)
{
	static NObj module = { &NModuleType, -1 };
	*value = &module;
	return N_OK;
}

N_API int SECreate(NObj **value)
{
	SEEngineObj *engine;
	int i;
	if (!value)
		return n_error(N_E_ARGUMENT_NULL, "value is null");
	engine = (SEEngineObj *)n_new(&SEEngineType, sizeof(SEEngineObj));
	if (!engine)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	pthread_mutex_init(&engine->lock, NULL);
	for (i = 0; i < P_COUNT; i++)
		engine->props[i] = properties[i].value;
	*value = &engine->base;
	return N_OK;
}

N_API int SECreateModelEx(NObj *obj, uint32_t flags, NObj **value)
{
	GET_ENGINE(obj);
	(void)engine;
	(void)flags;
	*value = (NObj *)se_model_new();
	return *value ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}
