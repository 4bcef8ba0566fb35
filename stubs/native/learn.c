/*
 * Stand-in: learning of image regions into models (a grey template with its mask, outline and colour
 * histogram per region), their removal and generalization, and the image helpers that recognition
 * and separation share. Written for this repository.
 */
#include <math.h>
#include <stdlib.h>
#include <string.h>
#include "engine.h"

/* Longest template side by learning mode (low profile, high profile, high profile extended). */
static const int template_sides[] = { 24, 32, 48 };

/* Generalization keeps at most this many templates of a model for recognition. */
#define SE_GENERAL_MAX 6

/* Image helpers */

/* One row or column of sn values sstep apart into dn values dstep apart. */
static void resample_line(const float *src, int sn, size_t sstep, float *dst, int dn, size_t dstep)
{
	double ratio = (double)sn / dn;
	int i, j;
	for (i = 0; i < dn; i++)
	{
		if (ratio > 1)
		{
			double a = i * ratio, b = a + ratio, sum = 0;
			for (j = (int)a; j < sn && j < b; j++)
				sum += ((b < j + 1 ? b : j + 1) - (a > j ? a : j)) * src[j * sstep];
			dst[i * dstep] = (float)(sum / ratio);
		}
		else
		{
			double p = (i + 0.5) * ratio - 0.5, t;
			int j0, j1;
			j = (int)floor(p);
			t = p - j;
			j0 = j < 0 ? 0 : j > sn - 1 ? sn - 1 : j;
			j1 = j + 1 > sn - 1 ? sn - 1 : j + 1 < 0 ? 0 : j + 1;
			dst[i * dstep] = (float)(src[j0 * sstep] * (1 - t) + src[j1 * sstep] * t);
		}
	}
}

float *se_resample(const float *src, int sw, int sh, size_t stride, int dw, int dh)
{
	float *rows = malloc((size_t)dw * sh * sizeof(float)), *dst = malloc((size_t)dw * dh * sizeof(float) + 1);
	int i;
	if (!rows || !dst)
	{
		free(rows);
		free(dst);
		return NULL;
	}
	for (i = 0; i < sh; i++)
		resample_line(src + i * stride, sw, 1, rows + (size_t)i * dw, dw, 1);
	for (i = 0; i < dw; i++)
		resample_line(rows + i, sh, dw, dst + i, dh, dw);
	free(rows);
	return dst;
}

float *se_gradient(const float *src, int w, int h)
{
	float *dst = malloc((size_t)w * h * sizeof(float) + 1);
	int x, y;
	if (!dst)
		return NULL;
	for (y = 0; y < h; y++)
	{
		const float *up = src + (size_t)(y > 0 ? y - 1 : y) * w, *down = src + (size_t)(y < h - 1 ? y + 1 : y) * w, *row = src + (size_t)y * w;
		for (x = 0; x < w; x++)
			dst[(size_t)y * w + x] = (fabsf(row[x < w - 1 ? x + 1 : x] - row[x > 0 ? x - 1 : x]) + fabsf(down[x] - up[x])) / 2;
	}
	return dst;
}

float *se_bytes_float(const uint8_t *bytes, size_t count)
{
	float *result = malloc(count * sizeof(float) + 1);
	size_t i;
	if (result)
		for (i = 0; i < count; i++)
			result[i] = bytes[i];
	return result;
}

float *se_gray_float(const NImageObj *image)
{
	uint8_t *gray = n_image_gray(image);
	float *result = gray ? se_bytes_float(gray, (size_t)image->width * image->height) : NULL;
	free(gray);
	return result;
}

int se_color_bin(const NImageObj *image, uint32_t x, uint32_t y)
{
	const uint8_t *p = image->data + y * image->stride + x * n_image_bpp(image->format);
	if (image->format == NPF_GRAYSCALE8U)
		return (p[0] >> 6) * 21;
	return (p[0] >> 6) << 4 | (p[1] >> 6) << 2 | p[2] >> 6;
}

int se_morph(uint8_t *mask, int w, int h, int grow)
{
	uint8_t *copy = malloc((size_t)w * h + 1);
	int x, y, dx, dy;
	if (!copy)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	memcpy(copy, mask, (size_t)w * h);
	for (y = 0; y < h; y++)
		for (x = 0; x < w; x++)
		{
			int value = !grow;
			for (dy = -1; dy <= 1; dy++)
				for (dx = -1; dx <= 1; dx++)
				{
					int px = x + dx, py = y + dy;
					/* outside the image counts as not in the mask */
					int in = px >= 0 && py >= 0 && px < w && py < h && copy[(size_t)py * w + px];
					value = grow ? value || in : value && in;
				}
			mask[(size_t)y * w + x] = (uint8_t)value;
		}
	free(copy);
	return N_OK;
}

/* Learning */

static int compare_points(const void *a, const void *b)
{
	const PointD *p = a, *q = b;
	return p->X != q->X ? (p->X < q->X ? -1 : 1) : (p->Y < q->Y ? -1 : p->Y > q->Y);
}

static double cross(PointD o, PointD a, PointD b)
{
	return (a.X - o.X) * (b.Y - o.Y) - (a.Y - o.Y) * (b.X - o.X);
}

/* The convex hull of the corners of the mask's pixels inside the box (monotone chain); returns the point count. */
static int mask_hull(const uint8_t *in, int w, int x0, int y0, int x1, int y1, PointD **result)
{
	PointD *points = malloc((size_t)(y1 - y0 + 1) * 4 * sizeof(PointD)), *hull;
	int n = 0, k = 0, x, y, i, lower;
	if (!points)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	for (y = y0; y <= y1; y++)
	{
		int left = -1, right = -1;
		for (x = x0; x <= x1; x++)
			if (in[(size_t)y * w + x])
			{
				if (left < 0)
					left = x;
				right = x;
			}
		if (left < 0)
			continue;
		points[n++] = (PointD){ left, y };
		points[n++] = (PointD){ left, y + 1 };
		points[n++] = (PointD){ right + 1, y };
		points[n++] = (PointD){ right + 1, y + 1 };
	}
	qsort(points, n, sizeof(PointD), compare_points);
	hull = malloc((size_t)(2 * n + 1) * sizeof(PointD));
	if (!hull)
	{
		free(points);
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	}
	for (i = 0; i < n; i++)
	{
		while (k >= 2 && cross(hull[k - 2], hull[k - 1], points[i]) <= 0)
			k--;
		hull[k++] = points[i];
	}
	for (i = n - 2, lower = k + 1; i >= 0; i--)
	{
		while (k >= lower && cross(hull[k - 2], hull[k - 1], points[i]) <= 0)
			k--;
		hull[k++] = points[i];
	}
	free(points);
	*result = hull;
	return k - 1;
}

/* How much the masked template says through the given features: the grey levels' standard deviation, the mean edge strength or both. */
static double template_contrast(const float *gray, const uint8_t *mask, int w, int h, int features)
{
	size_t count = (size_t)w * h, i;
	float *edges = se_gradient(gray, w, h);
	double n = 0, sum = 0, squares = 0, edge = 0, blob, shape;
	if (!edges)
		return 0;
	for (i = 0; i < count; i++)
		if (mask[i])
		{
			n++;
			sum += gray[i];
			squares += (double)gray[i] * gray[i];
			edge += edges[i];
		}
	free(edges);
	if (n < 16)
		return 0;
	blob = sqrt(fmax(0, squares / n - (sum / n) * (sum / n)));
	shape = edge / n;
	return features == SE_FEATURE_BLOB ? blob : features == SE_FEATURE_SHAPE ? shape : (blob + shape) / 2;
}

/* Learns the pixels of the image that lie in the mask and in the shape (either may be missing) as one region. */
static int learn_region(SEEngineObj *engine, SEModelObj *model, const NImageObj *image, const NImageObj *mask,
	const SEShapeObj *shape, uint32_t *refId, int *status)
{
	int w = (int)image->width, h = (int)image->height, x, y, x0 = w, y0 = h, x1 = -1, y1 = -1, tw, th, side, result = N_OK;
	int mode = (int)engine->props[P_LRN_MODE];
	size_t i, count = (size_t)w * h;
	uint8_t *in = malloc(count + 1);
	float *gray = NULL, *crop = NULL, *cut = NULL, *tmask = NULL;
	double scale, contrast, left = INFINITY, right = -INFINITY, top = INFINITY, bottom = -INFINITY;
	SERegion region;
	memset(&region, 0, sizeof(region));
	*refId = 0;
	*status = SE_OK;
	if (!in)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	if (shape && !se_shape_is_valid(shape))
	{
		*status = SE_SHAPE_NOT_VALID;
		goto done;
	}
	memset(in, 1, count);
	if (mask)
	{
		uint8_t *levels = n_image_gray(mask);
		int any = 0;
		if (!levels)
		{
			result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
			goto done;
		}
		for (i = 0; i < count; i++)
			any |= in[i] = levels[i] >= 128;
		free(levels);
		if (!any)
		{
			*status = SE_MASK_IS_EMPTY;
			goto done;
		}
		if (engine->props[P_ENHANCE_MASK] && (se_morph(in, w, h, 1) < 0 || se_morph(in, w, h, 0) < 0))
		{
			result = N_E_OUT_OF_MEMORY;
			goto done;
		}
	}
	if (shape)
		for (i = 0; i < (size_t)shape->count; i++)
		{
			left = fmin(left, shape->points[i].X);
			right = fmax(right, shape->points[i].X);
			top = fmin(top, shape->points[i].Y);
			bottom = fmax(bottom, shape->points[i].Y);
		}
	for (y = 0; y < h; y++)
		for (x = 0; x < w; x++)
		{
			uint8_t *p = &in[(size_t)y * w + x];
			if (*p && shape && (x + 0.5 < left || x + 0.5 > right || y + 0.5 < top || y + 0.5 > bottom
				|| se_shape_test(shape, (PointD){ x + 0.5, y + 0.5 }, 0) <= 0))
				*p = 0;
			if (*p)
			{
				x0 = x < x0 ? x : x0;
				x1 = x > x1 ? x : x1;
				y0 = y < y0 ? y : y0;
				y1 = y > y1 ? y : y1;
			}
		}
	if (x1 < 0)
	{
		*status = SE_NOTHING_TO_LEARN;
		goto done;
	}
	/* the box of the region, scaled by the rescale factor and no larger than the mode's template side */
	side = template_sides[mode < 0 ? 0 : mode > 2 ? 2 : mode];
	scale = fmin(engine->props[P_LRN_IMAGE_RESCALE_FACTOR], (double)side / (x1 - x0 + 1 > y1 - y0 + 1 ? x1 - x0 + 1 : y1 - y0 + 1));
	tw = (int)lround((x1 - x0 + 1) * scale);
	th = (int)lround((y1 - y0 + 1) * scale);
	if (tw < 4 || th < 4)
	{
		*status = SE_NOTHING_TO_LEARN;
		goto done;
	}
	gray = se_gray_float(image);
	cut = malloc((size_t)(x1 - x0 + 1) * (y1 - y0 + 1) * sizeof(float));
	if (!gray || !cut)
	{
		result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		goto done;
	}
	crop = se_resample(gray + (size_t)y0 * w + x0, x1 - x0 + 1, y1 - y0 + 1, w, tw, th);
	for (y = y0; y <= y1; y++)
		for (x = x0; x <= x1; x++)
			cut[(size_t)(y - y0) * (x1 - x0 + 1) + x - x0] = in[(size_t)y * w + x];
	tmask = se_resample(cut, x1 - x0 + 1, y1 - y0 + 1, x1 - x0 + 1, tw, th);
	region.width = tw;
	region.height = th;
	region.scale = (float)((double)tw / (x1 - x0 + 1));
	region.gray = malloc((size_t)tw * th);
	region.mask = malloc((size_t)tw * th);
	if (!crop || !tmask || !region.gray || !region.mask)
	{
		result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		goto done;
	}
	for (i = 0; i < (size_t)tw * th; i++)
	{
		region.gray[i] = (uint8_t)lround(fmin(255, fmax(0, crop[i])));
		region.mask[i] = tmask[i] >= 0.5f;
	}
	contrast = template_contrast(crop, region.mask, tw, th, (int)engine->props[P_LRN_FEATURE_TYPE]);
	if (contrast < 2)
	{
		*status = SE_NOTHING_TO_LEARN;
		goto done;
	}
	region.quality = (uint8_t)fmin(100, lround(contrast * 2.5));
	/* the outline: the shape's points or the hull of the mask, in template coordinates */
	if (shape)
	{
		region.points = malloc((size_t)shape->count * sizeof(PointD) + 1);
		region.point_count = region.points ? shape->count : 0;
		memcpy(region.points, shape->points, (size_t)region.point_count * sizeof(PointD));
	}
	else
		region.point_count = mask_hull(in, w, x0, y0, x1, y1, &region.points);
	if (region.point_count <= 0)
	{
		result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		goto done;
	}
	for (i = 0; i < (size_t)region.point_count; i++)
	{
		region.points[i].X = (region.points[i].X - x0) * tw / (x1 - x0 + 1);
		region.points[i].Y = (region.points[i].Y - y0) * th / (y1 - y0 + 1);
	}
	if (engine->props[P_LRN_USE_COLOR])
	{
		double n = 0;
		for (y = y0; y <= y1; y++)
			for (x = x0; x <= x1; x++)
				if (in[(size_t)y * w + x])
				{
					region.hist[se_color_bin(image, x, y)]++;
					n++;
				}
		for (i = 0; i < SE_HIST_BINS; i++)
			region.hist[i] /= n;
	}
	region.id = model->next_id;
	result = se_model_add_region(model, &region);
	if (result >= 0)
	{
		*refId = region.id;
		region.gray = region.mask = NULL;
		region.points = NULL;
	}
done:
	se_region_free(&region);
	free(in);
	free(gray);
	free(crop);
	free(cut);
	free(tmask);
	if (result >= 0 && *status != SE_OK)
		*refId = 0;
	return result;
}

N_API int SELrnAddToModelEx(NObj *hEngine, NObj *hModel, NObj *hImage, int count, NObj **masks, NObj **shapes,
	uint32_t *refIds, int *statuses)
{
	const NImageObj *image = (const NImageObj *)hImage;
	int i, result = N_OK;
	GET_ENGINE(hEngine);
	GET_MODEL(hModel);
	if (!n_is(hImage, &NImageType))
		return n_error(N_E_ARGUMENT, "not an image");
	if (count < 0 || (count > 0 && (!refIds || !statuses)))
		return n_error(N_E_ARGUMENT, "count or result arrays are wrong");
	for (i = 0; i < count; i++)
	{
		NObj *mask = masks ? masks[i] : NULL, *shape = shapes ? shapes[i] : NULL;
		if (mask && (!n_is(mask, &NImageType) || ((NImageObj *)mask)->width != image->width || ((NImageObj *)mask)->height != image->height))
			return n_error(N_E_ARGUMENT, "a mask is not an image of the image's size");
		if (shape && !n_is(shape, &SEShapeType))
			return n_error(N_E_ARGUMENT, "not a shape");
	}
	for (i = 0; i < count && result >= 0; i++)
		result = learn_region(engine, model, image, masks ? (NImageObj *)masks[i] : NULL,
			shapes ? (SEShapeObj *)shapes[i] : NULL, &refIds[i], &statuses[i]);
	return result;
}

N_API int SELrnAddToModel(NObj *hEngine, NObj *hModel, NObj *hImage, uint32_t *refId, int *status)
{
	return SELrnAddToModelEx(hEngine, hModel, hImage, 1, NULL, NULL, refId, status);
}

N_API int SELrnRemoveFromModel(NObj *hEngine, NObj *hModel, uint32_t refId)
{
	int i;
	GET_ENGINE(hEngine);
	GET_MODEL(hModel);
	(void)engine;
	for (i = 0; i < model->count; i++)
		if (model->regions[i].id == refId)
		{
			se_region_free(&model->regions[i]);
			memmove(model->regions + i, model->regions + i + 1, (model->count - i - 1) * sizeof(SERegion));
			model->count--;
			model->general_count = 0;
			model->generalized = 0;
			return N_OK;
		}
	return n_error(N_E_ARGUMENT, "no region has this reference id");
}

/* How alike two templates are: the correlation of their grey levels where both masks hold, b resampled to a's size. */
static double region_similarity(const SERegion *a, const SERegion *b)
{
	size_t count = (size_t)b->width * b->height, i;
	float *levels = se_bytes_float(b->gray, count), *mask = se_bytes_float(b->mask, count), *bl = NULL, *bm = NULL;
	double n = 0, sa = 0, sb = 0, saa = 0, sbb = 0, sab = 0, va, vb, result = 0;
	if (levels && mask)
	{
		bl = se_resample(levels, b->width, b->height, b->width, a->width, a->height);
		bm = se_resample(mask, b->width, b->height, b->width, a->width, a->height);
	}
	if (bl && bm)
	{
		for (i = 0; i < (size_t)a->width * a->height; i++)
			if (a->mask[i] && bm[i] >= 0.5f)
			{
				n++;
				sa += a->gray[i];
				sb += bl[i];
				saa += (double)a->gray[i] * a->gray[i];
				sbb += (double)bl[i] * bl[i];
				sab += (double)a->gray[i] * bl[i];
			}
		va = saa - sa * sa / fmax(n, 1);
		vb = sbb - sb * sb / fmax(n, 1);
		if (n >= 16 && va > 0 && vb > 0)
			result = (sab - sa * sb / n) / sqrt(va * vb);
	}
	free(levels);
	free(mask);
	free(bl);
	free(bm);
	return result;
}

N_API int SELrnGeneralizeModel(NObj *hEngine, NObj *hModel, int *status)
{
	int *order, *general, i, j, count = 0;
	GET_ENGINE(hEngine);
	GET_MODEL(hModel);
	if (model->count == 0)
	{
		*status = SE_MODEL_IS_EMPTY;
		return N_OK;
	}
	order = malloc(model->count * sizeof(int));
	general = malloc(SE_GENERAL_MAX * sizeof(int));
	if (!order || !general)
	{
		free(order);
		free(general);
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	}
	/* the best rated regions first; each is kept unless it is as alike a kept one as the threshold asks */
	for (i = 0; i < model->count; i++)
	{
		for (j = i; j > 0 && model->regions[order[j - 1]].quality < model->regions[i].quality; j--)
			order[j] = order[j - 1];
		order[j] = i;
	}
	for (i = 0; i < model->count && count < SE_GENERAL_MAX; i++)
	{
		for (j = 0; j < count; j++)
			if (region_similarity(&model->regions[general[j]], &model->regions[order[i]]) * 100 >= engine->props[P_GENERALIZATION_THRESHOLD])
				break;
		if (j == count)
			general[count++] = order[i];
	}
	free(order);
	free(model->general);
	model->general = general;
	model->general_count = count;
	model->generalized = 1;
	*status = SE_OK;
	return N_OK;
}
