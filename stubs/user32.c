/*
 * Stand-in for Windows user32: ReleaseCapture and SendMessage, as declared by
 * pelmeDex (deFormularios.vb, yFormularios.vb) to let the user drag or resize
 * borderless forms. A plain stand-in: both only return, and nothing asks a
 * window manager to move or size the window, so dragging a frame's title or
 * edge moves and sizes nothing here (on Windows these calls do it). Mono maps
 * "user32.DLL" to this library through pelmeDex.dll.config.
 */
#include <stdint.h>

int ReleaseCapture(void)
{
    return 1;
}

intptr_t SendMessage(void *hwnd, int msg, intptr_t wparam, intptr_t lparam)
{
    (void)hwnd; (void)msg; (void)wparam; (void)lparam;
    return 0;
}

intptr_t SendMessageA(void *hwnd, int msg, intptr_t wparam, intptr_t lparam)
{
    return SendMessage(hwnd, msg, wparam, lparam);
}
