/* Stand-in for user32, which does not exist here: the three functions that
   Utility.mf_PrepareDibBuffer calls through Dalvidor.SorgenteVideo's Win32/Win32.vb (class User32).
   There is no desktop window: GetDC hands the window's handle back as its device
   context, and GDI.GetDeviceCaps answers for the screen whatever the DC.
   Dalvidor.SorgenteVideo's project compiles it into libuser32.so beside Dalvidor.SorgenteVideo.dll,
   where Mono finds it for Lib "user32". */
static int desktop;

void *GetDesktopWindow(void) { return &desktop; }

void *GetDC(void *hwnd) { return hwnd; }

void *ReleaseDC(void *hwnd, void *hdc) { return (void *)1; }
