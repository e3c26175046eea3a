/*
 * Stand-in for the Windows entry points (kernel32, user32) that RONIN calls and Linux lacks.
 * It is not Windows: Ronin.exe.config maps kernel32 and user32 here on other systems, so the
 * program's own calls run unchanged. There is no window placement to read or set here (the
 * calls report failure and leave the windows where the system put them); the working set and
 * the beep are left to the system.
 */
#include <stdint.h>

int32_t GetWindowPlacement(void *hwnd, void *placement)
{
    (void)hwnd; (void)placement;
    return 0;
}

int32_t SetWindowPlacement(void *hwnd, const void *placement)
{
    (void)hwnd; (void)placement;
    return 0;
}

void MessageBeep(int32_t type)
{
    (void)type;
}

int32_t SetProcessWorkingSetSize(void *process, int32_t minimum, int32_t maximum)
{
    (void)process; (void)minimum; (void)maximum;
    return 1;
}
