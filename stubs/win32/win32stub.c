/*
 * Stand-in for the Windows host's user32, gdi32 and kernel32 under Mono on Linux, where these
 * libraries do not exist. It holds only the functions that TaltaFen.Components (Win32Wrapper,
 * CaptionButtonPlus) and NetCon call; the assemblies reach it through <dllmap> entries in their
 * .config files. A window handle is the X window that a Mono handle is. Mono's message loop never
 * calls a procedure set here: messages reach it only through SendMessage.
 */
#include <X11/Xlib.h>
#include <stdint.h>
#include <unistd.h>

#define GWL_WNDPROC (-4)
#define GWL_STYLE (-16)
#define WS_VISIBLE 0x10000000
#define WM_NCHITTEST 0x0084
#define WM_NCACTIVATE 0x0086
#define HTNOWHERE 0
#define HTCLIENT 1
#define HTCAPTION 2
/* Height of the caption band at the top of a window: the frame and the caption bar. */
#define CAPTION_BAND 24
#define MAX_WINDOWS 64
#define MAX_DCS 16

typedef int (*WNDPROC)(void *hwnd, unsigned msg, unsigned wparam, unsigned lparam);
typedef struct { int left, top, right, bottom; } RECT;
typedef struct { int x, y; } POINT;
typedef struct { void *hwnd; WNDPROC wndproc; int style; } WINDOW;

extern int GdipCreateFromXDrawable_linux(Drawable drawable, Display *display, void **graphics);
extern int GdipDeleteGraphics(void *graphics);

static WINDOW windows[MAX_WINDOWS];
static void *dcs[MAX_DCS];
static Display *display;
static void *capture;
static int (*previous_handler)(Display *, XErrorEvent *);

/* A window that is already gone gives an X error on this connection: it is a failed call, not an exit. */
static int own_error_handler(Display *d, XErrorEvent *e)
{
	if (d == display || previous_handler == NULL) return 0;
	return previous_handler(d, e);
}

static Display *get_display(void)
{
	if (display == NULL) {
		display = XOpenDisplay(NULL);
		if (display != NULL) previous_handler = XSetErrorHandler(own_error_handler);
	}
	return display;
}

int GetWindowRect(void *hwnd, RECT *rect)
{
	Display *d = get_display();
	XWindowAttributes attributes;
	Window child;
	int x, y;
	if (d == NULL || !XGetWindowAttributes(d, (Window)hwnd, &attributes)) return 0;
	if (!XTranslateCoordinates(d, (Window)hwnd, attributes.root, 0, 0, &x, &y, &child)) return 0;
	rect->left = x;
	rect->top = y;
	rect->right = x + attributes.width;
	rect->bottom = y + attributes.height;
	return 1;
}

static int translate(void *hwnd, POINT *point, int to_screen)
{
	Display *d = get_display();
	XWindowAttributes attributes;
	Window child;
	if (d == NULL || !XGetWindowAttributes(d, (Window)hwnd, &attributes)) return 0;
	if (to_screen)
		return XTranslateCoordinates(d, (Window)hwnd, attributes.root, point->x, point->y, &point->x, &point->y, &child);
	return XTranslateCoordinates(d, attributes.root, (Window)hwnd, point->x, point->y, &point->x, &point->y, &child);
}

int ClientToScreen(void *hwnd, POINT *point) { return translate(hwnd, point, 1); }
int ScreenToClient(void *hwnd, POINT *point) { return translate(hwnd, point, 0); }

/* The procedure a window has before anyone subclasses it. */
static int default_proc(void *hwnd, unsigned msg, unsigned wparam, unsigned lparam)
{
	RECT rect;
	int x = (short)(lparam & 0xffff), y = (short)(lparam >> 16);
	(void)wparam;
	switch (msg) {
	case WM_NCHITTEST:
		if (!GetWindowRect(hwnd, &rect) || x < rect.left || x >= rect.right || y < rect.top || y >= rect.bottom)
			return HTNOWHERE;
		return y < rect.top + CAPTION_BAND ? HTCAPTION : HTCLIENT;
	case WM_NCACTIVATE:
		return 1;
	}
	return 0;
}

static WINDOW *find_window(void *hwnd)
{
	XWindowAttributes attributes;
	int i, free_slot = -1;
	for (i = 0; i < MAX_WINDOWS; i++) {
		if (windows[i].hwnd == hwnd) return &windows[i];
		if (windows[i].hwnd == NULL && free_slot < 0) free_slot = i;
	}
	if (free_slot < 0) return NULL;
	windows[free_slot].hwnd = hwnd;
	windows[free_slot].wndproc = default_proc;
	windows[free_slot].style = 0;
	if (get_display() != NULL && XGetWindowAttributes(display, (Window)hwnd, &attributes)
	    && attributes.map_state == IsViewable)
		windows[free_slot].style = WS_VISIBLE;
	return &windows[free_slot];
}

intptr_t SetWindowLong(void *hwnd, int index, intptr_t value)
{
	WINDOW *window = find_window(hwnd);
	intptr_t old;
	if (window == NULL) return 0;
	if (index == GWL_WNDPROC) {
		old = (intptr_t)window->wndproc;
		window->wndproc = value ? (WNDPROC)value : default_proc;
		return old;
	}
	if (index == GWL_STYLE) {
		old = window->style;
		window->style = (int)value;
		return old;
	}
	return 0;
}

int GetWindowLong(void *hwnd, int index)
{
	WINDOW *window = find_window(hwnd);
	return window != NULL && index == GWL_STYLE ? window->style : 0;
}

int SendMessage(void *hwnd, int msg, int wparam, int lparam)
{
	WINDOW *window = find_window(hwnd);
	WNDPROC proc = window != NULL ? window->wndproc : default_proc;
	return proc(hwnd, (unsigned)msg, (unsigned)wparam, (unsigned)lparam);
}

void *SetCapture(void *hwnd)
{
	void *previous = capture;
	capture = hwnd;
	return previous;
}

int ReleaseCapture(void)
{
	capture = NULL;
	return 1;
}

/* A device context is a libgdiplus graphics on the window, which Mono's Graphics.FromHdc accepts. */
void *GetWindowDC(void *hwnd)
{
	void *graphics = NULL;
	int i;
	if (get_display() == NULL || GdipCreateFromXDrawable_linux((Drawable)hwnd, display, &graphics) != 0) return NULL;
	for (i = 0; i < MAX_DCS; i++)
		if (dcs[i] == NULL) { dcs[i] = graphics; break; }
	return graphics;
}

static int free_dc(void *hdc)
{
	int i;
	for (i = 0; i < MAX_DCS; i++)
		if (hdc != NULL && dcs[i] == hdc) {
			dcs[i] = NULL;
			GdipDeleteGraphics(hdc);
			XFlush(display);
			return 1;
		}
	return 0;
}

int ReleaseDC(void *hwnd, void *hdc) { (void)hwnd; return free_dc(hdc); }

/* Only device contexts are made here, so they are all this can free. */
int DeleteObject(void *object) { return free_dc(object); }

int GetCurrentProcessId(void) { return (int)getpid(); }
