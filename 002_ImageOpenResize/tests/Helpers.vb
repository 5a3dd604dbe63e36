Imports Image_Open_Resize

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' Answers the modal dialogs (message boxes included) that open while a test runs: a timer on the
''' test's thread hands each new one to the answer, which closes it, and records what opened.
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable
    Private WithEvents m_Timer As New Timer With {.Interval = 50}
    Private ReadOnly m_Answer As Action(Of Form)
    Private ReadOnly m_Answered As New List(Of Form)
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>The text of each message box, read from Mono's message box form.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(ByVal answer As Action(Of Form))
        m_Answer = answer
        m_Timer.Start()
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
            If dialog.Modal And dialog.Visible And Not m_Answered.Contains(dialog) Then
                m_Answered.Add(dialog)
                Seen.Add(dialog.GetType().Name)
                Dim text As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If text IsNot Nothing Then Messages.Add(CStr(text.GetValue(dialog)))
                m_Answer(dialog)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub
End Class

Friend Module Helpers
    Public ReadOnly Property AppSettings As Global.Image_Open_Resize.My.MySettings = Global.Image_Open_Resize.My.MySettings.Default

    ''' <summary>Sets every setting back to its default, then points hlpath at a new folder.</summary>
    Public Function FreshSettings() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "csbg-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        AppSettings.Reset()
        AppSettings.hlpath = folder & "/"
        AppSettings.FirstRun = False
        Return folder
    End Function

    Public Function StartForm1() As Form1
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Picks a file in the program's open form and accepts it.</summary>
    Public Sub PickFile(ByVal dialog As Form, ByVal file As String)
        Dim explorer As frmExplorerLike = CType(dialog, frmExplorerLike)
        explorer.FilterIndex = explorer.cboFilter.Items.Count
        explorer.ShowFolder(Path.GetDirectoryName(file))
        explorer.lstFiles.SelectedItem = Path.GetFileName(file)
        explorer.btnOK.PerformClick()
    End Sub

    ''' <summary>Writes an uncompressed 24-bit Targa file, top row first.</summary>
    Public Sub WriteTga(ByVal file As String, ByVal picture As Bitmap)
        Dim bytes As New List(Of Byte)({0, 0, 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, CByte(picture.Width And 255), CByte(picture.Width >> 8), CByte(picture.Height And 255), CByte(picture.Height >> 8), 24, 32})
        For y As Integer = 0 To picture.Height - 1
            For x As Integer = 0 To picture.Width - 1
                Dim c As Color = picture.GetPixel(x, y)
                bytes.AddRange({c.B, c.G, c.R})
            Next
        Next
        IO.File.WriteAllBytes(file, bytes.ToArray())
    End Sub

    ''' <summary>A picture whose colour changes with position, so each tile differs.</summary>
    Public Function Gradient(ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim picture As New Bitmap(width, height, PixelFormat.Format24bppRgb)
        For y As Integer = 0 To height - 1
            For x As Integer = 0 To width - 1
                picture.SetPixel(x, y, Color.FromArgb(x * 255 \ width, y * 255 \ height, 128))
            Next
        Next
        Return picture
    End Function
End Module
