/*
 * Stand-in: SEModel, the regions learned for one object, saved to and loaded from bytes.
 * Written for this repository.
 */
#include <stdlib.h>
#include <string.h>
#include "engine.h"

void se_region_free(SERegion *region)
{
	free(region->gray);
	free(region->mask);
	free(region->points);
	memset(region, 0, sizeof(*region));
}

int se_region_copy(SERegion *dst, const SERegion *src)
{
	size_t pixels = (size_t)src->width * src->height;
	*dst = *src;
	dst->gray = malloc(pixels + 1);
	dst->mask = malloc(pixels + 1);
	dst->points = malloc(src->point_count * sizeof(PointD) + 1);
	if (!dst->gray || !dst->mask || !dst->points)
	{
		se_region_free(dst);
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	}
	memcpy(dst->gray, src->gray, pixels);
	memcpy(dst->mask, src->mask, pixels);
	memcpy(dst->points, src->points, src->point_count * sizeof(PointD));
	return N_OK;
}

static void model_clear(SEModelObj *model)
{
	int i;
	for (i = 0; i < model->count; i++)
		se_region_free(&model->regions[i]);
	free(model->regions);
	free(model->general);
	model->regions = NULL;
	model->general = NULL;
	model->count = model->capacity = model->general_count = 0;
	model->generalized = 0;
}

static void model_destroy(NObj *obj)
{
	model_clear((SEModelObj *)obj);
}

static NObj *model_clone(const NObj *obj)
{
	const SEModelObj *model = (const SEModelObj *)obj;
	SEModelObj *clone = se_model_new();
	int i;
	if (!clone)
		return NULL;
	for (i = 0; i < model->count; i++)
	{
		SERegion region;
		if (se_region_copy(&region, &model->regions[i]) < 0 || se_model_add_region(clone, &region) < 0)
		{
			n_unref(&clone->base);
			return NULL;
		}
	}
	clone->general = malloc(model->general_count * sizeof(int) + 1);
	if (clone->general)
		memcpy(clone->general, model->general, model->general_count * sizeof(int));
	clone->general_count = model->general_count;
	clone->generalized = model->generalized;
	clone->next_id = model->next_id;
	return &clone->base;
}

const NTypeInfo SEModelType = { "SEModel", model_destroy, model_clone };

N_TYPE_OF(SEModelTypeOf, SEModelType)

SEModelObj *se_model_new(void)
{
	SEModelObj *model = (SEModelObj *)n_new(&SEModelType, sizeof(SEModelObj));
	if (model)
		model->next_id = 1;
	return model;
}

/* Takes over the region's memory; the model is no longer generalized. */
int se_model_add_region(SEModelObj *model, SERegion *region)
{
	if (model->count == model->capacity)
	{
		int capacity = model->capacity ? model->capacity * 2 : 8;
		SERegion *regions = realloc(model->regions, capacity * sizeof(SERegion));
		if (!regions)
			return n_error(N_E_OUT_OF_MEMORY, "out of memory");
		model->regions = regions;
		model->capacity = capacity;
	}
	model->regions[model->count++] = *region;
	if (region->id >= model->next_id)
		model->next_id = region->id + 1;
	model->generalized = 0;
	return N_OK;
}

/* Serialized form: "SEM1", next id, generalized flag, the regions (each with its learned scale last),
 * the generalized indexes. */

typedef struct
{
	uint8_t *data;
	size_t size, pos;
} Stream;

static int put(Stream *s, const void *data, size_t size)
{
	if (s->data)
	{
		if (s->pos + size > s->size)
			return 0;
		memcpy(s->data + s->pos, data, size);
	}
	s->pos += size;
	return 1;
}

static int get(Stream *s, void *data, size_t size)
{
	if (s->pos + size > s->size)
		return 0;
	memcpy(data, s->data + s->pos, size);
	s->pos += size;
	return 1;
}

static int model_write(const SEModelObj *model, Stream *s)
{
	int32_t header[3] = { (int32_t)model->next_id, model->generalized, model->count };
	int ok = put(s, "SEM1", 4) && put(s, header, sizeof(header));
	int i;
	for (i = 0; ok && i < model->count; i++)
	{
		const SERegion *r = &model->regions[i];
		int32_t fields[5] = { (int32_t)r->id, r->quality, r->width, r->height, r->point_count };
		size_t pixels = (size_t)r->width * r->height;
		ok = put(s, fields, sizeof(fields)) && put(s, r->gray, pixels) && put(s, r->mask, pixels)
			&& put(s, r->points, r->point_count * sizeof(PointD)) && put(s, r->hist, sizeof(r->hist)) && put(s, &r->scale, sizeof(r->scale));
	}
	return ok && put(s, &model->general_count, sizeof(int32_t)) && put(s, model->general, model->general_count * sizeof(int32_t));
}

static int model_read(SEModelObj *model, Stream *s)
{
	int32_t header[3], general_count, i;
	char magic[4];
	if (!get(s, magic, 4) || memcmp(magic, "SEM1", 4) || !get(s, header, sizeof(header)) || header[2] < 0)
		return n_error(N_E_FORMAT, "not a model");
	for (i = 0; i < header[2]; i++)
	{
		SERegion r;
		int32_t fields[5];
		size_t pixels;
		memset(&r, 0, sizeof(r));
		if (!get(s, fields, sizeof(fields)) || fields[2] <= 0 || fields[3] <= 0 || fields[4] < 0
			|| (size_t)fields[2] * fields[3] > s->size || (size_t)fields[4] * sizeof(PointD) > s->size)
			return n_error(N_E_FORMAT, "model data is damaged");
		r.id = (uint32_t)fields[0];
		r.quality = (uint8_t)fields[1];
		r.width = fields[2];
		r.height = fields[3];
		r.point_count = fields[4];
		pixels = (size_t)r.width * r.height;
		r.gray = malloc(pixels);
		r.mask = malloc(pixels);
		r.points = malloc(r.point_count * sizeof(PointD) + 1);
		if (!r.gray || !r.mask || !r.points || !get(s, r.gray, pixels) || !get(s, r.mask, pixels)
			|| !get(s, r.points, r.point_count * sizeof(PointD)) || !get(s, r.hist, sizeof(r.hist))
			|| !get(s, &r.scale, sizeof(r.scale)) || !(r.scale > 0) || se_model_add_region(model, &r) < 0)
		{
			se_region_free(&r);
			return n_error(N_E_FORMAT, "model data is damaged");
		}
	}
	if (!get(s, &general_count, sizeof(general_count)) || general_count < 0 || general_count > model->count)
		return n_error(N_E_FORMAT, "model data is damaged");
	model->general = malloc(general_count * sizeof(int32_t) + 1);
	if (!model->general || !get(s, model->general, general_count * sizeof(int32_t)))
		return n_error(N_E_FORMAT, "model data is damaged");
	model->general_count = general_count;
	for (i = 0; i < general_count; i++)
		if (model->general[i] < 0 || model->general[i] >= model->count)
			return n_error(N_E_FORMAT, "model data is damaged");
	model->next_id = (uint32_t)header[0];
	model->generalized = header[1] != 0;
	return N_OK;
}

static int model_load(SEModelObj *model, const uint8_t *data, size_t size, size_t *used)
{
	Stream s = { (uint8_t *)data, size, 0 };
	int result;
	if (!data)
		return n_error(N_E_ARGUMENT_NULL, "buffer is null");
	model_clear(model);
	result = model_read(model, &s);
	if (result < 0)
	{
		model_clear(model);
		return result;
	}
	*used = s.pos;
	return N_OK;
}

N_API int SEModelIsEmpty(NObj *obj, int *value)
{
	GET_MODEL(obj);
	*value = model->count == 0;
	return N_OK;
}

N_API int SEModelIsLocked(NObj *obj, int *value)
{
	GET_MODEL(obj);
	(void)model;
	*value = 0;
	return N_OK;
}

N_API int SEModelIsGeneralized(NObj *obj, int *value)
{
	GET_MODEL(obj);
	*value = model->generalized;
	return N_OK;
}

N_API int SEModelClear(NObj *obj)
{
	GET_MODEL(obj);
	model_clear(model);
	model->next_id = 1;
	return N_OK;
}

N_API int SEModelGetQuality(NObj *obj, uint32_t refId, uint8_t *value)
{
	int i;
	GET_MODEL(obj);
	for (i = 0; i < model->count; i++)
		if (model->regions[i].id == refId)
		{
			*value = model->regions[i].quality;
			return N_OK;
		}
	return n_error(N_E_ARGUMENT, "no region has this reference id");
}

N_API int SEModelLoadFromMemoryEx(NObj *obj, const uint8_t *buffer, size_t size, uint32_t flags, size_t *used)
{
	GET_MODEL(obj);
	(void)flags;
	return model_load(model, buffer, size, used);
}

N_API int SEModelLoadFromMemoryN(NObj *obj, NObj *buffer, uint32_t flags, size_t *used)
{
	void *data;
	size_t size;
	GET_MODEL(obj);
	(void)flags;
	if (NBufferGet(buffer, &data, &size) < 0)
		return N_E_ARGUMENT;
	return model_load(model, data, size, used);
}

N_API int SEModelSaveToMemoryN(NObj *obj, uint32_t flags, NObj **buffer)
{
	Stream s = { NULL, 0, 0 };
	NBufferObj *result;
	GET_MODEL(obj);
	(void)flags;
	model_write(model, &s);
	result = n_buffer_new(s.pos);
	if (!result)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	s.data = result->data;
	s.size = result->size;
	s.pos = 0;
	model_write(model, &s);
	*buffer = &result->base;
	return N_OK;
}
