/* Stand-in for the Windows calls that Form1 declares (user32 and kernel32), which this
 * machine lacks. Built twice, as libuser32.so and libkernel32.so, which Mono loads from
 * LD_LIBRARY_PATH. Its model: a window handle is the process id of the running terminal. */
#include <poll.h>
#include <signal.h>
#include <sys/syscall.h>
#include <unistd.h>

#define WM_CLOSE 0x10
#define WAIT_TIMEOUT 258

int GetWindowThreadProcessId(int hwnd, int *lpdwProcessId)
{
    *lpdwProcessId = (hwnd > 0 && kill(hwnd, 0) == 0) ? hwnd : 0;
    return *lpdwProcessId;
}

/* the handle is a pidfd, which becomes readable when the process ends */
int OpenProcess(int dwDesiredAccess, int bInheritHandle, int dwProcessId)
{
    int fd = syscall(SYS_pidfd_open, dwProcessId, 0);
    return fd < 0 ? 0 : fd;
}

int PostMessageA(int hwnd, int wMsg, int wParam, int lParam)
{
    return wMsg == WM_CLOSE && kill(hwnd, SIGTERM) == 0;
}

int WaitForSingleObject(int hProcess, int Timeout)
{
    struct pollfd p = { hProcess, POLLIN, 0 };
    return poll(&p, 1, Timeout) == 1 ? 0 : WAIT_TIMEOUT;
}

int CloseHandle(int hObject)
{
    return close(hObject) == 0;
}
