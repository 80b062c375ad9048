/* Stand-in for the few Windows API functions (kernel32, user32) that the desktop programs call:
   there is no Windows here. Mono maps the DLL names onto this library through the <dllmap>
   entries of app.config. Nothing here touches the system: the keep-awake request is accepted,
   no mouse hook is installed, and no key reads as down. */

int SetThreadExecutionState(int esFlags) { return esFlags; }

int SetWindowsHookEx(int idHook, void *hookProc, void *hInstance, int threadId) { return 0; }

int CallNextHookEx(int hHook, int nCode, int wParam, void *lParam) { return 0; }

int GetAsyncKeyState(int vKey) { return 0; }
