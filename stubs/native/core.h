/*
 * Stand-in for the native object core and the SentiSight engine that the C# wrapper (src/SentiSight) and
 * stubs/Neurotec call through DllImport("SentiSight"); built into libSentiSight.so. Written for
 * this repository from the callers: reference counted objects with types, named properties,
 * values, buffers, images, shapes, models and the engine.
 */
#ifndef SE_CORE_H
#define SE_CORE_H

#include <stddef.h>
#include <stdint.h>

#define N_API __attribute__((visibility("default")))

/* Result codes: zero or a positive count succeeds, a negative one fails (NResult.Check throws). */
#define N_OK 0
#define N_E_FAILED (-1)
#define N_E_ARGUMENT_NULL (-2)
#define N_E_ARGUMENT (-3)
#define N_E_ARGUMENT_OUT_OF_RANGE (-4)
#define N_E_INVALID_OPERATION (-5)
#define N_E_NOT_SUPPORTED (-6)
#define N_E_FORMAT (-7)
#define N_E_OUT_OF_MEMORY (-8)

typedef struct NObj NObj;

typedef struct NTypeInfo
{
	const char *name;
	void (*destroy)(NObj *obj);
	NObj *(*clone)(const NObj *obj);
	int (*get_property)(NObj *obj, const char *name, NObj **value);
	int (*set_property)(NObj *obj, const char *name, const NObj *value);
} NTypeInfo;

struct NObj
{
	const NTypeInfo *type;
	int refs; /* negative: a static object that is never freed */
};

typedef struct { double X, Y; } PointD;
typedef struct { int32_t Width, Height; } NSize;

/* Value kinds are the .NET TypeCode numbers. */
enum { NV_EMPTY = 0, NV_OBJECT = 1, NV_BOOLEAN = 3, NV_INT32 = 9, NV_UINT32 = 10, NV_INT64 = 11, NV_DOUBLE = 14, NV_STRING = 18 };

typedef struct
{
	NObj base;
	int kind;
	int64_t i;
	double d;
	char *s;
	NObj *o;
} NValueObj;

typedef struct
{
	NObj base;
	uint8_t *data;
	size_t size;
	int owns;
} NBufferObj;

/* Pixel formats: bytes per pixel, channels in R, G, B(, A) order. */
enum { NPF_UNDEFINED = 0, NPF_GRAYSCALE8U = 1, NPF_RGB8U = 2, NPF_RGBA8U = 3 };

typedef struct
{
	NObj base;
	int format;
	uint32_t width, height;
	size_t stride;
	float hres, vres;
	int aspect;
	uint8_t *data;
} NImageObj;

typedef struct
{
	NObj base;
	PointD *points;
	int count, capacity;
	double heading;
	int locked;
} SEShapeObj;

/* Types are static objects of the type NType, never freed. */
typedef struct
{
	NObj base;
	const NTypeInfo *info;
} NTypeObj;

#define N_TYPE_OF(function, info) \
	N_API int function(NObj **value) \
	{ \
		static NTypeObj type = { { &NTypeType, -1 }, &info }; \
		*value = &type.base; \
		return N_OK; \
	}

/* Declares name as obj seen as Type, or returns an argument error when obj is not of the type info. */
#define N_GET(Type, name, obj, info, message) \
	Type *name = (Type *)(obj); \
	if (!n_is(obj, &info)) \
		return n_error(N_E_ARGUMENT, message)

extern const NTypeInfo NTypeType, NValueType, NBufferType, NImageType, NModuleType, SEShapeType;

int n_error(int code, const char *message);
void *n_alloc(size_t size);
NObj *n_new(const NTypeInfo *type, size_t size);
NObj *n_ref(NObj *obj);
void n_unref(NObj *obj);
int n_is(const NObj *obj, const NTypeInfo *type);

NValueObj *n_value_new(int kind);
int n_value_equals(const NValueObj *a, const NValueObj *b);
int n_value_int(const NObj *value, int64_t *result);
int n_value_double(const NObj *value, double *result);
NBufferObj *n_buffer_new(size_t size);
int NBufferGet(NObj *obj, void **ptr, size_t *size);
NImageObj *n_image_new(int format, uint32_t width, uint32_t height);
int n_image_bpp(int format);
/* A grayscale copy of any image, one byte a pixel, width * height bytes. */
uint8_t *n_image_gray(const NImageObj *image);

SEShapeObj *se_shape_new(void);
int se_shape_add(SEShapeObj *shape, PointD point);
PointD se_shape_center(const SEShapeObj *shape);
int se_shape_is_valid(const SEShapeObj *shape);
/* Positive inside, negative outside; the distance to the outline when measure is set. */
double se_shape_test(const SEShapeObj *shape, PointD point, int measure);

#endif
