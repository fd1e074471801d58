/*
 * Stand-in for the Windows library gdi32.dll under Mono (not the Windows library): Mono reaches
 * it through the <dllmap> in Brivelin.PrilaZo.dll.config and Brivelin.CyCore.dll.config, where
 * 022's GdiDrawing (the 2D views' grid) and 007's Cursor.GdiXorDrawing (the tools' cursors)
 * declare the pen and line calls they draw with. Mono's Graphics.GetHdc gives libgdiplus's
 * graphics itself as the device context, so a pen is its style, width and colour, selected into
 * that context, and LineTo, Rectangle and Ellipse draw on the graphics through libgdiplus (lines
 * as GDI draws them, without the end point; shapes as outlines: the cursors select a hollow
 * brush). The graphics' own transform and clip apply, so the viewport origin and clip region the
 * cursors copy from it are taken as set. A raster mode other than copying (the cursors' XOR) is
 * kept but drawn as copying. Fonts are accepted and draw nothing. Calls not here fail as before
 * (EntryPointNotFoundException).
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>

enum { PEN = 1, BRUSH, FONT };
typedef struct { int type, style, width; uint32_t color; } Object;
typedef struct { void *hdc; Object *pen; int x, y, rop; } Context;

typedef int (*create_pen_fn)(uint32_t argb, float width, int unit, void **pen);
typedef int (*delete_pen_fn)(void *pen);
typedef int (*dash_style_fn)(void *pen, int style);
typedef int (*draw_line_fn)(void *graphics, void *pen, int x1, int y1, int x2, int y2);
typedef int (*draw_shape_fn)(void *graphics, void *pen, int x, int y, int width, int height);
typedef int (*create_brush_fn)(uint32_t argb, void **brush);
typedef int (*delete_brush_fn)(void *brush);
typedef int (*fill_rect_fn)(void *graphics, void *brush, int x, int y, int width, int height);
typedef int (*get_dc_fn)(void *graphics, void **hdc);
typedef int (*release_dc_fn)(void *graphics, void *hdc);

#define CONTEXTS 16
#define OBJECTS 256
static Context contexts[CONTEXTS];
static Object *objects[OBJECTS];            /* the objects made here: only these are freed */
static Object stock[20];                    /* GetStockObject's objects */
static Object stock_pen = { PEN, 0, 1, 0 }; /* the pen a context starts with */

static void *gdiplus(const char *name)
{
	static void *lib;
	if (!lib)
		lib = dlopen("libgdiplus.so.0", RTLD_LAZY);
	return lib ? dlsym(lib, name) : NULL;
}

/* The state of a device context, made on its first use. */
static Context *context(void *hdc)
{
	Context *free_slot = NULL;
	for (int i = 0; i < CONTEXTS; i++) {
		if (contexts[i].hdc == hdc)
			return &contexts[i];
		if (!contexts[i].hdc && !free_slot)
			free_slot = &contexts[i];
	}
	if (!free_slot)
		free_slot = &contexts[0];
	free_slot->hdc = hdc;
	free_slot->pen = &stock_pen;
	free_slot->x = free_slot->y = 0;
	free_slot->rop = 13; /* R2_COPYPEN */
	return free_slot;
}

static int known(void *object)
{
	for (int i = 0; i < OBJECTS; i++)
		if (objects[i] && objects[i] == object)
			return i;
	return -1;
}

static Object *make(int type, int style, int width, uint32_t color)
{
	for (int i = 0; i < OBJECTS; i++) {
		if (objects[i])
			continue;
		Object *o = malloc(sizeof(Object));
		if (!o)
			return NULL;
		o->type = type;
		o->style = style;
		o->width = width < 1 ? 1 : width;
		o->color = color;
		objects[i] = o;
		return o;
	}
	return NULL;
}

static uint32_t argb(uint32_t colorref)
{
	return 0xFF000000u | ((colorref & 0xFF) << 16) | (colorref & 0xFF00) | ((colorref >> 16) & 0xFF);
}

void *CreatePen(int style, int width, int color)
{
	return make(PEN, style, width, (uint32_t)color);
}

void *CreateFontIndirect(void *logfont)
{
	return make(FONT, 0, 0, 0);
}

void *CreateFontIndirectW(void *logfont)
{
	return CreateFontIndirect(logfont);
}

void *GetStockObject(int index)
{
	if (index < 0 || index >= 20)
		return NULL;
	Object *o = &stock[index];
	if (!o->type) {
		/* WHITE_BRUSH..HOLLOW_BRUSH 0-5, WHITE_PEN 6, BLACK_PEN 7, NULL_PEN 8, fonts above */
		o->type = index <= 5 ? BRUSH : index <= 8 ? PEN : FONT;
		o->style = index == 8 ? 5 : 0;
		o->width = 1;
		o->color = index == 6 ? 0xFFFFFF : 0;
	}
	return o;
}

int DeleteObject(void *object)
{
	int i = known(object);
	if (i < 0)
		return 0;
	for (int c = 0; c < CONTEXTS; c++)
		if (contexts[c].hdc && contexts[c].pen == object)
			return 0; /* still selected */
	free(object);
	objects[i] = NULL;
	return 1;
}

void *SelectObject(void *hdc, void *object)
{
	Object *o = (Object *)object;
	if (!o || (known(o) < 0 && (o < stock || o >= stock + 20) && o != &stock_pen) || o->type != PEN)
		return NULL; /* brushes and fonts: shapes are outlines, texts are not drawn */
	Context *c = context(hdc);
	Object *previous = c->pen;
	c->pen = o;
	if (o == &stock_pen)
		c->hdc = NULL; /* the context's own pen back: its drawing is done */
	return previous;
}

int SetROP2(void *hdc, int mode)
{
	Context *c = context(hdc);
	int previous = c->rop;
	c->rop = mode;
	return previous;
}

int SelectClipRgn(void *hdc, void *region)
{
	return 2; /* SIMPLEREGION: the graphics' own clip applies */
}

int SetViewportOrgEx(void *hdc, int x, int y, int *point)
{
	if (point)
		point[0] = point[1] = 0;
	return 1; /* the graphics' own transform applies */
}

int MoveToEx(void *hdc, int x, int y, int *point)
{
	Context *c = context(hdc);
	if (point) {
		point[0] = c->x;
		point[1] = c->y;
	}
	c->x = x;
	c->y = y;
	return 1;
}

/* A libgdiplus pen of the selected pen, or NULL for none. */
static void *gp_pen_of(Object *pen)
{
	create_pen_fn create_pen = (create_pen_fn)gdiplus("GdipCreatePen1");
	dash_style_fn dash_style = (dash_style_fn)gdiplus("GdipSetPenDashStyle");
	void *gp_pen = NULL;
	if (pen->style == 5 || !create_pen || create_pen(argb(pen->color), (float)pen->width, 2 /* UnitPixel */, &gp_pen) != 0)
		return NULL;
	if (dash_style && pen->style >= 1 && pen->style <= 4)
		dash_style(gp_pen, pen->style);
	return gp_pen;
}

/* From the current position to (x, y), the end point left out, as GDI draws. */
static int line_to(void *hdc, int x, int y)
{
	Context *c = context(hdc);
	Object *pen = c->pen;
	int x0 = c->x, y0 = c->y, ok = 0;
	c->x = x;
	c->y = y;
	if (pen->style == 5) /* PS_NULL */
		return 1;
	if ((x0 == x || y0 == y) && pen->style == 0) {
		create_brush_fn create_brush = (create_brush_fn)gdiplus("GdipCreateSolidFill");
		delete_brush_fn delete_brush = (delete_brush_fn)gdiplus("GdipDeleteBrush");
		fill_rect_fn fill_rect = (fill_rect_fn)gdiplus("GdipFillRectangleI");
		void *brush = NULL;
		if (!create_brush || !delete_brush || !fill_rect || create_brush(argb(pen->color), &brush) != 0)
			return 0;
		int half = pen->width / 2;
		if (y0 == y)
			ok = fill_rect(hdc, brush, x0 < x ? x0 : x + 1, y0 - half, abs(x - x0), pen->width) == 0;
		else
			ok = fill_rect(hdc, brush, x0 - half, y0 < y ? y0 : y + 1, pen->width, abs(y - y0)) == 0;
		delete_brush(brush);
		return ok;
	}
	delete_pen_fn delete_pen = (delete_pen_fn)gdiplus("GdipDeletePen");
	draw_line_fn draw_line = (draw_line_fn)gdiplus("GdipDrawLineI");
	void *gp_pen = gp_pen_of(pen);
	if (!gp_pen || !delete_pen || !draw_line)
		return 0;
	ok = draw_line(hdc, gp_pen, x0, y0, x, y) == 0;
	delete_pen(gp_pen);
	return ok;
}

/* The outline of a rectangle or ellipse in the box, right and bottom edges left out. */
static int shape(void *hdc, const char *name, int left, int top, int right, int bottom)
{
	Context *c = context(hdc);
	delete_pen_fn delete_pen = (delete_pen_fn)gdiplus("GdipDeletePen");
	draw_shape_fn draw = (draw_shape_fn)gdiplus(name);
	void *gp_pen = gp_pen_of(c->pen);
	if (!gp_pen || !delete_pen || !draw)
		return 0;
	int ok = draw(hdc, gp_pen, left, top, right - left - 1, bottom - top - 1) == 0;
	delete_pen(gp_pen);
	return ok;
}

/* libgdiplus keeps a graphics busy while its device context is out: the context goes back for
 * each drawing and is taken again. */
static int drawing(void *hdc, int what, int a, int b, int c, int d)
{
	get_dc_fn get_dc = (get_dc_fn)gdiplus("GdipGetDC");
	release_dc_fn release_dc = (release_dc_fn)gdiplus("GdipReleaseDC");
	void *again = NULL;
	int released = get_dc && release_dc && release_dc(hdc, hdc) == 0;
	int ok = what == 0 ? line_to(hdc, a, b)
	       : shape(hdc, what == 1 ? "GdipDrawRectangleI" : "GdipDrawEllipseI", a, b, c, d);
	if (released)
		get_dc(hdc, &again);
	return ok;
}

int LineTo(void *hdc, int x, int y)
{
	return drawing(hdc, 0, x, y, 0, 0);
}

int Rectangle(void *hdc, int left, int top, int right, int bottom)
{
	return drawing(hdc, 1, left, top, right, bottom);
}

int Ellipse(void *hdc, int left, int top, int right, int bottom)
{
	return drawing(hdc, 2, left, top, right, bottom);
}
