/*
 * Stand-in for the Windows user32.dll calls the program declares (001 WindowMenus.vb:
 * GetSystemMenu, EnableMenuItem, DrawMenuBar; GlobalVariables.SendMessageINT: SendMessageA).
 * Under Mono and X11 a form has no Win32 system menu and a text box answers no window messages,
 * so this is a plain stand-in: the system menu is the window's own handle, menu items keep no
 * state (EnableMenuItem reports the item as it was, enabled), and EM_GETLINECOUNT reports the
 * one line every text box has.
 */
#include <stdint.h>

#define EM_GETLINECOUNT 0xBA

int GetSystemMenu(int hwnd, int revert) { return revert ? 0 : hwnd; }

int EnableMenuItem(int menu, int item, int enable) { return 0; }

int DrawMenuBar(int hwnd) { return 1; }

int SendMessageA(intptr_t hwnd, int msg, int wparam, intptr_t lparam)
{
    return msg == EM_GETLINECOUNT ? 1 : 0;
}
