/* Device stand-in for CoreDll.dll, the Windows Mobile kernel library: no device is rebuilt here. */
/* KernelIoControl reports the control code it is asked for on standard output and in
   KernelIoControl.log in the working directory, and answers nonzero as a device that takes it. */
#include <stdio.h>

int KernelIoControl(int dwIoControlCode, void *lpInBuf, int nInBufSize,
                    void *lpOutBuf, int nOutBufSize, int *lpBytesReturned)
{
    FILE *log = fopen("KernelIoControl.log", "a");

    printf("KernelIoControl 0x%08X\n", (unsigned) dwIoControlCode);
    fflush(stdout);
    if (log != NULL) {
        fprintf(log, "KernelIoControl 0x%08X\n", (unsigned) dwIoControlCode);
        fclose(log);
    }
    return 1;
}
