/*
 * Stand-in: separation of objects from a learned background: the background as the mean of the
 * last frames, the mask as the pixels that differ from it, the object and holder models as colour
 * histograms of masked pixels. Written for this repository.
 */
#include <math.h>
#include <stdlib.h>
#include <string.h>
#include "engine.h"

/* Frames that make a background complete; later ones keep the mean over this many. */
#define SEP_FRAMES 10
/* The sum of the three channel differences past which a pixel stands in front of the background. */
#define SEP_DIFFERENCE 40
/* A pixel is the holder's when its colour bin holds at least this share of the holder's pixels. */
#define SEP_HOLDER_SHARE 0.02
/* Something stands in front of the background when the mask covers 1 / SEP_FOREGROUND of the frame. */
#define SEP_FOREGROUND 400
/* Serialized colour model: "SEO1" and the bins as floats. */
#define SEP_MODEL_SIZE (4 + SE_HIST_BINS * sizeof(float))

typedef struct
{
	NSize size;
	int frames;
	float *background; /* red, green and blue of each pixel */
	double object[SE_HIST_BINS], holder[SE_HIST_BINS];
} SepState;

static SepState *sep_state(SEEngineObj *engine)
{
	if (!engine->separation)
		engine->separation = n_alloc(sizeof(SepState));
	return engine->separation;
}

static void reset_background(SepState *state)
{
	free(state->background);
	state->background = NULL;
	state->frames = 0;
}

void se_separation_free(SEEngineObj *engine)
{
	if (engine->separation)
		reset_background(engine->separation);
	free(engine->separation);
}

static void pixel(const NImageObj *image, uint32_t x, uint32_t y, uint8_t rgb[3])
{
	const uint8_t *p = image->data + y * image->stride + x * n_image_bpp(image->format);
	int gray = image->format == NPF_GRAYSCALE8U;
	rgb[0] = p[0];
	rgb[1] = p[gray ? 0 : 1];
	rgb[2] = p[gray ? 0 : 2];
}

/* Takes the size from the first frame when none is set; a frame of another size is refused. */
static int check_frame(SepState *state, NObj *hImage)
{
	const NImageObj *image = (const NImageObj *)hImage;
	if (!state)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	if (!n_is(hImage, &NImageType))
		return n_error(N_E_ARGUMENT, "not an image");
	if (state->size.Width == 0 && state->size.Height == 0)
		state->size = (NSize){ (int32_t)image->width, (int32_t)image->height };
	if ((int32_t)image->width != state->size.Width || (int32_t)image->height != state->size.Height || !image->width || !image->height)
		return n_error(N_E_ARGUMENT, "the image is not of the separation's image size");
	if (!state->background)
		state->background = n_alloc((size_t)image->width * image->height * 3 * sizeof(float));
	return state->background ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

static NImageObj *background_image(const SepState *state)
{
	NImageObj *image = n_image_new(NPF_RGB8U, state->size.Width, state->size.Height);
	int x, y, c;
	for (y = 0; image && y < state->size.Height; y++)
		for (x = 0; x < state->size.Width; x++)
			for (c = 0; c < 3; c++)
				image->data[y * image->stride + x * 3 + c] = (uint8_t)lroundf(state->background[((size_t)y * state->size.Width + x) * 3 + c]);
	return image;
}

N_API int SESepAccumulateBackgroundEx(NObj *hEngine, NObj *hImage, NObj **hBackground, int *complete)
{
	const NImageObj *image = (const NImageObj *)hImage;
	SepState *state;
	uint32_t x, y;
	int c, n, result;
	GET_ENGINE(hEngine);
	pthread_mutex_lock(&engine->lock);
	state = sep_state(engine);
	result = check_frame(state, hImage);
	if (result >= 0)
	{
		n = state->frames < SEP_FRAMES ? ++state->frames : SEP_FRAMES;
		for (y = 0; y < image->height; y++)
			for (x = 0; x < image->width; x++)
			{
				uint8_t rgb[3];
				float *bg = state->background + ((size_t)y * image->width + x) * 3;
				pixel(image, x, y, rgb);
				for (c = 0; c < 3; c++)
					bg[c] += (rgb[c] - bg[c]) / n;
			}
		*hBackground = (NObj *)background_image(state);
		*complete = state->frames >= SEP_FRAMES;
		if (!*hBackground)
			result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
	}
	pthread_mutex_unlock(&engine->lock);
	return result;
}

N_API int SESepSeparateEx(NObj *hEngine, NObj *hImage, NObj **hMask, NObj **hBackground, NObj **hSegmented, int *isForeground)
{
	const NImageObj *image = (const NImageObj *)hImage;
	SepState *state;
	NImageObj *mask = NULL, *segmented = NULL, *background = NULL;
	uint8_t *in = NULL;
	double holder = 0;
	size_t count = 0, i;
	uint32_t x, y;
	int c, result;
	GET_ENGINE(hEngine);
	pthread_mutex_lock(&engine->lock);
	state = sep_state(engine);
	if (state && state->frames < SEP_FRAMES)
	{
		result = n_error(N_E_INVALID_OPERATION, "the background is not accumulated yet");
		goto done;
	}
	result = check_frame(state, hImage);
	if (result < 0)
		goto done;
	in = malloc((size_t)image->width * image->height);
	if (!in)
	{
		result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		goto done;
	}
	/* the pixels that differ from the background, less those of the holder's colours, cleaned */
	for (i = 0; i < SE_HIST_BINS; i++)
		holder += state->holder[i];
	for (y = 0; y < image->height; y++)
		for (x = 0; x < image->width; x++)
		{
			uint8_t rgb[3];
			const float *bg = state->background + ((size_t)y * image->width + x) * 3;
			float difference = 0;
			pixel(image, x, y, rgb);
			for (c = 0; c < 3; c++)
				difference += fabsf(rgb[c] - bg[c]);
			in[(size_t)y * image->width + x] = difference > SEP_DIFFERENCE
				&& !(holder > 0 && state->holder[se_color_bin(image, x, y)] >= SEP_HOLDER_SHARE * holder);
		}
	if (se_morph(in, image->width, image->height, 0) < 0 || se_morph(in, image->width, image->height, 1) < 0)
	{
		result = N_E_OUT_OF_MEMORY;
		goto done;
	}
	for (i = 0; i < (size_t)image->width * image->height; i++)
		count += in[i];
	*isForeground = count > 0 && count * SEP_FOREGROUND >= (size_t)image->width * image->height;
	mask = n_image_new(NPF_GRAYSCALE8U, image->width, image->height);
	segmented = n_image_new(NPF_RGB8U, image->width, image->height);
	if (!mask || !segmented)
	{
		result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		goto done;
	}
	for (y = 0; y < image->height; y++)
		for (x = 0; x < image->width; x++)
		{
			uint8_t rgb[3];
			float *bg = state->background + ((size_t)y * image->width + x) * 3;
			pixel(image, x, y, rgb);
			if (in[(size_t)y * image->width + x])
			{
				mask->data[y * mask->stride + x] = 255;
				memcpy(segmented->data + y * segmented->stride + x * 3, rgb, 3);
				if (*isForeground)
					state->object[se_color_bin(image, x, y)]++;
			}
			else if (engine->props[P_ADAPTING_SEP])
				for (c = 0; c < 3; c++)
					bg[c] += (rgb[c] - bg[c]) / SEP_FRAMES;
		}
	background = background_image(state);
	if (!background)
	{
		result = n_error(N_E_OUT_OF_MEMORY, "out of memory");
		goto done;
	}
	*hMask = &mask->base;
	*hBackground = &background->base;
	*hSegmented = &segmented->base;
	mask = segmented = NULL;
done:
	pthread_mutex_unlock(&engine->lock);
	n_unref((NObj *)mask);
	n_unref((NObj *)segmented);
	free(in);
	return result;
}

/* Object and holder models */

static int model_read(const uint8_t *data, size_t size, double *hist, size_t *used)
{
	float bins[SE_HIST_BINS];
	int i;
	if (!data)
		return n_error(N_E_ARGUMENT_NULL, "buffer is null");
	if (size < SEP_MODEL_SIZE || memcmp(data, "SEO1", 4))
		return n_error(N_E_FORMAT, "not an object model");
	memcpy(bins, data + 4, sizeof(bins));
	for (i = 0; i < SE_HIST_BINS; i++)
		if (!(bins[i] >= 0 && bins[i] < INFINITY))
			return n_error(N_E_FORMAT, "object model data is damaged");
	for (i = 0; i < SE_HIST_BINS; i++)
		hist[i] = bins[i];
	*used = SEP_MODEL_SIZE;
	return N_OK;
}

static void model_write(const SepState *state, uint8_t *data)
{
	float bins[SE_HIST_BINS];
	int i;
	for (i = 0; i < SE_HIST_BINS; i++)
		bins[i] = (float)state->object[i];
	memcpy(data, "SEO1", 4);
	memcpy(data + 4, bins, sizeof(bins));
}

/* Loads bytes into the object (holder 0) or holder (holder 1) model. */
static int load_model(SEEngineObj *engine, const uint8_t *data, size_t size, int holder, size_t *used)
{
	SepState *state;
	double hist[SE_HIST_BINS];
	int result = model_read(data, size, hist, used);
	if (result < 0)
		return result;
	pthread_mutex_lock(&engine->lock);
	state = sep_state(engine);
	if (state)
		memcpy(holder ? state->holder : state->object, hist, sizeof(hist));
	pthread_mutex_unlock(&engine->lock);
	return state ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

/* Loads a buffer's bytes into the object (holder 0) or holder (holder 1) model. */
static int load_buffer(SEEngineObj *engine, NObj *hBuffer, int holder, size_t *used)
{
	void *data;
	size_t size;
	int result = NBufferGet(hBuffer, &data, &size);
	return result < 0 ? result : load_model(engine, data, size, holder, used);
}

N_API int SESepGetObjectModelSizeEx(NObj *hEngine, uint32_t flags, size_t *size)
{
	GET_ENGINE(hEngine);
	(void)engine;
	(void)flags;
	*size = SEP_MODEL_SIZE;
	return N_OK;
}

N_API int SESepLoadObjectModelFromMemoryEx(NObj *hEngine, const uint8_t *buffer, size_t bufferSize, uint32_t flags, size_t *size)
{
	GET_ENGINE(hEngine);
	(void)flags;
	return load_model(engine, buffer, bufferSize, 0, size);
}

N_API int SESepLoadObjectModelFromMemoryN(NObj *hEngine, NObj *hBuffer, uint32_t flags, size_t *size)
{
	GET_ENGINE(hEngine);
	(void)flags;
	return load_buffer(engine, hBuffer, 0, size);
}

N_API int SESepLoadHolderModelFromMemoryEx(NObj *hEngine, const uint8_t *buffer, size_t bufferSize, uint32_t flags, size_t *size)
{
	GET_ENGINE(hEngine);
	(void)flags;
	return load_model(engine, buffer, bufferSize, 1, size);
}

N_API int SESepLoadHolderModelFromMemoryN(NObj *hEngine, NObj *hBuffer, uint32_t flags, size_t *size)
{
	GET_ENGINE(hEngine);
	(void)flags;
	return load_buffer(engine, hBuffer, 1, size);
}

N_API int SESepSaveObjectModelToMemoryDstN(NObj *hEngine, NObj *hBuffer, uint32_t flags, size_t *size)
{
	SepState *state;
	void *data;
	size_t capacity;
	GET_ENGINE(hEngine);
	(void)flags;
	if (NBufferGet(hBuffer, &data, &capacity) < 0)
		return N_E_ARGUMENT;
	if (capacity < SEP_MODEL_SIZE)
		return n_error(N_E_ARGUMENT, "the buffer is too small for the object model");
	pthread_mutex_lock(&engine->lock);
	state = sep_state(engine);
	if (state)
		model_write(state, data);
	pthread_mutex_unlock(&engine->lock);
	*size = SEP_MODEL_SIZE;
	return state ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

N_API int SESepSaveObjectModelToMemoryN(NObj *hEngine, uint32_t flags, NObj **hBuffer)
{
	NBufferObj *buffer = n_buffer_new(SEP_MODEL_SIZE);
	size_t size;
	int result;
	if (!buffer)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	result = SESepSaveObjectModelToMemoryDstN(hEngine, &buffer->base, flags, &size);
	if (result < 0)
	{
		n_unref(&buffer->base);
		return result;
	}
	*hBuffer = &buffer->base;
	return N_OK;
}

/* Resets: 0 object, 1 holder, 2 background. */
static int reset(NObj *hEngine, int which)
{
	SepState *state;
	GET_ENGINE(hEngine);
	pthread_mutex_lock(&engine->lock);
	state = sep_state(engine);
	if (state && which < 2)
		memset(which ? state->holder : state->object, 0, sizeof(state->object));
	else if (state)
		reset_background(state);
	pthread_mutex_unlock(&engine->lock);
	return state ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

N_API int SESepResetObjectModel(NObj *hEngine)
{
	return reset(hEngine, 0);
}

N_API int SESepResetHolderModel(NObj *hEngine)
{
	return reset(hEngine, 1);
}

N_API int SESepResetBackgroundModel(NObj *hEngine)
{
	return reset(hEngine, 2);
}

N_API int SESepGetImageSize(NObj *hEngine, NSize *value)
{
	SepState *state;
	GET_ENGINE(hEngine);
	pthread_mutex_lock(&engine->lock);
	state = sep_state(engine);
	if (state)
		*value = state->size;
	pthread_mutex_unlock(&engine->lock);
	return state ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

/* A new size drops the background accumulated at the old one. */
N_API int SESepSetImageSize(NObj *hEngine, const NSize *value)
{
	SepState *state;
	GET_ENGINE(hEngine);
	if (!value)
		return n_error(N_E_ARGUMENT_NULL, "size is null");
	if (value->Width < 0 || value->Height < 0)
		return n_error(N_E_ARGUMENT_OUT_OF_RANGE, "size is negative");
	pthread_mutex_lock(&engine->lock);
	state = sep_state(engine);
	if (state && (state->size.Width != value->Width || state->size.Height != value->Height))
	{
		reset_background(state);
		state->size = *value;
	}
	pthread_mutex_unlock(&engine->lock);
	return state ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}
