/* Stand-in for the Windows User32 mouse hook that IdleDetector installs, for Linux under Mono,
   built into libUser32.so. The mouse is a device: DeliverMouseMove stands in for it. */
#define WM_MOUSEMOVE 0x0200
#define HC_ACTION 0

typedef int (*HookProc)(int nCode, void *wParam, void *lParam);

static HookProc hook;

int SetWindowsHookEx(int idHook, HookProc proc, void *hInstance, int threadId)
{
    hook = proc;
    return 1;
}

int CallNextHookEx(int idHook, int nCode, void *wParam, void *lParam)
{
    return 0;
}

int UnhookWindowsHookEx(int idHook)
{
    hook = 0;
    return 1;
}

/* Hands a mouse-move message to the installed hook, as Windows does when the hooked thread
   takes one; nothing happens when no hook is installed. */
void DeliverMouseMove(void)
{
    if (hook)
        hook(HC_ACTION, (void *)WM_MOUSEMOVE, 0);
}
