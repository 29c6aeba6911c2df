/* Stand-in for Windows CE's coredll: the window-style calls that the Listview makes. It keeps
 * each window's style (GWL_STYLE) and extended list-view style, so that what is set reads back. */
#include <stdint.h>

#define GWL_STYLE -16
#define LVM_SETEXTENDEDLISTVIEWSTYLE 0x1036
#define LVM_GETEXTENDEDLISTVIEWSTYLE 0x1037
#define WINDOWS 256

static struct { intptr_t hwnd; int32_t style, exstyle; } windows[WINDOWS];

static int slot(intptr_t hwnd)
{
	int i;
	for (i = 0; i < WINDOWS && windows[i].hwnd != 0; i++)
		if (windows[i].hwnd == hwnd)
			return i;
	if (i == WINDOWS)
		i = (int)((uintptr_t)hwnd % WINDOWS);
	windows[i].hwnd = hwnd;
	windows[i].style = windows[i].exstyle = 0;
	return i;
}

int32_t GetWindowLong(intptr_t hwnd, int32_t index)
{
	return index == GWL_STYLE ? windows[slot(hwnd)].style : 0;
}

int32_t SetWindowLong(intptr_t hwnd, int32_t index, int32_t value)
{
	int i = slot(hwnd);
	int32_t old = windows[i].style;
	if (index != GWL_STYLE)
		return 0;
	windows[i].style = value;
	return old;
}

/* LVM_SETEXTENDEDLISTVIEWSTYLE sets the bits of the mask in wparam (all of them when it is 0) and
 * gives the old style. */
int32_t SendMessage(intptr_t hwnd, intptr_t msg, intptr_t wparam, intptr_t lparam)
{
	int i = slot(hwnd);
	int32_t old = windows[i].exstyle, mask = wparam ? (int32_t)wparam : -1;
	if (msg == LVM_SETEXTENDEDLISTVIEWSTYLE)
		windows[i].exstyle = (old & ~mask) | ((int32_t)lparam & mask);
	else if (msg != LVM_GETEXTENDEDLISTVIEWSTYLE)
		return 0;
	return old;
}
