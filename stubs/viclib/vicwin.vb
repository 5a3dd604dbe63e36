' Stand-in for viclib.vicwin, the declarations module of a vendor's Windows imaging library
' (VIC32.DLL): only the structures, constant and functions that the program calls. The work is
' done by the native stand-in built from vic32.c.
Namespace viclib
    Public Module vicwin
        Public Const FER_OK As Integer = 0

        ''' <summary>An image: rows of stride bytes, top row first, at bits per pixel (1, 8, 24 or 32).</summary>
        Public Structure imgdes
            Public ibuff As IntPtr
            Public width As Integer
            Public height As Integer
            Public bits As Integer
            Public stride As Integer
            Public palette As IntPtr
        End Structure

        Public Structure JpegData
            Public width As Integer
            Public length As Integer
            Public vbitcount As Integer
        End Structure

        Public Structure PngData
            Public width As Integer
            Public length As Integer
            Public vbitcount As Integer
        End Structure

        <StructLayout(LayoutKind.Sequential, Pack:=2)>
        Public Structure BITMAPINFOHEADER
            Public biSize As Integer
            Public biWidth As Integer
            Public biHeight As Integer
            Public biPlanes As Short
            Public biBitCount As Short
            Public biCompression As Integer
            Public biSizeImage As Integer
            Public biXPelsPerMeter As Integer
            Public biYPelsPerMeter As Integer
            Public biClrUsed As Integer
            Public biClrImportant As Integer
        End Structure

        Public Declare Function jpeginfo Lib "VIC32.DLL" (ByVal filename As String, ByRef info As JpegData) As Integer
        Public Declare Function pnginfo Lib "VIC32.DLL" (ByVal filename As String, ByRef info As PngData) As Integer
        Public Declare Function bmpinfo Lib "VIC32.DLL" (ByVal filename As String, ByRef info As BITMAPINFOHEADER) As Integer
        Public Declare Function allocimage Lib "VIC32.DLL" (ByRef image As imgdes, ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer) As Integer
        Public Declare Function freeimage Lib "VIC32.DLL" (ByRef image As imgdes) As Integer
        Public Declare Function loadpng Lib "VIC32.DLL" (ByVal filename As String, ByRef resimg As imgdes) As Integer
        Public Declare Function loadbmp Lib "VIC32.DLL" (ByVal filename As String, ByRef resimg As imgdes) As Integer
        Public Declare Function convert1bitto8bit Lib "VIC32.DLL" (ByRef srcimg As imgdes, ByRef desimg As imgdes) As Integer
        Public Declare Function copyimgdes Lib "VIC32.DLL" (ByRef srcimg As imgdes, ByRef desimg As imgdes) As Integer
    End Module
End Namespace
