/*
 * Declares a structure shaped like the Win32 LOGFONT for native font calls, and a NativeWindow
 * subclass that releases its window handle on disposal. Dispose() calls Dispose(true), which runs
 * Destroy and then DeinitSCNW.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;


/// <summary>
/// Field order, widths and the ANSI character set follow the LOGFONT layout, so the class can be
/// marshalled as that structure.
/// </summary>
[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
class SCLOGFONT
{
	public int lfHeight;
    
	public int lfWidth;
    
	public int lfEscapement;
    
	public int lfOrientation;
    
	public int lfWeight;
    
	public byte lfItalic;
    
	public byte lfUnderline;
    
	public byte lfStrikeOut;
    
	public byte lfCharSet;
    
	public byte lfOutPrecision;
    
	public byte lfClipPrecision;
    
	public byte lfQuality;
    
	public byte lfPitchAndFamily;
	/// <summary>
	/// Marshalled as a fixed 32-byte buffer that includes the terminator, so at most 31 characters
	/// of the name survive.
	/// </summary>
	[MarshalAs(UnmanagedType.ByValTStr, SizeConst=32)]
	public string lfFaceName;
    
	public SCLOGFONT([MarshalAs(UnmanagedType.U1)]bool dummy)
	{
		lfHeight =0;
		lfWidth = 0;
		lfEscapement = 0;
		lfOrientation = 0;
		lfWeight = 0;
		lfItalic = 0;
		lfUnderline = 0;
		lfStrikeOut = 0;
		lfCharSet = 0;
		lfOutPrecision = 0;
		lfClipPrecision = 0;
		lfQuality = 0;
		lfPitchAndFamily = 0;
		lfFaceName = new string(' ',32);
	}
		
}

public class SCNativeWindow: NativeWindow, IDisposable { 
    protected unsafe HWND__* m_hWnd;
	protected Control m_pParent;

	public SCNativeWindow() 
	{
	}

	private void Destroy()
	{
		DeinitSCNW();
	}
	public void DeinitSCNW()
	{
		// ReleaseHandle detaches this object from the window without destroying the window itself.
		ReleaseHandle();
	}

	protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) 
	{
		if(disposing) 
		{
			Destroy();
		}
	}
	public void Dispose() 
	{
		Dispose(true);
		GC.SuppressFinalize(this);
	}


}
