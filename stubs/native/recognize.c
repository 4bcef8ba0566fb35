/*
 * Stand-in: recognition of the added models in an image by normalized cross-correlation of their
 * templates over a few scales, coarse to fine, with tracking, and the recognition details.
 * Written for this repository.
 */
#include <math.h>
#include <stdlib.h>
#include <string.h>
#include "engine.h"

/* Coarse positions followed to the fine level, per scale. */
#define CANDIDATES 4
/* Whole frame scales 2^(i * step) for i from -SCALES to SCALES. */
#define SCALES 48

/* A template ready for correlation: its mask (0 or 1) and its features less their masked means. */
typedef struct
{
	int w, h;
	float *m, *blob, *shape;
	double n, blob_norm, shape_norm;
} Template;

typedef struct
{
	SERegion region;
	Template fine, coarse; /* coarse: half size, w 0 when too small */
} RecRegion;

/* Where a template lies in the (rescaled) frame: frame x = ox + template x / fx. */
typedef struct
{
	double score, fx, fy, ox, oy;
} Match;

typedef struct
{
	NObj *id;
	RecRegion *regions;
	int count;
	/* the last frame: found, by which region, as which object, where */
	int found, region, object_id;
	Match last;
} RecModel;

typedef struct
{
	RecModel *models;
	int count;
	SEDetailsObj **details;
	int detail_count;
	int next_object_id, frames_since_full;
	NSize tracking_size;
	float hres, vres;
	int aspect;
} RecState;

typedef struct
{
	RecModel *model;
	int region, tracked;
	Match match;
} Job;

/* A part of the frame resampled by fx, fy (frame x = x0 + plane x / fx), with its edges and the half size
 * plane (through the grey levels or, for edges alone, their edges) for the coarse search. */
typedef struct
{
	int x0, y0, rw, rh, hw, hh;
	double fx, fy;
	float *blob, *shape, *half, *half_edges;
	int ready, tried;
} Planes;

/* One recognition: the frame, the settings it reads and the jobs that threads take in turn. */
typedef struct
{
	const NImageObj *image;
	float *gray; /* the frame rescaled by the rescale factor */
	int w, h;
	double rescale, step, level;
	int features, use_color;
	Job *jobs;
	int count, next;
	pthread_mutex_t lock;
	Planes scales[2 * SCALES + 1];
} Work;

static RecState *rec_state(SEEngineObj *engine)
{
	if (!engine->recognition)
		engine->recognition = n_alloc(sizeof(RecState));
	return engine->recognition;
}

/* Templates */

static int template_init(Template *t, const float *gray, const float *mask, int w, int h)
{
	size_t count = (size_t)w * h, i;
	float *edges = se_gradient(gray, w, h);
	double sum = 0, edge = 0;
	t->w = w;
	t->h = h;
	t->m = malloc(count * sizeof(float));
	t->blob = malloc(count * sizeof(float));
	t->shape = malloc(count * sizeof(float));
	t->n = t->blob_norm = t->shape_norm = 0;
	if (!edges || !t->m || !t->blob || !t->shape)
	{
		free(edges);
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	}
	for (i = 0; i < count; i++)
	{
		t->m[i] = mask[i] >= 0.5f;
		t->n += t->m[i];
		sum += t->m[i] * gray[i];
		edge += t->m[i] * edges[i];
	}
	for (i = 0; i < count; i++)
	{
		t->blob[i] = (float)(t->m[i] * (gray[i] - sum / fmax(t->n, 1)));
		t->shape[i] = (float)(t->m[i] * (edges[i] - edge / fmax(t->n, 1)));
		t->blob_norm += (double)t->blob[i] * t->blob[i];
		t->shape_norm += (double)t->shape[i] * t->shape[i];
	}
	free(edges);
	return N_OK;
}

static void template_free(Template *t)
{
	free(t->m);
	free(t->blob);
	free(t->shape);
}

static void rec_region_free(RecRegion *r)
{
	se_region_free(&r->region);
	template_free(&r->fine);
	template_free(&r->coarse);
}

static int rec_region_init(RecRegion *r, const SERegion *region)
{
	size_t count = (size_t)region->width * region->height;
	float *gray = se_bytes_float(region->gray, count), *mask = se_bytes_float(region->mask, count), *half_gray = NULL, *half_mask = NULL;
	int result;
	memset(r, 0, sizeof(*r));
	result = gray && mask ? se_region_copy(&r->region, region) : n_error(N_E_OUT_OF_MEMORY, "out of memory");
	if (result >= 0)
		result = template_init(&r->fine, gray, mask, region->width, region->height);
	if (result >= 0 && region->width >= 8 && region->height >= 8)
	{
		half_gray = se_resample(gray, region->width, region->height, region->width, region->width / 2, region->height / 2);
		half_mask = se_resample(mask, region->width, region->height, region->width, region->width / 2, region->height / 2);
		result = half_gray && half_mask ? template_init(&r->coarse, half_gray, half_mask, region->width / 2, region->height / 2)
			: n_error(N_E_OUT_OF_MEMORY, "out of memory");
	}
	free(gray);
	free(mask);
	free(half_gray);
	free(half_mask);
	if (result < 0)
		rec_region_free(r);
	return result;
}

static void rec_model_free(RecModel *model)
{
	int i;
	for (i = 0; i < model->count; i++)
		rec_region_free(&model->regions[i]);
	free(model->regions);
	n_unref(model->id);
}

/* Search */

/* Four floats that the compiler keeps in one vector register. */
typedef float Vector4 __attribute__((vector_size(16)));

/* The correlation of the template's feature with the plane under it, 0 where the plane is flat. */

static double correlate(const float *plane, size_t stride, const Template *t, const float *feature, double norm)
{
	double sti = 0, si = 0, sii = 0, variance;
	int x, y, k;
	for (y = 0; y < t->h; y++)
	{
		const float *row = plane + y * stride, *tf = feature + (size_t)y * t->w, *tm = t->m + (size_t)y * t->w;
		Vector4 a = { 0 }, b = { 0 }, c = { 0 }, p, f, m;
		for (x = 0; x + 4 <= t->w; x += 4)
		{
			memcpy(&p, row + x, sizeof(p));
			memcpy(&f, tf + x, sizeof(f));
			memcpy(&m, tm + x, sizeof(m));
			a += f * p;
			p *= m;
			b += p;
			c += p * p;
		}
		for (; x < t->w; x++)
		{
			a[0] += tf[x] * row[x];
			b[0] += tm[x] * row[x];
			c[0] += tm[x] * row[x] * row[x];
		}
		for (k = 0; k < 4; k++)
		{
			sti += a[k];
			si += b[k];
			sii += c[k];
		}
	}
	variance = sii - si * si / fmax(t->n, 1);
	if (variance < t->n || norm <= 0)
		return 0;
	return sti / sqrt(variance * norm);
}

static double score_at(const Work *work, const Template *t, const float *blob, const float *shape, size_t stride, size_t offset)
{
	double b = 0, s = 0;
	if (work->features & SE_FEATURE_BLOB)
		b = correlate(blob + offset, stride, t, t->blob, t->blob_norm);
	if (work->features & SE_FEATURE_SHAPE)
		s = correlate(shape + offset, stride, t, t->shape, t->shape_norm);
	return work->features == SE_FEATURE_BLOB ? b : work->features == SE_FEATURE_SHAPE ? s : (b + s) / 2;
}

static void planes_free(Planes *p)
{
	free(p->blob);
	free(p->shape);
	free(p->half);
	free(p->half_edges);
	memset(p, 0, sizeof(*p));
}

/* Resamples the frame's part [x0, x1) x [y0, y1) by f; ready stays 0 for an empty or too large part. */
static void planes_make(const Work *work, Planes *p, double f, int x0, int y0, int x1, int y1, int coarse)
{
	int cw, ch, u, v;
	memset(p, 0, sizeof(*p));
	x0 = x0 < 0 ? 0 : x0;
	y0 = y0 < 0 ? 0 : y0;
	x1 = x1 > work->w ? work->w : x1;
	y1 = y1 > work->h ? work->h : y1;
	cw = x1 - x0;
	ch = y1 - y0;
	if (cw <= 0 || ch <= 0 || cw * f * ch * f > 16e6 || lround(cw * f) < 1 || lround(ch * f) < 1)
		return;
	p->x0 = x0;
	p->y0 = y0;
	p->rw = (int)lround(cw * f);
	p->rh = (int)lround(ch * f);
	p->fx = (double)p->rw / cw;
	p->fy = (double)p->rh / ch;
	p->blob = se_resample(work->gray + (size_t)y0 * work->w + x0, cw, ch, work->w, p->rw, p->rh);
	if (p->blob && (work->features & SE_FEATURE_SHAPE))
		p->shape = se_gradient(p->blob, p->rw, p->rh);
	p->hw = p->rw / 2;
	p->hh = p->rh / 2;
	if (coarse && p->hw > 0 && p->hh > 0 && p->blob && (p->half = malloc((size_t)p->hw * p->hh * sizeof(float))))
	{
		for (v = 0; v < p->hh; v++)
			for (u = 0; u < p->hw; u++)
			{
				const float *q = p->blob + (size_t)2 * v * p->rw + 2 * u;
				p->half[(size_t)v * p->hw + u] = (q[0] + q[1] + q[p->rw] + q[p->rw + 1]) / 4;
			}
		if (work->features == SE_FEATURE_SHAPE)
			p->half_edges = se_gradient(p->half, p->hw, p->hh);
	}
	p->ready = p->blob && (p->shape || !(work->features & SE_FEATURE_SHAPE))
		&& (!coarse || (p->half && (p->half_edges || work->features != SE_FEATURE_SHAPE)));
	if (!p->ready)
		planes_free(p);
}

/* The whole frame at the scale 2^(index * step), made once per recognition for all templates. */
static const Planes *planes_at(Work *work, int index)
{
	Planes *p;
	if (index < -SCALES || index > SCALES)
		return NULL;
	p = &work->scales[index + SCALES];
	pthread_mutex_lock(&work->lock);
	if (!p->ready && !p->tried)
	{
		planes_make(work, p, pow(2, index * work->step), 0, 0, work->w, work->h, 1);
		p->tried = 1;
	}
	pthread_mutex_unlock(&work->lock);
	return p->ready ? p : NULL;
}

typedef struct
{
	double score;
	int u, v;
} Candidate;

/* Keeps the best few coarse positions, one per neighbourhood. */
static void keep(Candidate *candidates, int *count, double score, int u, int v)
{
	int i, worst = 0;
	for (i = 0; i < *count; i++)
		if (abs(candidates[i].u - u) <= 2 && abs(candidates[i].v - v) <= 2)
		{
			if (score > candidates[i].score)
				candidates[i] = (Candidate){ score, u, v };
			return;
		}
	if (*count < CANDIDATES)
	{
		candidates[(*count)++] = (Candidate){ score, u, v };
		return;
	}
	for (i = 1; i < CANDIDATES; i++)
		if (candidates[i].score < candidates[worst].score)
			worst = i;
	if (score > candidates[worst].score)
		candidates[worst] = (Candidate){ score, u, v };
}

/* Searches the planes for the region at every position, or coarse first where the planes have a half
 * size; a better match than best replaces it. */
static void search(const Work *work, const RecRegion *r, const Planes *p, Match *best)
{
	const Template *t = &r->fine, *c = &r->coarse;
	Candidate candidates[CANDIDATES];
	int u, v, i, count = 0, u0 = 0, v0 = 0, u1 = p->rw - t->w, v1 = p->rh - t->h;
	if (u1 < 0 || v1 < 0)
		return;
	if (p->half && c->w && p->hw >= c->w && p->hh >= c->h)
	{
		const float *plane = p->half_edges ? p->half_edges : p->half, *feature = p->half_edges ? c->shape : c->blob;
		double norm = p->half_edges ? c->shape_norm : c->blob_norm;
		for (v = 0; v + c->h <= p->hh; v++)
			for (u = 0; u + c->w <= p->hw; u++)
			{
				double score = correlate(plane + (size_t)v * p->hw + u, p->hw, c, feature, norm);
				if (score > 0)
					keep(candidates, &count, score, u, v);
			}
	}
	else
		candidates[count++] = (Candidate){ 0, -1, -1 };
	for (i = 0; i < count; i++)
	{
		/* the fine positions around a coarse one, or all of them */
		if (candidates[i].u >= 0)
		{
			u0 = 2 * candidates[i].u - 2 < 0 ? 0 : 2 * candidates[i].u - 2;
			v0 = 2 * candidates[i].v - 2 < 0 ? 0 : 2 * candidates[i].v - 2;
			u1 = 2 * candidates[i].u + 2 > p->rw - t->w ? p->rw - t->w : 2 * candidates[i].u + 2;
			v1 = 2 * candidates[i].v + 2 > p->rh - t->h ? p->rh - t->h : 2 * candidates[i].v + 2;
		}
		for (v = v0; v <= v1; v++)
			for (u = u0; u <= u1; u++)
			{
				double score = score_at(work, t, p->blob, p->shape, p->rw, (size_t)v * p->rw + u);
				if (score > best->score)
					*best = (Match){ score, p->fx, p->fy, p->x0 + u / p->fx, p->y0 + v / p->fy };
			}
	}
}

/* Searches around a match at the scale f: radius frame pixels beyond the template's place. */
static void search_near(const Work *work, const RecRegion *r, const Match *m, double f, double radius, Match *best)
{
	double cx = m->ox + r->fine.w / 2.0 / m->fx, cy = m->oy + r->fine.h / 2.0 / m->fy;
	double hw = r->fine.w / 2.0 / f + radius, hh = r->fine.h / 2.0 / f + radius;
	Planes p;
	planes_make(work, &p, f, (int)floor(cx - hw), (int)floor(cy - hh), (int)ceil(cx + hw), (int)ceil(cy + hh), 0);
	if (p.ready)
		search(work, r, &p, best);
	planes_free(&p);
}

/* The share of the region's colour histogram that the matched pixels of the image repeat. */
static double color_agreement(const Work *work, const RecRegion *r, const Match *m)
{
	const SERegion *region = &r->region;
	double hist[SE_HIST_BINS] = { 0 }, n = 0, learned = 0, agreement = 0;
	int x, y, i;
	for (i = 0; i < SE_HIST_BINS; i++)
		learned += region->hist[i];
	if (learned <= 0)
		return 1;
	for (y = 0; y < region->height; y++)
		for (x = 0; x < region->width; x++)
		{
			long ix = lround((m->ox + (x + 0.5) / m->fx) / work->rescale - 0.5), iy = lround((m->oy + (y + 0.5) / m->fy) / work->rescale - 0.5);
			if (region->mask[(size_t)y * region->width + x] && ix >= 0 && iy >= 0 && ix < work->image->width && iy < work->image->height)
			{
				hist[se_color_bin(work->image, (uint32_t)ix, (uint32_t)iy)]++;
				n++;
			}
		}
	for (i = 0; i < SE_HIST_BINS && n > 0; i++)
		agreement += fmin(hist[i] / n, region->hist[i]);
	return agreement;
}

static void run_job(Work *work, Job *job)
{
	const RecRegion *r = &job->model->regions[job->region];
	Match *best = &job->match, around;
	double level = fmin(work->level, 8) / 2, f;
	int j, round, sign;
	best->score = -1;
	if (job->tracked)
	{
		/* near the last place, at the last scale and half a step either side */
		const Match *last = &job->model->last;
		double radius = fmax(16, r->fine.w / last->fx / 2);
		for (j = -1; j <= 1; j++)
			search_near(work, r, last, last->fx * pow(2, j * work->step / 2), radius, best);
	}
	else
	{
		/* the object from 2^-level to 2^level times its learned size, on the scales all templates share,
		 * then the scale refined */
		f = r->region.scale / work->rescale;
		for (j = (int)ceil((log2(f) - level) / work->step - 1e-9); j <= (int)floor((log2(f) + level) / work->step + 1e-9); j++)
		{
			const Planes *p = planes_at(work, j);
			if (p)
				search(work, r, p, best);
		}
		for (round = 1; round <= 2 && best->score > 0; round++)
		{
			around = *best;
			for (sign = -1; sign <= 1; sign += 2)
				search_near(work, r, &around, around.fx * pow(2, sign * work->step / (2 * round)), 3 / around.fx, best);
		}
	}
	if (best->score > 0 && work->use_color)
		best->score *= color_agreement(work, r, best);
	best->score = fmin(1, fmax(0, best->score)) * 100;
}

static void *worker(void *arg)
{
	Work *work = arg;
	int i;
	while ((i = __atomic_fetch_add(&work->next, 1, __ATOMIC_SEQ_CST)) < work->count)
		run_job(work, &work->jobs[i]);
	return NULL;
}

static void run_jobs(Work *work, int threads)
{
	pthread_t ids[64];
	int started = 0, i;
	work->next = 0;
	while (started < threads - 1 && started < work->count - 1 && started < 64
		&& pthread_create(&ids[started], NULL, worker, work) == 0)
		started++;
	worker(work);
	for (i = 0; i < started; i++)
		pthread_join(ids[i], NULL);
}

/* Details */

static void transform_point(const double *m, PointD *p)
{
	double x = p->X, y = p->Y, w = m[6] * x + m[7] * y + m[8];
	p->X = (m[0] * x + m[1] * y + m[2]) / w;
	p->Y = (m[3] * x + m[4] * y + m[5]) / w;
}

static SEShapeObj *shape_transformed(const SEShapeObj *model_shape, const double *m)
{
	SEShapeObj *shape = se_shape_new();
	int i;
	for (i = 0; shape && i < model_shape->count; i++)
	{
		PointD p = model_shape->points[i];
		transform_point(m, &p);
		if (se_shape_add(shape, p) < 0)
		{
			n_unref(&shape->base);
			return NULL;
		}
	}
	return shape;
}

static SEDetailsObj *details_new(const RecModel *model, const Match *m, double rescale, int transform_type, int tracked)
{
	SEDetailsObj *details = (SEDetailsObj *)n_new(&SEDetailsType, sizeof(SEDetailsObj));
	const SERegion *region = &model->regions[model->region].region;
	double sx = 1 / (m->fx * rescale), sy = 1 / (m->fy * rescale);
	int i;
	if (!details)
		return NULL;
	details->score = m->score;
	details->model_id = n_ref(model->id);
	details->object_id = model->object_id;
	details->transform_type = transform_type;
	details->tracked = tracked;
	memcpy(details->model_to_image, (double[9]){ sx, 0, m->ox / rescale, 0, sy, m->oy / rescale, 0, 0, 1 }, sizeof(details->model_to_image));
	memcpy(details->image_to_model, (double[9]){ 1 / sx, 0, -m->ox * m->fx, 0, 1 / sy, -m->oy * m->fy, 0, 0, 1 }, sizeof(details->image_to_model));
	details->model_shape = se_shape_new();
	for (i = 0; details->model_shape && i < region->point_count; i++)
		if (se_shape_add(details->model_shape, region->points[i]) < 0)
			break;
	details->shape = details->model_shape ? shape_transformed(details->model_shape, details->model_to_image) : NULL;
	if (!details->model_shape || !details->shape || i < region->point_count)
	{
		n_unref(&details->base);
		return NULL;
	}
	details->shape->locked = 1;
	return details;
}

static void details_clear(RecState *state)
{
	int i;
	for (i = 0; i < state->detail_count; i++)
		n_unref(&state->details[i]->base);
	free(state->details);
	state->details = NULL;
	state->detail_count = 0;
}

void se_recognition_free(SEEngineObj *engine)
{
	RecState *state = engine->recognition;
	int i;
	if (!state)
		return;
	for (i = 0; i < state->count; i++)
		rec_model_free(&state->models[i]);
	free(state->models);
	details_clear(state);
	free(state);
}

/* Models */

static int find_model(const RecState *state, const NObj *id)
{
	int i;
	for (i = 0; i < state->count; i++)
		if (n_value_equals((const NValueObj *)state->models[i].id, (const NValueObj *)id))
			return i;
	return -1;
}

N_API int SERecAddModelExN(NObj *hEngine, NObj *hModel, NObj *hModelId, int *status)
{
	RecState *state;
	RecModel entry;
	int i, index, result = N_OK;
	GET_ENGINE(hEngine);
	GET_MODEL(hModel);
	if (!n_is(hModelId, &NValueType))
		return n_error(N_E_ARGUMENT, "the model id is not a value");
	if (model->count == 0 || !model->generalized)
	{
		*status = model->count == 0 ? SE_MODEL_IS_EMPTY : SE_MODEL_IS_NOT_GENERALIZED;
		return N_OK;
	}
	/* the engine keeps a copy of the generalized regions */
	memset(&entry, 0, sizeof(entry));
	entry.regions = n_alloc(model->general_count * sizeof(RecRegion));
	if (!entry.regions)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	for (i = 0; i < model->general_count && result >= 0; i++, entry.count++)
		result = rec_region_init(&entry.regions[i], &model->regions[model->general[i]]);
	if (result < 0)
	{
		entry.count--;
		rec_model_free(&entry);
		return result;
	}
	entry.id = n_ref(hModelId);
	pthread_mutex_lock(&engine->lock);
	state = rec_state(engine);
	index = state ? find_model(state, hModelId) : -1;
	if (index >= 0)
	{
		rec_model_free(&state->models[index]);
		state->models[index] = entry;
	}
	else
	{
		RecModel *models = state ? realloc(state->models, (state->count + 1) * sizeof(RecModel)) : NULL;
		if (models)
		{
			state->models = models;
			state->models[state->count++] = entry;
		}
		else
		{
			rec_model_free(&entry);
			result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		}
	}
	pthread_mutex_unlock(&engine->lock);
	*status = SE_OK;
	return result;
}

N_API int SERecRemoveModelN(NObj *hEngine, NObj *hModelId)
{
	RecState *state;
	int index;
	GET_ENGINE(hEngine);
	if (!n_is(hModelId, &NValueType))
		return n_error(N_E_ARGUMENT, "the model id is not a value");
	pthread_mutex_lock(&engine->lock);
	state = engine->recognition;
	index = state ? find_model(state, hModelId) : -1;
	if (index >= 0)
	{
		int i, kept = 0;
		rec_model_free(&state->models[index]);
		memmove(state->models + index, state->models + index + 1, (state->count - index - 1) * sizeof(RecModel));
		state->count--;
		/* the last details of the model go with it (an id that holds the engine would keep it alive) */
		for (i = 0; i < state->detail_count; i++)
			if (n_value_equals((const NValueObj *)state->details[i]->model_id, (const NValueObj *)hModelId))
				n_unref(&state->details[i]->base);
			else
				state->details[kept++] = state->details[i];
		state->detail_count = kept;
	}
	pthread_mutex_unlock(&engine->lock);
	return index >= 0 ? N_OK : n_error(N_E_ARGUMENT, "no model has this id");
}

N_API int SERecRemoveAllModels(NObj *hEngine)
{
	RecState *state;
	GET_ENGINE(hEngine);
	pthread_mutex_lock(&engine->lock);
	state = engine->recognition;
	while (state && state->count > 0)
		rec_model_free(&state->models[--state->count]);
	if (state)
		details_clear(state);
	pthread_mutex_unlock(&engine->lock);
	return N_OK;
}

/* Without ids, the number of models; with them, the number of ids written (new references). */
N_API int SERecGetModelIdsN(NObj *hEngine, NObj **ids, int length)
{
	RecState *state;
	int i, count;
	GET_ENGINE(hEngine);
	if (length < 0 || (length > 0 && !ids))
		return n_error(N_E_ARGUMENT, "ids or length is wrong");
	pthread_mutex_lock(&engine->lock);
	state = engine->recognition;
	count = state ? state->count : 0;
	if (ids)
		for (i = 0; i < count && i < length; i++)
			ids[i] = n_ref(state->models[i].id);
	pthread_mutex_unlock(&engine->lock);
	return ids && count > length ? length : count;
}

/* Recognition */

N_API int SERecRecognizeImageEx(NObj *hEngine, NObj *hImage, int *isRecognized)
{
	const NImageObj *image = (const NImageObj *)hImage;
	RecState *state;
	Work work;
	SEDetailsObj **details = NULL;
	Job *best = NULL;
	float *gray;
	int i, j, total = 0, count = 0, tracking, phase, result = N_OK, transform_type;
	GET_ENGINE(hEngine);
	if (!n_is(hImage, &NImageType))
		return n_error(N_E_ARGUMENT, "not an image");
	if (!image->width || !image->height)
		return n_error(N_E_ARGUMENT, "the image is empty");
	memset(&work, 0, sizeof(work));
	pthread_mutex_init(&work.lock, NULL);
	work.image = image;
	work.w = (int)fmax(1, lround(image->width * engine->props[P_REC_IMAGE_RESCALE_FACTOR]));
	work.h = (int)fmax(1, lround(image->height * engine->props[P_REC_IMAGE_RESCALE_FACTOR]));
	work.rescale = (double)work.w / image->width;
	work.step = engine->props[P_REC_SPEED] >= 0x100 ? 1.0 / 3 : 1.0 / 4;
	work.level = engine->props[P_REC_SHAPE_SCALING_LEVEL];
	work.features = (int)engine->props[P_REC_FEATURE_TYPE];
	work.use_color = engine->props[P_REC_USE_COLOR] != 0;
	transform_type = engine->props[P_REC_TRANSFORM_TYPE] ? (int)engine->props[P_REC_TRANSFORM_TYPE] : 3;
	gray = se_gray_float(image);
	work.gray = gray ? se_resample(gray, image->width, image->height, image->width, work.w, work.h) : NULL;
	free(gray);
	pthread_mutex_lock(&engine->lock);
	state = rec_state(engine);
	for (i = 0; state && i < state->count; i++)
		total += state->models[i].count;
	work.jobs = n_alloc(sizeof(Job) * total);
	best = n_alloc(sizeof(Job) * (state ? state->count : 0));
	details = n_alloc(sizeof(SEDetailsObj *) * (state ? state->count : 0));
	if (!state || !work.gray || !work.jobs || !best || !details)
	{
		result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		goto done;
	}
	/* tracking: models found in the last frame are searched near their place, until a full recognition is due */
	tracking = engine->props[P_USE_TRACKING] && state->frames_since_full + 1 < engine->props[P_REC_TRACKING_PERIOD]
		&& (state->tracking_size.Width == 0 || (state->tracking_size.Width == (int)image->width && state->tracking_size.Height == (int)image->height));
	state->frames_since_full = tracking ? state->frames_since_full + 1 : 0;
	for (i = 0; i < state->count; i++)
		best[i].match.score = -1;
	/* first the tracked models, then every region of the others over the whole frame */
	for (phase = 1; phase >= 0; phase--)
	{
		work.count = 0;
		for (i = 0; i < state->count; i++)
			if (phase && tracking && state->models[i].found)
				work.jobs[work.count++] = (Job){ &state->models[i], state->models[i].region, 1 };
			else if (!phase && best[i].match.score < engine->props[P_REC_THRESHOLD])
				for (j = 0; j < state->models[i].count; j++)
					work.jobs[work.count++] = (Job){ &state->models[i], j, 0 };
		run_jobs(&work, (int)engine->props[P_NUM_THREADS]);
		for (i = 0; i < work.count; i++)
			if (work.jobs[i].match.score > best[work.jobs[i].model - state->models].match.score)
				best[work.jobs[i].model - state->models] = work.jobs[i];
	}
	for (i = 0; i < state->count; i++)
	{
		RecModel *model = &state->models[i];
		model->found = best[i].match.score >= engine->props[P_REC_THRESHOLD];
		if (!model->found)
			continue;
		model->region = best[i].region;
		model->last = best[i].match;
		if (!best[i].tracked)
			model->object_id = ++state->next_object_id;
		details[count] = details_new(model, &model->last, work.rescale, transform_type, best[i].tracked);
		if (!details[count])
		{
			result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
			break;
		}
		/* the best score first */
		for (j = count++; j > 0 && details[j - 1]->score < details[j]->score; j--)
		{
			SEDetailsObj *swap = details[j - 1];
			details[j - 1] = details[j];
			details[j] = swap;
		}
	}
	if (result >= 0)
	{
		details_clear(state);
		state->details = details;
		state->detail_count = count;
		details = NULL;
		*isRecognized = count > 0;
	}
done:
	pthread_mutex_unlock(&engine->lock);
	for (i = 0; details && i < count; i++)
		n_unref(&details[i]->base);
	free(details);
	free(best);
	for (i = 0; i < 2 * SCALES + 1; i++)
		planes_free(&work.scales[i]);
	pthread_mutex_destroy(&work.lock);
	free(work.gray);
	free(work.jobs);
	return result;
}

N_API int SERecGetRecognitionDetailsCount(NObj *hEngine, int *count)
{
	GET_ENGINE(hEngine);
	pthread_mutex_lock(&engine->lock);
	*count = engine->recognition ? ((RecState *)engine->recognition)->detail_count : 0;
	pthread_mutex_unlock(&engine->lock);
	return N_OK;
}

N_API int SERecGetRecognitionDetailsEx(NObj *hEngine, int index, NObj **value)
{
	RecState *state;
	int result = N_OK;
	GET_ENGINE(hEngine);
	pthread_mutex_lock(&engine->lock);
	state = engine->recognition;
	if (!state || index < 0 || index >= state->detail_count)
		result = n_error(N_E_ARGUMENT_OUT_OF_RANGE, "index is out of range");
	else
		*value = n_ref(&state->details[index]->base);
	pthread_mutex_unlock(&engine->lock);
	return result;
}

/* Writes up to length details (new references); returns how many. */
N_API int SERecGetAllRecognitionDetailsEx(NObj *hEngine, NObj **values, int length)
{
	RecState *state;
	int i;
	GET_ENGINE(hEngine);
	if (length < 0 || (length > 0 && !values))
		return n_error(N_E_ARGUMENT, "values or length is wrong");
	pthread_mutex_lock(&engine->lock);
	state = engine->recognition;
	for (i = 0; state && i < state->detail_count && i < length; i++)
		values[i] = n_ref(&state->details[i]->base);
	pthread_mutex_unlock(&engine->lock);
	return i;
}

/* Tracking image */

static int set_tracking_image(SEEngineObj *engine, const NSize *size, int resolution, float hres, float vres, int aspect)
{
	RecState *state;
	if (!size)
		return n_error(N_E_ARGUMENT_NULL, "size is null");
	if (size->Width < 0 || size->Height < 0 || (resolution && (hres < 0 || vres < 0)))
		return n_error(N_E_ARGUMENT_OUT_OF_RANGE, "size or resolution is negative");
	pthread_mutex_lock(&engine->lock);
	state = rec_state(engine);
	if (state)
	{
		state->tracking_size = *size;
		if (resolution)
		{
			state->hres = hres;
			state->vres = vres;
			state->aspect = aspect != 0;
		}
	}
	pthread_mutex_unlock(&engine->lock);
	return state ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

N_API int SERecSetTrackingImageSize(NObj *hEngine, const NSize *value)
{
	GET_ENGINE(hEngine);
	return set_tracking_image(engine, value, 0, 0, 0, 0);
}

N_API int SERecSetTrackingImageSizeEx(NObj *hEngine, const NSize *size, float horizontalResolution, float verticalResolution, int resolutionIsAspectRatio)
{
	GET_ENGINE(hEngine);
	return set_tracking_image(engine, size, 1, horizontalResolution, verticalResolution, resolutionIsAspectRatio);
}

#define TRACKING_GETTER(function, type, field) \
	N_API int function(NObj *hEngine, type *value) \
	{ \
		RecState *state; \
		GET_ENGINE(hEngine); \
		pthread_mutex_lock(&engine->lock); \
		state = rec_state(engine); \
		if (state) \
			*value = state->field; \
		pthread_mutex_unlock(&engine->lock); \
		return state ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory"); \
	}

TRACKING_GETTER(SERecGetTrackingImageSize, NSize, tracking_size)
TRACKING_GETTER(SERecGetTrackingImageHorizontalResolution, float, hres)
TRACKING_GETTER(SERecGetTrackingImageVerticalResolution, float, vres)
TRACKING_GETTER(SERecGetTrackingImageResolutionIsAspectRatio, int, aspect)

/* Recognition details */

#define GET_DETAILS(obj) N_GET(SEDetailsObj, details, obj, SEDetailsType, "not recognition details")
#define CHECK_TRANSFORM_TYPE(type) \
	if ((type) < 0 || (type) > 3) \
		return n_error(N_E_ARGUMENT_OUT_OF_RANGE, "unknown transform type")

N_API int SERecDetailsGetScore(NObj *obj, double *score)
{
	GET_DETAILS(obj);
	*score = details->score;
	return N_OK;
}

N_API int SERecDetailsIsTracked(NObj *obj, int *value)
{
	GET_DETAILS(obj);
	*value = details->tracked;
	return N_OK;
}

N_API int SERecDetailsGetModelIdN(NObj *obj, NObj **modelId)
{
	GET_DETAILS(obj);
	*modelId = n_ref(details->model_id);
	return N_OK;
}

N_API int SERecDetailsGetObjectId(NObj *obj, int *objectId)
{
	GET_DETAILS(obj);
	*objectId = details->object_id;
	return N_OK;
}

N_API int SERecDetailsGetTransformType(NObj *obj, int *transformType)
{
	GET_DETAILS(obj);
	*transformType = details->transform_type;
	return N_OK;
}

/* The outline in the image, locked: callers clone it to change it. */
N_API int SERecDetailsGetShape(NObj *obj, NObj **shape)
{
	GET_DETAILS(obj);
	*shape = n_ref(&details->shape->base);
	return N_OK;
}

/* The matched transform is a similarity, which every transform type holds, so each type gives the same
 * outline and matrices. */
N_API int SERecDetailsGetShapeEx(NObj *obj, int transformType, NObj **shape)
{
	GET_DETAILS(obj);
	CHECK_TRANSFORM_TYPE(transformType);
	*shape = (NObj *)shape_transformed(details->model_shape, details->model_to_image);
	return *shape ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

N_API int SERecDetailsGetModelToImageTransformEx(NObj *obj, int transformType, double *matrix)
{
	GET_DETAILS(obj);
	CHECK_TRANSFORM_TYPE(transformType);
	memcpy(matrix, details->model_to_image, sizeof(details->model_to_image));
	return N_OK;
}

N_API int SERecDetailsGetImageToModelTransformEx(NObj *obj, int transformType, double *matrix)
{
	GET_DETAILS(obj);
	CHECK_TRANSFORM_TYPE(transformType);
	memcpy(matrix, details->image_to_model, sizeof(details->image_to_model));
	return N_OK;
}

N_API int SERecDetailsGetModelToImageTransform(NObj *obj, double *matrix)
{
	return SERecDetailsGetModelToImageTransformEx(obj, 0, matrix);
}

N_API int SERecDetailsGetImageToModelTransform(NObj *obj, double *matrix)
{
	return SERecDetailsGetImageToModelTransformEx(obj, 0, matrix);
}
