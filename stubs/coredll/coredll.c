/*
 * Stand-in for coredll.dll, the Windows CE system library, with the six calls the calculator
 * imports from it (Module2.vb, MxCalcSE.vb, ProcessInfo.vb). Built as libcoredll.so next to
 * MxCalcSE.exe, where Mono finds it for "coredll.dll" and "coredll". Windows are X11 top-level
 * windows here.
 */
#include <stdio.h>
#include <string.h>
#include <stdint.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

/* There is no soft input panel to show or hide: the call succeeds. */
int SipShowIM(int flags)
{
	return 1;
}

/* Depth-first search below w for a mapped window whose WM_NAME is title. */
static Window find_title(Display *d, Window w, const char *title)
{
	Window root, parent, *children = NULL, found = 0;
	unsigned int n, i;
	char *name = NULL;
	XWindowAttributes attr;

	if (XFetchName(d, w, &name) && name) {
		int same = strcmp(name, title) == 0;
		XFree(name);
		if (same && XGetWindowAttributes(d, w, &attr) && attr.map_state == IsViewable)
			return w;
	}
	if (!XQueryTree(d, w, &root, &parent, &children, &n))
		return 0;
	for (i = 0; i < n && !found; i++)
		found = find_title(d, children[i], title);
	if (children)
		XFree(children);
	return found;
}

/* The shown top-level window titled windowName, or 0; the class name is not looked at. */
intptr_t FindWindow(const char *className, const char *windowName)
{
	Display *d = XOpenDisplay(NULL);
	Window w;

	if (!d || !windowName)
		return 0;
	w = find_title(d, DefaultRootWindow(d), windowName);
	XCloseDisplay(d);
	return (intptr_t)w;
}

/* SW_MINIMIZE (6) asks the window manager to iconify the window; other commands do nothing. */
int ShowWindow(intptr_t hwnd, int cmd)
{
	Display *d;
	int done;

	if (cmd != 6 || !hwnd || !(d = XOpenDisplay(NULL)))
		return 0;
	done = XIconifyWindow(d, (Window)hwnd, DefaultScreen(d));
	XCloseDisplay(d);
	return done != 0;
}

/* There is no device program to start (peghelp.exe): the request goes to stderr as success. */
int CreateProcess(const char *imageName, const char *cmdLine, void *processAttributes,
	void *threadAttributes, int inheritHandles, int creationFlags, void *environment,
	void *currentDir, void *startupInfo, void *processInfo)
{
	fprintf(stderr, "CreateProcess: %s %s\n", imageName ? imageName : "", cmdLine ? cmdLine : "");
	return 1;
}

/* CreateProcess above hands out no process or thread handle, so there is none to close. */
int CloseHandle(intptr_t handle)
{
	return 1;
}

/* There is no caret position to report: the call fails. */
int GetCaretPos(void *point)
{
	return 0;
}
