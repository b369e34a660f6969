/* Stand-in for the Windows API "USER32.DLL" under Mono on Linux.
   The build compiles it to libUSER32.DLL.so beside the program.
   It holds only the three calls the program makes, and each one
   answers 0 (failure): there is no system menu and no shield icon. */
#include <stdint.h>

intptr_t GetSystemMenu(intptr_t hWnd, int bRevert) { return 0; }

int RemoveMenu(intptr_t hMenu, int nPosition, int wFlags) { return 0; }

intptr_t SendMessage(intptr_t hWnd, int Msg, intptr_t wParam, intptr_t lParam) { return 0; }
