/*
 * Stand-in for the Windows library gdi32.dll under Mono (not the Windows library): Mono reaches
 * it through the <dllmap> in Brivelin.PrilaZo.dll.config, where 022's GdiDrawing declares the
 * pen and line calls the 2D views' grid draws with (007's V2DGridRectangular). Mono's
 * Graphics.GetHdc gives libgdiplus's graphics itself as the device context, so a pen is its
 * style, width and colour, selected into that context, and LineTo draws on the graphics through
 * libgdiplus (as GDI, without the end point). Calls not here fail as before
 * (EntryPointNotFoundException).
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>

typedef struct { int style, width; uint32_t color; } Pen;
typedef struct { void *hdc; Pen *pen; int x, y, rop; } Context;

typedef int (*create_pen_fn)(uint32_t argb, float width, int unit, void **pen);
typedef int (*delete_pen_fn)(void *pen);
typedef int (*dash_style_fn)(void *pen, int style);
typedef int (*draw_line_fn)(void *graphics, void *pen, int x1, int y1, int x2, int y2);
typedef int (*create_brush_fn)(uint32_t argb, void **brush);
typedef int (*delete_brush_fn)(void *brush);
typedef int (*fill_rect_fn)(void *graphics, void *brush, int x, int y, int width, int height);
typedef int (*get_dc_fn)(void *graphics, void **hdc);
typedef int (*release_dc_fn)(void *graphics, void *hdc);

#define CONTEXTS 16
static Context contexts[CONTEXTS];
static Pen stock_pen = { 0, 1, 0 }; /* the pen a context starts with */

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

static uint32_t argb(uint32_t colorref)
{
	return 0xFF000000u | ((colorref & 0xFF) << 16) | (colorref & 0xFF00) | ((colorref >> 16) & 0xFF);
}

void *CreatePen(int style, int width, int color)
{
	Pen *pen = malloc(sizeof(Pen));
	if (!pen)
		return NULL;
	pen->style = style;
	pen->width = width < 1 ? 1 : width;
	pen->color = (uint32_t)color;
	return pen;
}

int DeleteObject(void *object)
{
	if (!object || object == &stock_pen)
		return 0;
	for (int i = 0; i < CONTEXTS; i++)
		if (contexts[i].pen == object)
			return 0; /* still selected */
	free(object);
	return 1;
}

void *SelectObject(void *hdc, void *object)
{
	Context *c = context(hdc);
	Pen *previous = c->pen;
	c->pen = object ? (Pen *)object : &stock_pen;
	if (c->pen == &stock_pen)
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

/* From the current position to (x, y), the end point left out, as GDI draws. */
static int line_to(void *hdc, int x, int y)
{
	Context *c = context(hdc);
	Pen *pen = c->pen;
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
	create_pen_fn create_pen = (create_pen_fn)gdiplus("GdipCreatePen1");
	delete_pen_fn delete_pen = (delete_pen_fn)gdiplus("GdipDeletePen");
	dash_style_fn dash_style = (dash_style_fn)gdiplus("GdipSetPenDashStyle");
	draw_line_fn draw_line = (draw_line_fn)gdiplus("GdipDrawLineI");
	void *gp_pen = NULL;
	if (!create_pen || !delete_pen || !draw_line || create_pen(argb(pen->color), (float)pen->width, 2 /* UnitPixel */, &gp_pen) != 0)
		return 0;
	if (dash_style && pen->style >= 1 && pen->style <= 4)
		dash_style(gp_pen, pen->style);
	ok = draw_line(hdc, gp_pen, x0, y0, x, y) == 0;
	delete_pen(gp_pen);
	return ok;
}

/* libgdiplus keeps a graphics busy while its device context is out: the context goes back for
 * the drawing and is taken again. */
int LineTo(void *hdc, int x, int y)
{
	get_dc_fn get_dc = (get_dc_fn)gdiplus("GdipGetDC");
	release_dc_fn release_dc = (release_dc_fn)gdiplus("GdipReleaseDC");
	void *again = NULL;
	if (!get_dc || !release_dc || release_dc(hdc, hdc) != 0)
		return line_to(hdc, x, y);
	int ok = line_to(hdc, x, y);
	get_dc(hdc, &again);
	return ok;
}
