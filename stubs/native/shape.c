/*
 * Stand-in: SEShape, a polygon of PointD held natively, with the geometry the samples call.
 * Written for this repository.
 */
#include <math.h>
#include <stdlib.h>
#include <string.h>
#include "core.h"

static void shape_destroy(NObj *obj)
{
	free(((SEShapeObj *)obj)->points);
}

static NObj *shape_clone(const NObj *obj)
{
	const SEShapeObj *shape = (const SEShapeObj *)obj;
	SEShapeObj *clone = se_shape_new();
	int i;
	if (!clone)
		return NULL;
	for (i = 0; i < shape->count; i++)
		se_shape_add(clone, shape->points[i]);
	clone->heading = shape->heading;
	return &clone->base;
}

const NTypeInfo SEShapeType = { "SEShape", shape_destroy, shape_clone };

N_TYPE_OF(SEShapeTypeOf, SEShapeType)

SEShapeObj *se_shape_new(void)
{
	return (SEShapeObj *)n_new(&SEShapeType, sizeof(SEShapeObj));
}

static int shape_insert(SEShapeObj *shape, int index, PointD point)
{
	if (shape->count == shape->capacity)
	{
		int capacity = shape->capacity ? shape->capacity * 2 : 8;
		PointD *points = realloc(shape->points, capacity * sizeof(PointD));
		if (!points)
			return n_error(N_E_OUT_OF_MEMORY, "out of memory");
		shape->points = points;
		shape->capacity = capacity;
	}
	memmove(shape->points + index + 1, shape->points + index, (shape->count - index) * sizeof(PointD));
	shape->points[index] = point;
	shape->count++;
	return N_OK;
}

int se_shape_add(SEShapeObj *shape, PointD point)
{
	return shape_insert(shape, shape->count, point);
}

static double shape_area(const SEShapeObj *shape)
{
	double area = 0;
	int i;
	for (i = 0; i < shape->count; i++)
	{
		PointD a = shape->points[i], b = shape->points[(i + 1) % shape->count];
		area += a.X * b.Y - b.X * a.Y;
	}
	return area / 2;
}

PointD se_shape_center(const SEShapeObj *shape)
{
	PointD center = { 0, 0 };
	double area = shape_area(shape);
	int i;
	if (shape->count == 0)
		return center;
	if (fabs(area) < 1e-9)
	{
		for (i = 0; i < shape->count; i++)
		{
			center.X += shape->points[i].X / shape->count;
			center.Y += shape->points[i].Y / shape->count;
		}
		return center;
	}
	for (i = 0; i < shape->count; i++)
	{
		PointD a = shape->points[i], b = shape->points[(i + 1) % shape->count];
		double cross = a.X * b.Y - b.X * a.Y;
		center.X += (a.X + b.X) * cross;
		center.Y += (a.Y + b.Y) * cross;
	}
	center.X /= 6 * area;
	center.Y /= 6 * area;
	return center;
}

static double orientation(PointD a, PointD b, PointD c)
{
	return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);
}

static int segments_cross(PointD a, PointD b, PointD c, PointD d)
{
	double d1 = orientation(c, d, a), d2 = orientation(c, d, b);
	double d3 = orientation(a, b, c), d4 = orientation(a, b, d);
	if (((d1 > 0 && d2 < 0) || (d1 < 0 && d2 > 0)) && ((d3 > 0 && d4 < 0) || (d3 < 0 && d4 > 0)))
		return 1;
	/* touching counts as crossing for edges that are not neighbours */
	return (d1 == 0 && fmin(c.X, d.X) <= a.X && a.X <= fmax(c.X, d.X) && fmin(c.Y, d.Y) <= a.Y && a.Y <= fmax(c.Y, d.Y))
		|| (d3 == 0 && fmin(a.X, b.X) <= c.X && c.X <= fmax(a.X, b.X) && fmin(a.Y, b.Y) <= c.Y && c.Y <= fmax(a.Y, b.Y));
}

int se_shape_is_valid(const SEShapeObj *shape)
{
	int n = shape->count, i, j;
	if (n < 3 || fabs(shape_area(shape)) < 1e-9)
		return 0;
	for (i = 0; i < n; i++)
		for (j = i + 2; j < n; j++)
		{
			if (i == 0 && j == n - 1)
				continue;
			if (segments_cross(shape->points[i], shape->points[i + 1], shape->points[j], shape->points[(j + 1) % n]))
				return 0;
		}
	return 1;
}

static double segment_distance(PointD p, PointD a, PointD b)
{
	double dx = b.X - a.X, dy = b.Y - a.Y, len = dx * dx + dy * dy, t = 0;
	if (len > 0)
		t = fmax(0, fmin(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len));
	return hypot(p.X - (a.X + t * dx), p.Y - (a.Y + t * dy));
}

double se_shape_test(const SEShapeObj *shape, PointD p, int measure)
{
	int n = shape->count, i, inside = 0;
	double distance = INFINITY;
	for (i = 0; i < n; i++)
	{
		PointD a = shape->points[i], b = shape->points[(i + 1) % n];
		if ((a.Y > p.Y) != (b.Y > p.Y) && p.X < a.X + (p.Y - a.Y) * (b.X - a.X) / (b.Y - a.Y))
			inside = !inside;
		distance = fmin(distance, segment_distance(p, a, b));
	}
	if (n < 3)
		inside = 0;
	if (!measure)
		return inside ? 1 : -1;
	if (n == 0)
		return -INFINITY;
	return inside ? distance : -distance;
}

static void shape_transform(SEShapeObj *shape, double angle, double scale, PointD move)
{
	PointD c = se_shape_center(shape);
	double cs = cos(angle) * scale, sn = sin(angle) * scale;
	int i;
	for (i = 0; i < shape->count; i++)
	{
		double x = shape->points[i].X - c.X, y = shape->points[i].Y - c.Y;
		shape->points[i].X = c.X + x * cs - y * sn + move.X;
		shape->points[i].Y = c.Y + x * sn + y * cs + move.Y;
	}
}

#define GET_SHAPE(obj) N_GET(SEShapeObj, shape, obj, SEShapeType, "not a shape")
#define CHECK_UNLOCKED() \
	if (shape->locked) \
		return n_error(N_E_INVALID_OPERATION, "shape is locked")
#define CHECK_INDEX(index, limit) \
	if ((index) < 0 || (index) >= (limit)) \
		return n_error(N_E_ARGUMENT_OUT_OF_RANGE, "index is out of range")

N_API int SEShapeCreate(NObj **value)
{
	*value = (NObj *)se_shape_new();
	return *value ? N_OK : n_error(N_E_OUT_OF_MEMORY, "out of memory");
}

N_API int SEShapeIsValid(NObj *obj, int *value)
{
	GET_SHAPE(obj);
	*value = se_shape_is_valid(shape);
	return N_OK;
}

N_API int SEShapeIsLocked(NObj *obj, int *value)
{
	GET_SHAPE(obj);
	*value = shape->locked;
	return N_OK;
}

N_API int SEShapeGetHeading(NObj *obj, double *value)
{
	GET_SHAPE(obj);
	*value = shape->heading;
	return N_OK;
}

N_API int SEShapeSetHeading(NObj *obj, double value)
{
	PointD none = { 0, 0 };
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	shape_transform(shape, value - shape->heading, 1, none);
	shape->heading = value;
	return N_OK;
}

N_API int SEShapeGetCenter(NObj *obj, PointD *value)
{
	GET_SHAPE(obj);
	*value = se_shape_center(shape);
	return N_OK;
}

N_API int SEShapeTestPoint(NObj *obj, const PointD *point, int measureDistance, double *value)
{
	GET_SHAPE(obj);
	*value = se_shape_test(shape, *point, measureDistance);
	return N_OK;
}

N_API int SEShapeRotate(NObj *obj, double angle)
{
	PointD none = { 0, 0 };
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	shape_transform(shape, angle, 1, none);
	shape->heading += angle;
	return N_OK;
}

N_API int SEShapeTranslate(NObj *obj, const PointD *distance)
{
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	shape_transform(shape, 0, 1, *distance);
	return N_OK;
}

N_API int SEShapeScale(NObj *obj, double scale)
{
	PointD none = { 0, 0 };
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	if (!(scale > 0))
		return n_error(N_E_ARGUMENT_OUT_OF_RANGE, "scale must be positive");
	shape_transform(shape, 0, scale, none);
	return N_OK;
}

N_API int SEShapeGetPointCount(NObj *obj, int *count)
{
	GET_SHAPE(obj);
	*count = shape->count;
	return N_OK;
}

N_API int SEShapeGetPoint(NObj *obj, int index, PointD *point)
{
	GET_SHAPE(obj);
	CHECK_INDEX(index, shape->count);
	*point = shape->points[index];
	return N_OK;
}

N_API int SEShapeGetPoints(NObj *obj, PointD **points, int *count)
{
	GET_SHAPE(obj);
	*points = n_alloc(shape->count * sizeof(PointD));
	if (!*points)
		return n_error(N_E_OUT_OF_MEMORY, "out of memory");
	memcpy(*points, shape->points, shape->count * sizeof(PointD));
	*count = shape->count;
	return N_OK;
}

N_API int SEShapeSetPointEx(NObj *obj, int index, const PointD *point)
{
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	CHECK_INDEX(index, shape->count);
	shape->points[index] = *point;
	return N_OK;
}

N_API int SEShapeAddPoint(NObj *obj, const PointD *point, int *index)
{
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	*index = shape->count;
	return se_shape_add(shape, *point);
}

N_API int SEShapeInsertPointEx(NObj *obj, int index, const PointD *point)
{
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	CHECK_INDEX(index, shape->count + 1);
	return shape_insert(shape, index, *point);
}

N_API int SEShapeRemovePointAt(NObj *obj, int index)
{
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	CHECK_INDEX(index, shape->count);
	memmove(shape->points + index, shape->points + index + 1, (shape->count - index - 1) * sizeof(PointD));
	shape->count--;
	return N_OK;
}

N_API int SEShapeClearPoints(NObj *obj)
{
	GET_SHAPE(obj);
	CHECK_UNLOCKED();
	shape->count = 0;
	return N_OK;
}
