/*
 * The native window handle type (windows.h declares HWND as a pointer to HWND__), which
 * SCNativeWindow points to.
 */
public struct HWND__
{
	public int unused;
}
