/*
 * Stand-in: the SentiSight engine's objects (engine, model, recognition details), shared by the
 * engine's source files. Written for this repository.
 */
#ifndef SE_ENGINE_H
#define SE_ENGINE_H

#include <pthread.h>
#include "core.h"

/* Statuses, as SEStatus numbers them. */
enum { SE_OK = 1, SE_MASK_IS_EMPTY = 2, SE_SHAPE_NOT_VALID = 3, SE_NOTHING_TO_LEARN = 4, SE_MODEL_IS_EMPTY = 5, SE_MODEL_IS_NOT_GENERALIZED = 6 };

/* The engine's named settings, in the order of the property table in engine.c. */
enum
{
	P_ENHANCE_MASK, P_LRN_MODE, P_GENERALIZATION_THRESHOLD, P_LRN_FEATURE_TYPE, P_LRN_SHAPE_SCALING_LEVEL,
	P_LRN_IMAGE_RESCALE_FACTOR, P_LRN_USE_COLOR, P_USE_TRACKING, P_REC_SPEED, P_REC_TRANSFORM_TYPE,
	P_REC_THRESHOLD, P_REC_FEATURE_TYPE, P_REC_SHAPE_SCALING_LEVEL, P_REC_IMAGE_RESCALE_FACTOR,
	P_REC_TRACKING_PERIOD, P_REC_USE_COLOR, P_ADAPTING_SEP, P_NUM_THREADS, P_COUNT
};

#define SE_HIST_BINS 64

/* Feature types, as SEFeatureType numbers them: bits of the grey levels and their edges. */
enum { SE_FEATURE_BLOB = 1, SE_FEATURE_SHAPE = 2 };

/* One enrolled region: a grayscale template with its mask, outline and colour histogram. */
typedef struct
{
	uint32_t id;
	uint8_t quality;
	int width, height;
	uint8_t *gray;
	uint8_t *mask;
	int point_count;
	PointD *points; /* outline in template coordinates */
	float hist[SE_HIST_BINS]; /* all zero when learned without colour */
	float scale; /* template pixels per pixel of the learned image */
} SERegion;

typedef struct
{
	NObj base;
	SERegion *regions;
	int count, capacity;
	uint32_t next_id;
	int generalized;
	/* after generalization: the indexes of the regions that recognition uses */
	int *general;
	int general_count;
} SEModelObj;

typedef struct
{
	NObj base;
	double score;
	NObj *model_id;
	int object_id;
	int transform_type;
	int tracked;
	SEShapeObj *shape;
	SEShapeObj *model_shape; /* outline in model coordinates */
	double model_to_image[9];
	double image_to_model[9];
} SEDetailsObj;

typedef struct
{
	NObj base;
	pthread_mutex_t lock;
	double props[P_COUNT];
	void *recognition; /* owned by recognize.c */
	void *separation; /* owned by separate.c */
} SEEngineObj;

extern const NTypeInfo SEModelType, SEEngineType, SEDetailsType;

SEModelObj *se_model_new(void);
int se_model_add_region(SEModelObj *model, SERegion *region);
void se_region_free(SERegion *region);
int se_region_copy(SERegion *dst, const SERegion *src);

#define GET_ENGINE(obj) N_GET(SEEngineObj, engine, obj, SEEngineType, "not an engine")
#define GET_MODEL(obj) N_GET(SEModelObj, model, obj, SEModelType, "not a model")

/* Image helpers of learn.c that recognition and separation share. */
/* A resampled copy of a float image whose rows lie stride values apart: area average when shrinking, linear when growing. */
float *se_resample(const float *src, int sw, int sh, size_t stride, int dw, int dh);
/* The edge strength of each pixel (sum of the central differences). */
float *se_gradient(const float *src, int w, int h);
/* Count bytes as floats. */
float *se_bytes_float(const uint8_t *bytes, size_t count);
/* The image's grey levels as floats, width * height values. */
float *se_gray_float(const NImageObj *image);
/* The colour histogram bin of a pixel: two bits of each of red, green and blue. */
int se_color_bin(const NImageObj *image, uint32_t x, uint32_t y);
/* Grows (dilates) or shrinks (erodes) a 0/1 mask by one pixel, 3x3. */
int se_morph(uint8_t *mask, int w, int h, int grow);

/* Hooks of recognize.c and separate.c, called when an engine is freed. */
void se_recognition_free(SEEngineObj *engine);
void se_separation_free(SEEngineObj *engine);

#endif
