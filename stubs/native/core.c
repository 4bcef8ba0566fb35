/*
 * Stand-in: the native object core that stubs/Neurotec calls (objects with reference counts and
 * types, named properties, errors, values, buffers and images). Written for this repository.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "core.h"

static __thread char last_error[256];

int n_error(int code, const char *message)
{
	snprintf(last_error, sizeof(last_error), "%s", message);
	return code;
}

N_API const char *NErrorGetLast(void)
{
	return last_error;
}

void *n_alloc(size_t size)
{
	return calloc(1, size ? size : 1);
}

N_API void NFree(void *ptr)
{
	free(ptr);
}

NObj *n_new(const NTypeInfo *type, size_t size)
{
	NObj *obj = n_alloc(size);
	if (obj)
	{
		obj->type = type;
		obj->refs = 1;
	}
	return obj;
}

NObj *n_ref(NObj *obj)
{
	if (obj && obj->refs >= 0)
		__atomic_add_fetch(&obj->refs, 1, __ATOMIC_SEQ_CST);
	return obj;
}

void n_unref(NObj *obj)
{
	if (!obj || obj->refs < 0)
		return;
	if (__atomic_sub_fetch(&obj->refs, 1, __ATOMIC_SEQ_CST) == 0)
	{
		if (obj->type->destroy)
			obj->type->destroy(obj);
		free(obj);
	}
}

int n_is(const NObj *obj, const NTypeInfo *type)
{
	return obj && obj->type == type;
}

N_API NObj *NObjectRef(NObj *obj)
{
	return n_ref(obj);
}

N_API void NObjectUnref(NObj *obj)
{
	n_unref(obj);
}

N_API int NObjectGetTypeName(NObj *obj, const char **name)
{
	if (!obj || !name)
		return n_error(N_E_ARGUMENT_NULL, "object is null");
	*name = obj->type->name;
	return N_OK;
}

N_API int NObjectClone(NObj *obj, NObj **clone)
{
	if (!obj || !clone)
		return n_error(N_E_ARGUMENT_NULL, "object is null");
	if (!obj->type->clone)
		return n_error(N_E_NOT_SUPPORTED, "object can not be cloned");
	*clone = obj->type->clone(obj);
	return *clone ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

N_API int NObjectGetProperty(NObj *obj, const char *name, NObj **value)
{
	if (!obj || !name || !value)
		return n_error(N_E_ARGUMENT_NULL, "object, name or value is null");
	if (!obj->type->get_property)
		return n_error(N_E_ARGUMENT, "object has no properties");
	*value = NULL;
	return obj->type->get_property(obj, name, value);
}

N_API int NObjectSetProperty(NObj *obj, const char *name, NObj *value)
{
	if (!obj || !name || !value)
		return n_error(N_E_ARGUMENT_NULL, "object, name or value is null");
	if (!n_is(value, &NValueType))
		return n_error(N_E_ARGUMENT, "value is not an NValue");
	if (!obj->type->set_property)
		return n_error(N_E_ARGUMENT, "object has no properties");
	return obj->type->set_property(obj, name, value);
}

/* Types are static objects of the type NType. */

const NTypeInfo NTypeType = { "NType" };
const NTypeInfo NModuleType = { "NModule" };

N_API int NTypeGetName(NObj *type, const char **name)
{
	if (!n_is(type, &NTypeType) || !name)
		return n_error(N_E_ARGUMENT, "not a type");
	*name = ((NTypeObj *)type)->info->name;
	return N_OK;
}

N_TYPE_OF(NTypeTypeOf, NTypeType)
N_TYPE_OF(NModuleTypeOf, NModuleType)
N_TYPE_OF(NValueTypeOf, NValueType)
N_TYPE_OF(NBufferTypeOf, NBufferType)
N_TYPE_OF(NImageTypeOf, NImageType)

/* Values */

static void value_destroy(NObj *obj)
{
	NValueObj *value = (NValueObj *)obj;
	free(value->s);
	n_unref(value->o);
}

static NObj *value_clone(const NObj *obj)
{
	const NValueObj *value = (const NValueObj *)obj;
	NValueObj *clone = n_value_new(value->kind);
	if (clone)
	{
		clone->i = value->i;
		clone->d = value->d;
		clone->s = value->s ? strdup(value->s) : NULL;
		clone->o = n_ref(value->o);
	}
	return &clone->base;
}

const NTypeInfo NValueType = { "NValue", value_destroy, value_clone };

NValueObj *n_value_new(int kind)
{
	NValueObj *value = (NValueObj *)n_new(&NValueType, sizeof(NValueObj));
	if (value)
		value->kind = kind;
	return value;
}

int n_value_equals(const NValueObj *a, const NValueObj *b)
{
	if (!a || !b)
		return a == b;
	switch (a->kind)
	{
	case NV_STRING:
		return b->kind == NV_STRING && strcmp(a->s, b->s) == 0;
	case NV_OBJECT:
		return b->kind == NV_OBJECT && a->o == b->o;
	case NV_DOUBLE:
		return b->kind == NV_DOUBLE && a->d == b->d;
	default:
		return a->kind == b->kind && a->i == b->i;
	}
}

int n_value_int(const NObj *value, int64_t *result)
{
	const NValueObj *v = (const NValueObj *)value;
	if (v->kind == NV_DOUBLE)
		*result = (int64_t)v->d;
	else if (v->kind == NV_STRING || v->kind == NV_OBJECT || v->kind == NV_EMPTY)
		return n_error(N_E_ARGUMENT, "value is not a number");
	else
		*result = v->i;
	return N_OK;
}

int n_value_double(const NObj *value, double *result)
{
	const NValueObj *v = (const NValueObj *)value;
	int64_t i;
	if (v->kind == NV_DOUBLE)
	{
		*result = v->d;
		return N_OK;
	}
	if (n_value_int(value, &i) < 0)
		return N_E_ARGUMENT;
	*result = (double)i;
	return N_OK;
}

N_API int NValueCreate(int kind, int64_t i, double d, const char *s, NObj *o, NObj **value)
{
	NValueObj *result;
	if (!value)
		return n_error(N_E_ARGUMENT_NULL, "value is null");
	if ((kind == NV_STRING && !s) || (kind == NV_OBJECT && !o))
		return n_error(N_E_ARGUMENT_NULL, "value content is null");
	result = n_value_new(kind);
	if (!result)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	result->i = i;
	result->d = d;
	result->s = s ? strdup(s) : NULL;
	result->o = n_ref(o);
	*value = &result->base;
	return N_OK;
}

N_API int NValueGet(NObj *obj, int *kind, int64_t *i, double *d, const char **s, NObj **o)
{
	NValueObj *value = (NValueObj *)obj;
	if (!n_is(obj, &NValueType))
		return n_error(N_E_ARGUMENT, "not a value");
	*kind = value->kind;
	*i = value->i;
	*d = value->d;
	*s = value->s;
	*o = n_ref(value->o);
	return N_OK;
}

/* Buffers */

static void buffer_destroy(NObj *obj)
{
	NBufferObj *buffer = (NBufferObj *)obj;
	if (buffer->owns)
		free(buffer->data);
}

const NTypeInfo NBufferType = { "NBuffer", buffer_destroy };

NBufferObj *n_buffer_new(size_t size)
{
	NBufferObj *buffer = (NBufferObj *)n_new(&NBufferType, sizeof(NBufferObj));
	if (!buffer)
		return NULL;
	buffer->data = n_alloc(size);
	buffer->size = size;
	buffer->owns = 1;
	if (!buffer->data)
	{
		free(buffer);
		return NULL;
	}
	return buffer;
}

N_API int NBufferCreateFromMemory(void *ptr, size_t size, int owns, NObj **buffer)
{
	NBufferObj *result;
	if (!ptr && size)
		return n_error(N_E_ARGUMENT_NULL, "ptr is null");
	result = (NBufferObj *)n_new(&NBufferType, sizeof(NBufferObj));
	if (!result)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	result->data = ptr;
	result->size = size;
	result->owns = owns;
	*buffer = &result->base;
	return N_OK;
}

N_API int NBufferGet(NObj *obj, void **ptr, size_t *size)
{
	N_GET(NBufferObj, buffer, obj, NBufferType, "not a buffer");
	*ptr = buffer->data;
	*size = buffer->size;
	return N_OK;
}

/* Images */

int n_image_bpp(int format)
{
	switch (format)
	{
	case NPF_GRAYSCALE8U: return 1;
	case NPF_RGB8U: return 3;
	case NPF_RGBA8U: return 4;
	default: return 0;
	}
}

static void image_destroy(NObj *obj)
{
	free(((NImageObj *)obj)->data);
}

static NObj *image_clone(const NObj *obj)
{
	const NImageObj *image = (const NImageObj *)obj;
	NImageObj *clone = n_image_new(image->format, image->width, image->height);
	if (clone)
	{
		memcpy(clone->data, image->data, image->stride * image->height);
		clone->hres = image->hres;
		clone->vres = image->vres;
		clone->aspect = image->aspect;
	}
	return &clone->base;
}

const NTypeInfo NImageType = { "NImage", image_destroy, image_clone };

NImageObj *n_image_new(int format, uint32_t width, uint32_t height)
{
	NImageObj *image;
	if (!n_image_bpp(format))
		return NULL;
	image = (NImageObj *)n_new(&NImageType, sizeof(NImageObj));
	if (!image)
		return NULL;
	image->format = format;
	image->width = width;
	image->height = height;
	image->stride = ((size_t)width * n_image_bpp(format) + 3) & ~(size_t)3;
	image->hres = image->vres = 96;
	image->data = n_alloc(image->stride * height);
	if (!image->data)
	{
		free(image);
		return NULL;
	}
	return image;
}

uint8_t *n_image_gray(const NImageObj *image)
{
	uint8_t *gray = malloc((size_t)image->width * image->height + 1);
	int bpp = n_image_bpp(image->format);
	uint32_t x, y;
	if (!gray)
		return NULL;
	for (y = 0; y < image->height; y++)
	{
		const uint8_t *row = image->data + y * image->stride;
		uint8_t *out = gray + (size_t)y * image->width;
		for (x = 0; x < image->width; x++, row += bpp)
			out[x] = bpp == 1 ? row[0] : (uint8_t)((row[0] * 77 + row[1] * 150 + row[2] * 29) >> 8);
	}
	return gray;
}

N_API int NImageCreate(int format, uint32_t width, uint32_t height, NObj **image)
{
	if (!image)
		return n_error(N_E_ARGUMENT_NULL, "image is null");
	if (!n_image_bpp(format))
		return n_error(N_E_ARGUMENT, "unknown pixel format");
	*image = (NObj *)n_image_new(format, width, height);
	return *image ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

N_API int NImageGetInfo(NObj *obj, int *format, uint32_t *width, uint32_t *height, size_t *stride, void **data)
{
	N_GET(NImageObj, image, obj, NImageType, "not an image");
	*format = image->format;
	*width = image->width;
	*height = image->height;
	*stride = image->stride;
	*data = image->data;
	return N_OK;
}

N_API int NImageGetResolution(NObj *obj, float *hres, float *vres, int *aspect)
{
	N_GET(NImageObj, image, obj, NImageType, "not an image");
	*hres = image->hres;
	*vres = image->vres;
	*aspect = image->aspect;
	return N_OK;
}

N_API int NImageSetResolution(NObj *obj, float hres, float vres, int aspect)
{
	N_GET(NImageObj, image, obj, NImageType, "not an image");
	image->hres = hres;
	image->vres = vres;
	image->aspect = aspect;
	return N_OK;
}
