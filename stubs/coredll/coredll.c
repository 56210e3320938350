/*
 * Stand-in for the device's system libraries coredll.dll and aygshell.dll, which PInvoke imports.
 * Built as libcoredll.so and libaygshell.so beside the programs. There is no window to find, no
 * soft keyboard, no hardware key and no device id on this host: each function answers so that the
 * code goes on.
 */
#include <stddef.h>

void *FindWindow(const char *wndClass, const char *caption) { return NULL; }
void *GetWindow(void *hWnd, int nType) { return NULL; }
int GetPixel(void *hdc, int x, int y) { return 0; }
void SetPixel(void *hdc, int x, int y, int clr) { }
void *GetDC(void *hWnd) { return NULL; }
void ReleaseDC(void *hWnd, void *hDC) { }
int SipSetCurrentIM(unsigned char *clsid) { return 0; }
int SipShowIM(int dwFlag) { return 0; }
unsigned int RegisterHotKey(void *hWnd, int id, unsigned int fsModifiers, unsigned int vk) { return 0; }
unsigned int UnregisterFunc1(unsigned int fsModifiers, int id) { return 0; }
int KernelIoControl(int code, void *in, int inSize, unsigned char *out, int outSize, int *returned) { return 0; }
unsigned int SHFullScreen(void *hwndRequester, unsigned int dwState) { return 0; }
