' These NUnit tests drive Form1 end to end. Each test starts from fresh settings with size group 2
' and item 1 chosen, which StartTests shows to be 1680 x 1050, and opens a temporary folder.
' Pictures are built with Gradient, so each pixel is predictable. Dialogs are answered through
' DialogAnswerer: the open form is given the file, and any other dialog is closed. The tests then
' check tempimage.png in the application folder, the window size, and the tiles and layout texts
' written under hlpath. TearDown closes the form so that each SetUp starts a new one.
Imports Image_Open_Resize

<TestFixture>
Public Class ImageTests
    Private m_Folder As String
    Private m_Form As Form1

    <SetUp>
    Public Sub StartAt1680x1050()
        m_Folder = FreshSettings()
        AppSettings.RadioButtonChecked = 2
        AppSettings.ComboSelectedIndex = 1
        m_Form = StartForm1()
    End Sub

    <TearDown>
    Public Sub CloseForm1()
        m_Form.Close()
    End Sub

    ''' <summary>Clicks Open, picks the file, and returns the dialogs that opened.</summary>
    Private Function Open(ByVal file As String) As List(Of String)
        ' Closing every other dialog, such as an error box, lets PerformClick return. Seen lists
        ' the dialog types in the order they opened.
        Using answerer As New DialogAnswerer(Sub(dialog) If TypeOf dialog Is frmExplorerLike Then PickFile(dialog, file) Else dialog.Close())
            m_Form.Button3.PerformClick()
            ' Returning inside Using still disposes the answerer and stops its timer, but the
            ' returned list stays readable.
            Return answerer.Seen
        End Using
    End Function

    Private Function TempImageSize() As Size
        ' The picture is opened inside Using so it is released, and the file is not held open when
        ' the program writes it again.
        Using picture As New Bitmap(My.Application.Info.DirectoryPath & "\tempimage.png")
            Return picture.Size
        End Using
    End Function

    <Test>
    Public Sub OpenTgaResamplesToTheSizeAndASizeChangeResamplesAgain()
        WriteTga(m_Folder & "/source.tga", Gradient(32, 20))
        ' Only the open form appears, because a readable Targa file raises no message box. The 32
        ' x 20 source is resampled to the chosen 1680 x 1050.
        Assert.That(Open(m_Folder & "/source.tga"), [Is].EqualTo({"frmExplorerLike"}))
        Assert.That(TempImageSize(), [Is].EqualTo(New Size(1680, 1050)))
        ' Here the window is as wide as the picture and 42 pixels taller.
        Assert.That(m_Form.Size, [Is].EqualTo(New Size(1680, 1092)))

        ' Changing the list alone resamples the picture already loaded. Item 0 of this group is
        ' 1600 x 900.
        m_Form.ComboBox1.SelectedIndex = 0
        Assert.That(TempImageSize(), [Is].EqualTo(New Size(1600, 900)))
        Assert.That(m_Form.PictureBox1.Image.Size, [Is].EqualTo(New Size(1600, 900)))

        ' The upper-case extension checks that the filter matches regardless of case. Going back
        ' to item 1 afterwards gives 1680 x 1050 again.
        WriteTga(m_Folder & "/upper.TGA", Gradient(32, 20))
        Open(m_Folder & "/upper.TGA")
        m_Form.ComboBox1.SelectedIndex = 1
        Assert.That(TempImageSize(), [Is].EqualTo(New Size(1680, 1050)))

        ' Custom has no item 1, so its item 0 opens the add dialog; the list is refilled with
        ' nothing chosen, and nothing is resampled.
        Using answerer As New DialogAnswerer(Sub(dialog) CType(dialog, Add_Resolution).btnOK.PerformClick())
            m_Form.RadioButton3.Checked = True
        End Using
        ' 1024 x 768 is the add dialog's starting size, accepted here with OK.
        Assert.That(m_Form.ComboBox1.Items, Has.Member("1024 x 768"))
        Assert.That(TempImageSize(), [Is].EqualTo(New Size(1680, 1050)))
    End Sub

    <Test>
    Public Sub OpenBmpLoadsAndAFileThatIsNoPictureShowsTheError()
        Gradient(32, 20).Save(m_Folder & "/source.bmp", ImageFormat.Bmp)
        Open(m_Folder & "/source.bmp")
        Assert.That(TempImageSize(), [Is].EqualTo(New Size(1680, 1050)))

        File.WriteAllText(m_Folder & "/broken.tga", "no picture")
        ' A text file named .tga cannot be read as a picture, so a message box follows the open
        ' form. The answerer closes it, and the window stays shown.
        Assert.That(Open(m_Folder & "/broken.tga"), [Is].EqualTo({"frmExplorerLike", "MessageBoxForm"}))
        Assert.That(m_Form.Visible, [Is].True)
    End Sub

    <Test>
    Public Sub CreateFilesCutsTilesAndWritesBothLayouts()
        ' The 84 x 50 source is resampled to 1680 x 1050 and cut into 5 rows of 7 columns,
        ' lettered a to g.
        Gradient(84, 50).Save(m_Folder & "/source.bmp", ImageFormat.Bmp)
        Open(m_Folder & "/source.bmp")
        Using answerer As New DialogAnswerer(Sub(dialog) dialog.Close())
            m_Form.Button1.PerformClick()
            Assert.That(answerer.Messages, [Is].EqualTo({"Files Successfully generated..."}))
        End Using

        Dim resource As String = AppSettings.hlpath & "counter-strike\cstrike\resource\"
        For row As Integer = 1 To 5
            For Each letter As String In {"a", "b", "c", "d", "e", "f", "g"}
                ' Tiles are named width_row_letter_loading and are written only as Targa files,
                ' with no png files left beside them.
                Assert.That(File.Exists(resource & "background\1680_" & row & "_" & letter & "_loading.tga"), [Is].True, row & letter)
                Assert.That(File.Exists(resource & "background\1680_" & row & "_" & letter & "_loading.png"), [Is].False, row & letter)
            Next
        Next
        Using corner As Bitmap = freeImag3.fromFile(resource & "background\1680_5_g_loading.tga").toBitmap()
            ' With 256-pixel tiles, the last column starts at 6 x 256 = 1536 and is 1680 - 1536 =
            ' 144 wide. The last row starts at 4 x 256 = 1024 and is 1050 - 1024 = 26 high.
            Assert.That(corner.Size, [Is].EqualTo(New Size(144, 26)))
        End Using
        Using tile As Bitmap = freeImag3.fromFile(resource & "background\1680_2_b_loading.tga").toBitmap(), whole As New Bitmap(My.Application.Info.DirectoryPath & "\tempimage.png")
            ' Tile 2_b starts at (256, 256), so its pixel (10, 20) is pixel (266, 276) of the
            ' whole picture.
            Assert.That(tile.GetPixel(10, 20).ToArgb(), [Is].EqualTo(whole.GetPixel(266, 276).ToArgb()))
        End Using

        Dim layout() As String = File.ReadAllLines(resource & "BackgroundLayout.txt")
        Assert.That(layout(0), [Is].EqualTo("resolution   1680   1050"))
        ' 35 is one line for each of the 5 x 7 tiles.
        Assert.That(layout.Count(Function(line) line.Contains("      scaled      ")), [Is].EqualTo(35))
        ' The last tile's position, 1536 and 1024, matches the offsets worked out for its size.
        Assert.That(layout, Has.Member("resource/background/1680_5_g_loading.tga      scaled      1536   1024"))
        Assert.That(File.ReadAllLines(resource & "BackgroundLoadingLayout.txt"), [Is].EqualTo(layout))
    End Sub

    <Test>
    Public Sub ConversionsWriteTargaFilesAndAMissingFileWritesNothing()
        Gradient(40, 30).Save(m_Folder & "\photo.jpg", ImageFormat.Jpeg)
        ' The converted file is found as photo.tga in the application folder, not beside the
        ' source.
        Assert.That(m_Form.loadjpg_savetga(m_Folder & "\photo.jpg"), [Is].EqualTo(viclib.vicwin.FER_OK))
        Using converted As Bitmap = freeImag3.fromFile(My.Application.Info.DirectoryPath & "\photo.tga").toBitmap()
            Assert.That(converted.Size, [Is].EqualTo(New Size(40, 30)))
        End Using
        ' A missing source gives a code other than FER_OK and leaves no Targa file behind.
        Assert.That(m_Form.loadjpg_savetga(m_Folder & "\missing.jpg"), [Is].Not.EqualTo(viclib.vicwin.FER_OK))
        Assert.That(File.Exists(My.Application.Info.DirectoryPath & "\missing.tga"), [Is].False)

        ' A 16 x 2 one-bit picture, black and white palette: top row alternates white and black,
        ' bottom row (stored first) is black.
        Dim bmp As New List(Of Byte)({66, 77, 70, 0, 0, 0, 0, 0, 0, 0, 62, 0, 0, 0, 40, 0, 0, 0, 16, 0, 0, 0, 2, 0, 0, 0, 1, 0, 1, 0})
        bmp.AddRange(New Byte(23) {})
        bmp.AddRange({0, 0, 0, 0, 255, 255, 255, 0, 0, 0, 0, 0, &HAA, &HAA, 0, 0})
        File.WriteAllBytes(My.Application.Info.DirectoryPath & "\foo.bmp", bmp.ToArray())
        ' Deleting test.tga first makes the check below read a file written by this call.
        File.Delete(My.Application.Info.DirectoryPath & "\test.tga")
        ' loadbmp_savetga takes no path; the test writes foo.bmp to the application folder before
        ' calling it.
        Assert.That(m_Form.loadbmp_savetga(), [Is].EqualTo(viclib.vicwin.FER_OK))
        Using widened As Bitmap = freeImag3.fromFile(My.Application.Info.DirectoryPath & "\test.tga").toBitmap()
            ' The one-bit picture comes back with top-down order and both palette colours kept.
            Assert.That({widened.GetPixel(0, 0), widened.GetPixel(1, 0), widened.GetPixel(0, 1)}, [Is].EqualTo({Color.FromArgb(255, 255, 255), Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0)}))
        End Using
    End Sub
End Class
