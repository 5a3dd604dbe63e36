''' <summary>
''' A picture loaded by the FreeImage library (Debian's libfreeimage3): what FreeImage reads (tga,
''' jpg, png and more), handed to GDI+ as a Bitmap.
''' </summary>
Public Class freeImag3
    Implements IDisposable

    ''' <summary>
    ''' Each Declare binds to the shared library by file name. FreeImage format codes are integers,
    ''' and a negative code means the format is unknown.
    ''' </summary>
    Private Declare Function FreeImage_GetFileType Lib "libfreeimage.so.3" (ByVal filename As String, ByVal size As Integer) As Integer
    Private Declare Function FreeImage_GetFIFFromFilename Lib "libfreeimage.so.3" (ByVal filename As String) As Integer
    Private Declare Function FreeImage_Load Lib "libfreeimage.so.3" (ByVal format As Integer, ByVal filename As String, ByVal flags As Integer) As IntPtr
    Private Declare Sub FreeImage_Unload Lib "libfreeimage.so.3" (ByVal dib As IntPtr)
    Private Declare Function FreeImage_ConvertTo32Bits Lib "libfreeimage.so.3" (ByVal dib As IntPtr) As IntPtr
    Private Declare Function FreeImage_GetWidth Lib "libfreeimage.so.3" (ByVal dib As IntPtr) As Integer
    Private Declare Function FreeImage_GetHeight Lib "libfreeimage.so.3" (ByVal dib As IntPtr) As Integer
    Private Declare Sub FreeImage_ConvertToRawBits Lib "libfreeimage.so.3" (ByVal bits As IntPtr, ByVal dib As IntPtr, ByVal pitch As Integer, ByVal bpp As Integer, ByVal redMask As Integer, ByVal greenMask As Integer, ByVal blueMask As Integer, ByVal topDown As Integer)

    ''' <summary>
    ''' m_dib is the native FreeImage bitmap that this object owns. Dispose frees it and sets it
    ''' back to zero.
    ''' </summary>
    Private m_dib As IntPtr

    ''' <summary>Throws an IOException when FreeImage cannot read the file.</summary>
    Public Shared Function fromFile(ByVal path As String) As freeImag3
        ' The file's content is checked first. If that finds no known format, the file name's
        ' extension decides, so a file such as "x.tga" is still recognised.
        Dim format As Integer = FreeImage_GetFileType(path, 0)
        If format < 0 Then format = FreeImage_GetFIFFromFilename(path)
        Dim dib As IntPtr = IntPtr.Zero
        If format >= 0 Then dib = FreeImage_Load(format, path, 0)
        ' An unknown format and a failed load both end here, so a caller gets an IOException and
        ' never an object with a zero handle.
        If dib = IntPtr.Zero Then Throw New IO.IOException("FreeImage cannot read " & path)
        Return New freeImag3 With {.m_dib = dib}
    End Function

    Public Function toBitmap() As Bitmap
        ' The 32-bit copy is a new FreeImage bitmap, freed in Finally even if building the Bitmap
        ' throws. m_dib is left as it is, so toBitmap can run again.
        Dim dib32 As IntPtr = FreeImage_ConvertTo32Bits(m_dib)
        Try
            Dim picture As New Bitmap(FreeImage_GetWidth(dib32), FreeImage_GetHeight(dib32), PixelFormat.Format32bppArgb)
            Dim data As BitmapData = picture.LockBits(New Rectangle(0, 0, picture.Width, picture.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            ' The pixels go straight into the locked GDI+ buffer at its stride. The masks put red,
            ' green and blue where Format32bppArgb expects them, and topDown 1 makes row 0 the top
            ' row.
            FreeImage_ConvertToRawBits(data.Scan0, dib32, data.Stride, 32, &HFF0000, &HFF00, &HFF, 1)
            picture.UnlockBits(data)
            Return picture
        Finally
            FreeImage_Unload(dib32)
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The zero check lets Dispose run twice; the second call frees nothing.
        If m_dib <> IntPtr.Zero Then FreeImage_Unload(m_dib)
        m_dib = IntPtr.Zero
    End Sub
End Class
