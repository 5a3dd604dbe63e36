' Loads a user-chosen image, resamples it with GDI+ bicubic interpolation to a resolution picked
' from ComboBox1, shows it in PictureBox1 and writes the result to tempimage.png in the
' application folder. Button1 then slices tempimage.png into tiles of at most 256x256 under the
' background folder beneath My.Settings.hlpath, and writes two layout text files listing each tile
' and its position. A second pass converts those PNG tiles to TGA through VIC32.DLL. The
' radio-button group and the combo index persist in My.Settings, and the loading flag keeps the
' event handlers quiet while startup restores them. An image must be opened before Button1 is
' pressed, since Button1 reads tempimage.png.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.IO
Public Class Form1
    Private HlFolder As String
    ''' <summary>
    ''' Path of the last opened source file. Combo changes resample from this original rather than
    ''' from the already shrunk preview. While it is Nothing, no image has been opened and the combo
    ''' handler resamples nothing.
    ''' </summary>
    Private tempimagelo As String
    ''' <summary>
    ''' True while Form1_Load restores settings. The radio and combo handlers check it so the
    ''' restore neither overwrites the stored combo index nor opens the custom resolution dialog.
    ''' </summary>
    Private loading As Boolean = False
    ''' <summary>
    ''' Decoder object for the current file when it is not read by GDI+ directly. Every load
    ''' disposes the previous instance before replacing it, so only one is held.
    ''' </summary>
    Private pFIeImage As freeImag3
    ''' <summary>
    ''' Native entry points in VIC32.DLL. Image descriptors go ByRef so the library can fill or read
    ''' the structure in place, and each call returns a status that callers compare with
    ''' viclib.vicwin.FER_OK.
    ''' </summary>
    Public Declare Function savetga Lib "VIC32.DLL" (ByVal filename As String, ByRef srcimg As viclib.vicwin.imgdes, ByVal comp As Integer) As Integer
    Public Declare Function loadjpg Lib "VIC32.DLL" (ByVal filename As String, ByRef resimg As viclib.vicwin.imgdes) As Integer
    Public Declare Function clienttoimage Lib "VIC32.DLL" (ByVal hWnd As Integer, ByRef resimg As viclib.vicwin.imgdes) As Integer
    Public Declare Function savebmptobuffer Lib "VIC32.DLL" (ByRef buffer As Integer, ByRef srcimg As viclib.vicwin.imgdes, ByVal comp As Integer) As Integer


    ''' <summary>
    ''' Fields follow the COM GUID layout: a 32-bit value, two 16-bit values, then the trailing
    ''' bytes.
    ''' </summary>
    Public Structure GUID
        Dim Data1 As Integer
        Dim Data2 As Short
        Dim Data3 As Short
        Dim data4() As Byte
    End Structure

    Public Structure PicBmp
        Dim Size As Integer
        Dim Type As Integer
        Dim hBmp As Integer
        Dim hPal As Integer
        Dim Reserved As Integer
    End Structure

    ''' <summary>
    ''' OLE call that wraps a bitmap and palette handle, described by PicBmp, in a picture object
    ''' for the interface named by RefIID.
    ''' </summary>
    Public Declare Function OleCreatePictureIndirect Lib "olepro32.dll" _
    (ByRef PicDesc As PicBmp, ByRef RefIID As GUID, _
    ByVal fPictureOwnsHandle As Integer, ByRef IPic As System.Drawing.Image) _
    As Integer

    ''' <summary>
    ''' Builds the tiled background in two passes. The first pass crops tempimage.png into PNG tiles
    ''' and writes both layout files with identical lines. The second pass converts each tile to TGA
    ''' and removes the PNG.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim myImage As Bitmap = New Bitmap(My.Application.Info.DirectoryPath & "\tempimage.png")
        Dim FileNum As IO.FileStream = New IO.FileStream(My.Settings.hlpath & "counter-strike\cstrike\resource\BackgroundLayout.txt", IO.FileMode.Create)
        Dim Str As IO.StreamWriter = New System.IO.StreamWriter(FileNum)
        Dim FileNum2 As IO.FileStream = New IO.FileStream(My.Settings.hlpath & "counter-strike\cstrike\resource\BackgroundLoadingLayout.txt", IO.FileMode.Create)
        Dim Str2 As IO.StreamWriter = New System.IO.StreamWriter(FileNum2)
        ' loadingName numbers the tile rows from 1. loadingLetter is the character code of the
        ' column letter, where 97 is "a", so tiles are named like 640_1_a, 640_1_b, and so on.
        Dim loadingName As Integer = 1
        Dim loadingLetter As Integer = 97
        Dim rowPassed As Boolean = False
        ' StartY starts at 0 as an Integer default. StartX and StartY track the crop origin
        ' alongside PosX and PosY so the last column or row can be clipped.
        Dim StartY As Integer
        Dim StartX As Integer = 0
        Dim Height As Integer = 256
        Dim Width As Integer = 256
        Dim PosY As Integer
        Dim PosX As Integer = 0
        Dim break As Boolean = False
        ' These capture one past the last column letter and the last row number, bounding the
        ' conversion pass.
        Dim LoadingNameToBreak As Integer
        Dim LoadingLetterToBreak As Integer
        ' Both layout files start with the full image size, then a blank line.
        Str.WriteLine("resolution   " & myImage.Width & "   " & myImage.Height)
        Str.WriteLine()
        Str2.WriteLine("resolution   " & myImage.Width & "   " & myImage.Height)
        Str2.WriteLine()

        ' Walks tiles left to right and top to bottom. For a 640x480 image the rows come out as
        ' 256, 256 and 128 wide, then 256 and 224 high, giving six tiles: 640_1_a to 640_1_c and
        ' 640_2_a to 640_2_c.
        Do Until rowPassed
            ' When the next tile reaches or passes the right edge, it is narrowed to what remains.
            ' At StartX 512 in a 640-wide image this gives 128.
            If StartX + Width >= myImage.Width Then
                Width = myImage.Width - StartX
                ' Setting StartX to -256 means the later StartX += Width, after Width is restored
                ' to 256, lands back on 0 for the next row.
                StartX = -256
                break = True
            End If
            ' The same clipping applies vertically. At StartY 256 in a 480-high image, Height
            ' becomes 224 for the whole last row.
            If StartY + Height >= myImage.Height Then
                Height = myImage.Height - StartY
                StartY = 0
            End If
            ' The PNG tile is written to the background folder under a name made from the image
            ' width, row number and column letter.
            cropImage2(Height, Width, myImage, My.Settings.hlpath & "counter-strike\cstrike\resource\background\" & myImage.Width & "_" & loadingName & "_" & Chr(loadingLetter) & "_loading.png", PosX, PosY)
            ' The layout lists the .tga name even though a PNG is written here, because the second
            ' pass replaces each PNG with a TGA of the same base name.
            Str.WriteLine("resource/background/" & myImage.Width & "_" & loadingName & "_" & Chr(loadingLetter) & "_loading.tga" & "      scaled      " & PosX & "   " & PosY)
            Str2.WriteLine("resource/background/" & myImage.Width & "_" & loadingName & "_" & Chr(loadingLetter) & "_loading.tga" & "      scaled      " & PosX & "   " & PosY)
            ' Width is restored before PosX advances, so after a clipped tile PosX jumps past the
            ' image width and ends the row. For example, 512 + 256 = 768, which is at least 640.
            If break Then Width = 256 : break = False
            loadingLetter += 1
            PosX += Width
            StartX += Width
            ' At the end of a row, each layout file gets a blank line. The column-letter bound is
            ' recorded, PosX returns to 0, and PosY, StartY and the row number advance by the row
            ' height.
            If PosX >= myImage.Width Then Str.WriteLine() : Str2.WriteLine() : LoadingLetterToBreak = loadingLetter : PosX = 0 : PosY += Height : loadingName += 1 : loadingLetter = 97 : StartY += Height
            ' Once PosY reaches the image height, every row has been cut. The next row number is
            ' kept as the exclusive bound for the conversion pass.
            If PosY >= myImage.Height Then LoadingNameToBreak = loadingName : rowPassed = True : Exit Do
        Loop
        Str.Close() : Str2.Close()
        ' The counters are reset so the second loop regenerates exactly the same tile names as the
        ' first.
        rowPassed = False : loadingLetter = 97 : loadingName = 1
        ' Converts each PNG tile to a TGA with the same base name, then deletes the PNG once its
        ' TGA is written. GDI+ cannot encode TGA, so tiles pass through PNG first.
        Do Until rowPassed
            ' A PNG is deleted only when its TGA conversion returned FER_OK. A failed tile keeps
            ' its PNG while the layout still names the TGA.
            If loadpng_savetga(My.Settings.hlpath & "counter-strike\cstrike\resource\background\" & myImage.Width & "_" & loadingName & "_" & Chr(loadingLetter) & "_loading.png") = viclib.vicwin.FER_OK Then IO.File.Delete(My.Settings.hlpath & "counter-strike\cstrike\resource\background\" & myImage.Width & "_" & loadingName & "_" & Chr(loadingLetter) & "_loading.png")
            loadingLetter += 1
            ' LoadingLetterToBreak is one past the last letter, so for three columns it is 100 and
            ' letters a to c are visited before the row advances.
            If loadingLetter >= LoadingLetterToBreak Then loadingLetter = 97 : loadingName += 1
            If loadingName >= LoadingNameToBreak Then rowPassed = True : Exit Do
        Loop
        ' The source bitmap is disposed so tempimage.png is no longer held open once tiling
        ' finishes.
        myImage.Dispose() : myImage = Nothing
        MsgBox("Files Successfully generated...")
    End Sub


    ''' <summary>
    ''' Reads a JPEG into a VIC32 image buffer and writes it as a TGA in the application folder. It
    ''' returns the first failing status code, or the save status.
    ''' </summary>
    Public Function loadjpg_savetga(ByVal filename As String)
        Dim jpgdata1 As viclib.vicwin.JpegData
        Dim res12 As Long
        Dim srcimg1 As viclib.vicwin.imgdes
        ' The header is read first because its width, length and bit count size the buffer that
        ' allocimage reserves.
        res12 = viclib.vicwin.jpeginfo(filename, jpgdata1)

        If res12 = viclib.vicwin.FER_OK Then
            res12 = viclib.vicwin.allocimage(srcimg1, jpgdata1.width, jpgdata1.length, jpgdata1.vbitcount)

            If res12 = viclib.vicwin.FER_OK Then
                res12 = loadjpg(filename, srcimg1)

                If res12 = viclib.vicwin.FER_OK Then
                    ' The output keeps the file name up to its first dot. For example,
                    ' "death-proof-05.jpg" becomes "death-proof-05.tga".
                    Dim parts() As String = filename.Split("\")
                    Dim nameParts() As String = parts(parts.Length - 1).Split(".")
                    Dim name As String = My.Application.Info.DirectoryPath & "\" & nameParts(0) & ".tga"
                    res12 = savetga(name, srcimg1, 100)
                End If
                ' The buffer is released whenever allocation succeeded, whether the load or the
                ' save failed.
                viclib.vicwin.freeimage(srcimg1)
            End If
        End If
        Return res12
    End Function

    ''' <summary>
    ''' Follows the same header, allocate, load, save and free sequence as loadjpg_savetga, but for
    ''' PNG. The TGA is written to the background folder, where Button1 expects it beside the tiles.
    ''' </summary>
    Public Function loadpng_savetga(ByVal filename As String)

        Dim pngData As viclib.vicwin.PngData
        Dim res12 As Long
        Dim srcimg1 As viclib.vicwin.imgdes

        res12 = viclib.vicwin.pnginfo(filename, pngData)

        If res12 = viclib.vicwin.FER_OK Then

            res12 = viclib.vicwin.allocimage(srcimg1, pngData.width, pngData.length, pngData.vbitcount)

            If res12 = viclib.vicwin.FER_OK Then
                res12 = viclib.vicwin.loadpng(filename, srcimg1)

                If res12 = viclib.vicwin.FER_OK Then
                    Dim parts() As String = filename.Split("\")
                    Dim nameParts() As String = parts(parts.Length - 1).Split(".")
                    ' The directory comes from settings, not from the input path. For a tile named
                    ' 640_1_a_loading.png this produces 640_1_a_loading.tga in the same background
                    ' folder.
                    Dim name As String = My.Settings.hlpath & "counter-strike\cstrike\resource\background\" & nameParts(0) & ".tga"
                    res12 = savetga(name, srcimg1, 100)
                End If
                viclib.vicwin.freeimage(srcimg1)
            End If
        End If
        Return res12
    End Function
    ''' <summary>
    ''' Converts foo.bmp from the application folder to test.tga there. A 1-bit image is widened to
    ''' 8 bits before saving.
    ''' </summary>
    Public Function loadbmp_savetga() As Long
        Dim bmpinfo1 As viclib.vicwin.BITMAPINFOHEADER
        Dim filename1 As String = My.Application.Info.DirectoryPath & "\foo.bmp"
        Dim res12 As Long
        Dim srcimg1, srcimg2 As viclib.vicwin.imgdes
        res12 = viclib.vicwin.bmpinfo(filename1, bmpinfo1)

        If res12 = viclib.vicwin.FER_OK Then
            res12 = viclib.vicwin.allocimage(srcimg1, bmpinfo1.biWidth, bmpinfo1.biHeight, bmpinfo1.biBitCount)

            If res12 = viclib.vicwin.FER_OK Then

                res12 = viclib.vicwin.loadbmp(filename1, srcimg1)

                If res12 = viclib.vicwin.FER_OK Then
                    ' Only 1-bit bitmaps are widened. A second 8-bit buffer of the same size
                    ' receives the converted pixels.
                    If bmpinfo1.biBitCount = 1 Then
                        res12 = viclib.vicwin.allocimage(srcimg2, bmpinfo1.biWidth, bmpinfo1.biHeight, 8)

                        If res12 = viclib.vicwin.FER_OK Then
                            res12 = viclib.vicwin.convert1bitto8bit(srcimg1, srcimg2)
                            If res12 = viclib.vicwin.FER_OK Then
                                ' On success, the 1-bit buffer is freed and the 8-bit descriptor
                                ' is copied into srcimg1. The single freeimage below then releases
                                ' the 8-bit buffer.
                                viclib.vicwin.freeimage(srcimg1)
                                viclib.vicwin.copyimgdes(srcimg2, srcimg1)
                            Else
                                ' On failure, only the unused 8-bit buffer is freed here. res12 is
                                ' no longer FER_OK, so nothing is saved, and srcimg1 is freed
                                ' below.
                                viclib.vicwin.freeimage(srcimg2)
                            End If
                        End If
                    End If

                    If res12 = viclib.vicwin.FER_OK Then

                        Dim name As String = My.Application.Info.DirectoryPath & "\test.tga"
                        res12 = savetga(name, srcimg1, 100)

                    End If
                End If
                ' Runs for every path in which the first allocation succeeded, including a failed
                ' load or conversion.
                viclib.vicwin.freeimage(srcimg1)
            End If
        End If
        Return res12
    End Function


    ''' <summary>
    ''' Copies the Width by Height region whose top-left corner is (PosX, PosY) into a new bitmap
    ''' with the source pixel format, and saves it as PNG at OutputPath.
    ''' </summary>
    Private Sub cropImage2(ByVal Height As Integer, ByVal Width As Integer, ByVal BitmapImage As Bitmap, ByVal OutputPath As String, Optional PosX As Integer = 0, Optional PosY As Integer = 0)
        Dim CropDim As Rectangle
        Dim CropImg As Bitmap
        Dim g As Graphics
        Try
            CropDim = New Rectangle(PosX, PosY, Width, Height)
            Dim ImgSize As New Rectangle(0, 0, Width, Height)
            CropImg = New Bitmap(CropDim.Width, CropDim.Height, BitmapImage.PixelFormat)
            g = Graphics.FromImage(CropImg)

            ' The source rectangle at (X, Y) is drawn into the destination at (0, 0) with the same
            ' size, so no scaling happens, only a crop.
            g.DrawImage(BitmapImage, ImgSize, CropDim.X, CropDim.Y, CropDim.Width, CropDim.Height, GraphicsUnit.Pixel)
            CropImg.Save(OutputPath, System.Drawing.Imaging.ImageFormat.Png)
        Catch ex As Exception
            MsgBox("CROP ERR: " + ex.ToString)
            ' The error is shown and then rethrown, so a failing tile stops Button1 before the
            ' layout files are closed.
            Throw ex
        Finally
            If Not (g Is Nothing) Then g.Dispose()
            If Not (CropImg Is Nothing) Then CropImg.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the file at Path and keeps its top-left Width by Height pixels, saved as BMP. Height
    ''' and Width arrive as strings and are converted with CInt.
    ''' </summary>
    Private Sub cropImage(ByVal Height As String, ByVal Width As String, ByVal Path As String, ByVal OutputPath As String)

        Dim CropDim As Rectangle
        Dim CropImg As Bitmap
        Dim g As Graphics

        Try
            MsgBox("Crop " & Height & " x " & Width)

            Dim OrginImg As Bitmap = New Bitmap(Path)
            CropDim = New Rectangle(0, 0, CInt(Width), CInt(Height))
            Dim ImgSize As New Rectangle(0, 0, CInt(Width), CInt(Height))
            CropImg = New Bitmap(CropDim.Width, CropDim.Height, OrginImg.PixelFormat)
            g = Graphics.FromImage(CropImg)

            g.DrawImage(OrginImg, ImgSize, CropDim.X, CropDim.Y, CropDim.Width, CropDim.Height, GraphicsUnit.Pixel)
        Catch ex As Exception
            MsgBox("CROP ERR: " + ex.ToString)
            Throw ex
        Finally
            ' The save runs in Finally, so it happens after the draw on both the success and the
            ' error path.
            CropImg.Save(OutputPath, System.Drawing.Imaging.ImageFormat.Bmp)

        End Try


    End Sub

    ''' <summary>
    ''' Maps the stored value 1 to RadioButton1, 2 to RadioButton2, and any other value to
    ''' RadioButton3. Checking a button raises CheckedChanged, which refills the combo.
    ''' </summary>
    Private Sub LoadSettings()
        If (My.Settings.RadioButtonChecked = 1) Then
            Me.RadioButton1.Checked = True
        ElseIf (My.Settings.RadioButtonChecked = 2) Then
            Me.RadioButton2.Checked = True
        Else
            Me.RadioButton3.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Inverse of LoadSettings, with RadioButton3 as the fallback value 3. The combo index is saved
    ''' too, and My.Settings.Save writes everything to the user settings store.
    ''' </summary>
    Private Sub SaveMysettings()
        If RadioButton1.Checked = True Then
            My.Settings.RadioButtonChecked = 1
        ElseIf RadioButton2.Checked = True Then
            My.Settings.RadioButtonChecked = 2
        Else
            My.Settings.RadioButtonChecked = 3
        End If

        My.Settings.ComboSelectedIndex = ComboBox1.SelectedIndex
        My.Settings.Save()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveMysettings()
    End Sub

    ''' <summary>
    ''' Rebuilds the combo list for the active group: five preset sizes, two wide sizes, or the
    ''' saved custom list. Each item has the form "W x H", which the resize code parses.
    ''' </summary>
    Private Sub FillMyCombo(Optional ByVal handled As Boolean = False)
        If RadioButton1.Checked Then
            ComboBox1.Items.Clear()
            ComboBox1.Items.Add("640 x 480")
            ComboBox1.Items.Add("800 x 600")
            ComboBox1.Items.Add("1024 x 768")
            ComboBox1.Items.Add("1280 x 960")
            ComboBox1.Items.Add("1280 x 1024")
        ElseIf RadioButton2.Checked Then
            ComboBox1.Items.Clear()
            ComboBox1.Items.Add("1600 x 900")
            ComboBox1.Items.Add("1680 x 1050")
        Else
            ComboBox1.Items.Clear()
            Dim i As Integer
            For i = 0 To My.Settings.MyCustom.Count - 1
                ComboBox1.Items.Add(My.Settings.MyCustom(i))
            Next
        End If

        ' Without handled, the stored index is reapplied. Setting SelectedIndex raises
        ' SelectedIndexChanged, which can resample the open image.
        If Not handled Then
            Try
                ComboBox1.SelectedIndex = My.Settings.ComboSelectedIndex
            Catch ex As Exception
                If RadioButton3.Checked And ComboBox1.SelectedIndex = 0 Then handled = True
                ' An index past the end of a shorter list throws, so selection falls back to the
                ' first item. With two wide entries, a stored index of 4 ends at index 0.
                ComboBox1.SelectedIndex = 0
            End Try
        End If

    End Sub

    ''' <summary>
    ''' On first run the user must choose the folder that the other paths are built on. Cancelling
    ''' closes the application before any settings are loaded.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        loading = True
        If (My.Settings.FirstRun = True) Then
            MsgBox("Since this is your first run please locate" & vbNewLine & "your Half-Life executable path (hl.exe folder)")
            Dim dlg As New FolderPick

            With dlg
                .Text = "Locate hl.exe path please..."

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The stored path keeps a trailing backslash because every later path appends
                    ' "counter-strike\..." directly to it.
                    My.Settings.hlpath = IO.Path.GetDirectoryName(.PathName) & "\"
                    My.Settings.FirstRun = False
                Else
                    Application.Exit()
                    Exit Sub
                End If
            End With
        End If
        ' LoadSettings runs inside the loading window so the handlers it triggers do not treat the
        ' restore as a user change.
        LoadSettings()
        loading = False
        Me.BackColor = Color.FromArgb(70, 70, 70)
        Button1.FlatAppearance.BorderSize = 0
        Panel1.BackColor = Color.FromArgb(116, 116, 116)
        Panel1.Size = New Size(Panel1.Size.Width, Panel1.Size.Height)
        ' The tile folder is created up front so cropImage2 and savetga have an existing directory
        ' to write into.
        If Not IO.Directory.Exists(My.Settings.hlpath & "counter-strike\cstrike\resource\background") Then
            IO.Directory.CreateDirectory(My.Settings.hlpath & "counter-strike\cstrike\resource\background")
        End If
    End Sub


    ''' <summary>
    ''' Opens any recognised image, resamples it to the selected size, previews it and writes
    ''' tempimage.png. BMP files are read by GDI+ directly, and all other types go through
    ''' freeImag3.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim dlg As New OpenFileDialog()
        With dlg
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "Targa Images (.tga)|*.tga|Jpeg Images (.jpg)|*.jpg|Bmp Images (.bmp)|*.bmp|Png Images (.png)|*.png|All Recognized images|*.jpg;*.bmp;*.png;*.tga"
            ' FilterIndex is 1-based, so 5 preselects the "All Recognized images" entry.
            .FilterIndex = 5
            .Multiselect = False
            .Title = "Open an image"


            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Try

                    If IO.Path.GetExtension(.FileName).ToLower = ".bmp" Then
                        PictureBox1.ImageLocation = .FileName
                        ' Splitting "1024 x 768" on "x" gives "1024 " and " 768". The Remove calls
                        ' strip the space beside the x, leaving "1024" and "768".
                        Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                        Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                        Dim hs As String = wh(1).Remove(0, 1)

                        Dim oldImage = New Bitmap(.FileName)
                        ' The string sizes are converted to Integer implicitly when the bitmap is
                        ' constructed. Drawing into the full destination rectangle stretches the
                        ' source to exactly that size.
                        Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                        Dim g = Graphics.FromImage(newImage)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                        PictureBox1.Image = newImage
                        ' This file is the one Button1 tiles, so each resize replaces what the
                        ' next tiling pass will cut.
                        newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                        Me.Size = New Size(ws, CInt(hs) + 42)
                        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                    Else
                        If Not (pFIeImage Is Nothing) Then
                            pFIeImage.Dispose()
                        End If

                        pFIeImage = freeImag3.fromFile(.FileName)

                        PictureBox1.Image = pFIeImage.toBitmap()

                        ''''' Repeated Code

                        Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                        Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                        Dim hs As String = wh(1).Remove(0, 1)

                        ' The preview is copied into a new Bitmap so resampling reads from a plain
                        ' GDI+ image, independent of the decoder object.
                        Dim oldImage = New Bitmap(PictureBox1.Image)
                        Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                        Dim g = Graphics.FromImage(newImage)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                        PictureBox1.Image = newImage
                        newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                        Me.Size = New Size(ws, CInt(hs) + 42)
                        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                    End If
                    ' The original path is recorded only after the resize succeeded. An exception
                    ' skips it and leaves the previous source in place.
                    tempimagelo = .FileName
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            End If
        End With
        Me.CenterToScreen()
    End Sub

    ''' <summary>
    ''' Halves the preview with the same bicubic drawing. Double sizes are converted to Integer with
    ''' banker's rounding, so a width of 801 becomes 400.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oldImage = New Bitmap(PictureBox1.Image)
        Dim newImage = New Bitmap(oldImage.Width * 0.5, oldImage.Height * 0.5, Imaging.PixelFormat.Format24bppRgb)
        Dim g = Graphics.FromImage(newImage)
        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
        PictureBox1.Image = newImage
    End Sub

    ''' <summary>
    ''' Handles a combo change in two parts. First, picking the first custom entry can add a new
    ''' resolution. Second, the open image is resampled to the chosen size.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Not loading Then
            ' In the custom group, index 0 acts as the entry that opens Add_Resolution instead of
            ' naming a size.
            If RadioButton3.Checked = True And ComboBox1.SelectedIndex = 0 Then
                Dim newres As New Add_Resolution
                With newres
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        My.Settings.MyCustom.Add(.Resolution)
                        ' The refill passes handled so the stored index is not reapplied. The
                        ' cleared list then sits at index -1 until the user chooses.
                        FillMyCombo(True)
                    End If
                End With
            End If
        End If
        ' A cleared list (index -1) holds no size, so nothing is resampled until an item is chosen.
        If Not tempimagelo Is Nothing And ComboBox1.SelectedIndex <> -1 Then
            ' In the custom group, the add entry at index 0 carries no usable size, so only other
            ' indexes resample.
            If RadioButton3.Checked = True And ComboBox1.SelectedIndex <> 0 Then
                ' Non-TGA sources are reopened from disk by GDI+. Only TGA files need freeImag3
                ' here.
                If Not IO.Path.GetExtension(tempimagelo).ToLower = ".tga" Then
                    Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                    Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                    Dim hs As String = wh(1).Remove(0, 1)

                    Dim oldImage = New Bitmap(tempimagelo)
                    Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim g = Graphics.FromImage(newImage)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                    PictureBox1.Image = newImage
                    newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                    Me.Size = New Size(ws, CInt(hs) + 42)
                    PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                Else
                    If Not (pFIeImage Is Nothing) Then
                        pFIeImage.Dispose()
                    End If

                    ' The TGA is decoded again from tempimagelo, so every resize starts from
                    ' full-resolution pixels.
                    pFIeImage = freeImag3.fromFile(tempimagelo)

                    ''''' Repeated Code

                    Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                    Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                    Dim hs As String = wh(1).Remove(0, 1)

                    Dim oldImage = New Bitmap(pFIeImage.toBitmap())
                    Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim g = Graphics.FromImage(newImage)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                    PictureBox1.Image = newImage
                    newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                    Me.Size = New Size(ws, CInt(hs) + 42)
                    PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                End If
            ElseIf Not RadioButton3.Checked Then
                If Not IO.Path.GetExtension(tempimagelo).ToLower = ".tga" Then
                    Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                    Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                    Dim hs As String = wh(1).Remove(0, 1)

                    Dim oldImage = New Bitmap(tempimagelo)
                    Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim g = Graphics.FromImage(newImage)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                    PictureBox1.Image = newImage
                    newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                    Me.Size = New Size(ws, CInt(hs) + 42)
                    PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                Else
                    If Not (pFIeImage Is Nothing) Then
                        pFIeImage.Dispose()
                    End If

                    pFIeImage = freeImag3.fromFile(tempimagelo)

                    ''''' Repeated Code

                    Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                    Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                    Dim hs As String = wh(1).Remove(0, 1)

                    Dim oldImage = New Bitmap(pFIeImage.toBitmap())
                    Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim g = Graphics.FromImage(newImage)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                    PictureBox1.Image = newImage
                    newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                    Me.Size = New Size(ws, CInt(hs) + 42)
                    PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                End If
            End If
        End If
        ' The window is recentred because the resample branches resize the form to the new image.
        Me.CenterToScreen()
    End Sub

    ''' <summary>
    ''' Converts a fixed JPEG in the application folder to TGA there, discarding the status.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        loadjpg_savetga(My.Application.Info.DirectoryPath & "\death-proof-05.jpg")
    End Sub

    ''' <summary>
    ''' Keeps Panel1 two pixels larger than the picture in each direction as the picture resizes.
    ''' </summary>
    Private Sub PictureBox1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.SizeChanged
        Panel1.Size = New System.Drawing.Size(PictureBox1.Size.Width + 2, PictureBox1.Size.Height + 2)
    End Sub

    ''' <summary>
    ''' Opens an image through frmExplorerLike with the same load and resize steps as Button2_Click.
    ''' In the custom group, it does nothing while the add entry is selected.
    ''' </summary>
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim dlg As New frmExplorerLike()
        With dlg
            .Filter = "Targa Images (.tga)|*.tga|Jpeg Images (.jpg)|*.jpg|Bmp Images (.bmp)|*.bmp|Png Images (.png)|*.png|All Recognized images|*.jpg;*.bmp;*.png;*.tga"
            ' FilterIndex 4 preselects the PNG filter.
            .FilterIndex = 4
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    ' Not binds to the comparison before And, so this reads as "index is not 0 and
                    ' custom group is checked".
                    If Not ComboBox1.SelectedIndex = 0 And RadioButton3.Checked Then
                        If IO.Path.GetExtension(.FileName).ToLower = ".bmp" Then
                            PictureBox1.ImageLocation = .FileName
                            Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                            Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                            Dim hs As String = wh(1).Remove(0, 1)

                            Dim oldImage = New Bitmap(.FileName)
                            Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                            Dim g = Graphics.FromImage(newImage)
                            g.InterpolationMode = InterpolationMode.HighQualityBicubic
                            g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                            PictureBox1.Image = newImage
                            newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                            Me.Size = New Size(ws, CInt(hs) + 42)
                            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                        Else
                            If Not (pFIeImage Is Nothing) Then
                                pFIeImage.Dispose()
                            End If

                            pFIeImage = freeImag3.fromFile(.FileName)

                            PictureBox1.Image = pFIeImage.toBitmap()

                            ''''' Repeated Code

                            Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                            Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                            Dim hs As String = wh(1).Remove(0, 1)

                            Dim oldImage = New Bitmap(PictureBox1.Image)
                            Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                            Dim g = Graphics.FromImage(newImage)
                            g.InterpolationMode = InterpolationMode.HighQualityBicubic
                            g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                            PictureBox1.Image = newImage
                            newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                            Me.Size = New Size(ws, CInt(hs) + 42)
                            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                        End If
                        tempimagelo = .FileName
                    ElseIf Not RadioButton3.Checked Then
                        If IO.Path.GetExtension(.FileName).ToLower = ".bmp" Then
                            PictureBox1.ImageLocation = .FileName
                            Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                            Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                            Dim hs As String = wh(1).Remove(0, 1)

                            Dim oldImage = New Bitmap(.FileName)
                            Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                            Dim g = Graphics.FromImage(newImage)
                            g.InterpolationMode = InterpolationMode.HighQualityBicubic
                            g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                            PictureBox1.Image = newImage
                            newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                            Me.Size = New Size(ws, CInt(hs) + 42)
                            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                        Else
                            If Not (pFIeImage Is Nothing) Then
                                pFIeImage.Dispose()
                            End If

                            pFIeImage = freeImag3.fromFile(.FileName)

                            PictureBox1.Image = pFIeImage.toBitmap()

                            ''''' Repeated Code

                            Dim wh() As String = ComboBox1.SelectedItem.Split("x")

                            Dim ws As String = wh(0).Remove(wh(0).Length - 1, 1)
                            Dim hs As String = wh(1).Remove(0, 1)

                            Dim oldImage = New Bitmap(PictureBox1.Image)
                            Dim newImage = New Bitmap(ws, hs, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                            Dim g = Graphics.FromImage(newImage)
                            g.InterpolationMode = InterpolationMode.HighQualityBicubic
                            g.DrawImage(oldImage, 0, 0, newImage.Width, newImage.Height)
                            PictureBox1.Image = newImage
                            newImage.Save(My.Application.Info.DirectoryPath & "\tempimage.png", ImageFormat.Png)
                            Me.Size = New Size(ws, CInt(hs) + 42)
                            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                        End If
                        tempimagelo = .FileName
                    End If
                    ' Runs only after a successful load, because an exception jumps straight to
                    ' the message box.
                    Me.CenterToScreen()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Shows the same folder picker as the first run.
    ''' </summary>
    Private Sub Button4_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Dim dlg As New FolderPick

        With dlg
            .Text = "Locate hl.exe path please..."

            If .ShowDialog = Windows.Forms.DialogResult.OK Then

            End If

        End With
    End Sub

    ''' <summary>
    ''' Shared by all three radio buttons. Outside of loading, the current index is saved first so
    ''' FillMyCombo can reapply it to the new group's list, falling back to 0 when it is out of
    ''' range.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        If Not loading Then
            My.Settings.ComboSelectedIndex = ComboBox1.SelectedIndex
        End If
        FillMyCombo()
    End Sub
End Class
