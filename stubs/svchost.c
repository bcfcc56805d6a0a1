/* Stand-in for Windows' svchost.exe, built as an executable named svchost so that
   Process.GetProcessesByName("svchost") finds it. Each argument names one service
   that it hosts, as ServiceName=Display Name; advapi32.c reads them from /proc.
   It does nothing but wait until it is killed. */
#include <unistd.h>

int main(void)
{
    for (;;)
        pause();
}
