/* Stand-in for user32.dll SetWindowLong (007 UserLoginForm and DeptLoginForm give their borderless
 * forms a system menu and a minimize box): there are no Win32 window styles here, nothing changes. */
#include <stdint.h>
intptr_t SetWindowLong(void *hWnd, int nIndex, int iNewLong) { return 0; }
