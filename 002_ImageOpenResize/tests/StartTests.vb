' These tests cover Form1's start-up: the first-run prompt for the game folder, Cancel on that
' prompt ending the program, the size groups, and the saved choice and custom sizes coming back on
' a later start. Each test resets the settings with FreshSettings and answers dialogs through
' DialogAnswerer. A second StartForm1 in the same test checks what the first form saved.
Imports Image_Open_Resize

<TestFixture>
Public Class StartTests
    <Test>
    Public Sub FirstRunAsksForTheGameFolderOnceAndTheWindowOpensThemed()
        Dim folder As String = FreshSettings()
        AppSettings.FirstRun = True
        Directory.CreateDirectory(folder & "/games/Half-Life")
        ' Reports is cleared so that the check below sees only what this start reported.
        CSCSkin2.Reports.Clear()
        Dim form As Form1
        Using answerer As New DialogAnswerer(Sub(dialog)
                                                 If TypeOf dialog Is FolderPick Then
                                                     ' The trailing separator is trimmed by PathName
                                                     ' before the program reads it.
                                                     CType(dialog, FolderPick).ShowFolder(folder & "/games/Half-Life/")
                                                     CType(dialog, FolderPick).btnOK.PerformClick()
                                                 Else
                                                     dialog.Close()
                                                 End If
                                             End Sub)
            form = StartForm1()
            Assert.That(answerer.Seen.Last(), [Is].EqualTo("FolderPick"))
            ' Two dialogs open: one that is closed, then the folder picker last.
            Assert.That(answerer.Seen.Count, [Is].EqualTo(2))
        End Using
        Assert.That(form.Visible And form.Icon IsNot Nothing, [Is].True)
        Assert.That(CSCSkin2.Reports, Has.Member("licence refused: SKINCRAFTER"))
        Assert.That(AppSettings.hlpath, [Is].EqualTo(folder & "/games\"))
        Assert.That(AppSettings.FirstRun, [Is].False)
        ' The start-up creates the resource background folder under the stored game folder.
        Assert.That(Directory.Exists(folder & "/games\counter-strike\cstrike\resource\background"), [Is].True)
        form.Close()

        Using answerer As New DialogAnswerer(Sub(dialog) dialog.Close())
            form = StartForm1()
            ' On the second start FirstRun is already False, so no dialog opens.
            Assert.That(answerer.Seen, [Is].Empty)
        End Using
        form.Close()
    End Sub

    ''' <summary>
    ''' NUnit starts tests that have an Order attribute before those without one.
    ''' </summary>
    <Test, Order(100)>
    Public Sub CancelOnFirstRunEndsTheProgram()
        FreshSettings()
        AppSettings.FirstRun = True
        Dim form As Form1
        Using answerer As New DialogAnswerer(Sub(dialog) If TypeOf dialog Is FolderPick Then CType(dialog, FolderPick).btnCancel.PerformClick() Else dialog.Close())
            form = StartForm1()
        End Using
        Assert.That(form.Visible, [Is].False)
        ' After Cancel the form stays hidden and FirstRun stays True, so the next start asks
        ' again.
        Assert.That(AppSettings.FirstRun, [Is].True)
    End Sub

    <Test>
    Public Sub SizeGroupsFillTheListAndComeBackOnTheNextStart()
        FreshSettings()
        Dim form As Form1 = StartForm1()
        form.RadioButton1.Checked = True
        Assert.That(form.ComboBox1.Items, [Is].EqualTo({"640 x 480", "800 x 600", "1024 x 768", "1280 x 960", "1280 x 1024"}))
        ' Custom's item 0 opens the add dialog: cancelled here.
        Using answerer As New DialogAnswerer(Sub(dialog) dialog.Close())
            form.RadioButton3.Checked = True
        End Using
        ' The Custom list is filled from the saved MyCustom setting.
        Assert.That(form.ComboBox1.Items, [Is].EqualTo(AppSettings.MyCustom))
        form.RadioButton2.Checked = True
        Assert.That(form.ComboBox1.Items, [Is].EqualTo({"1600 x 900", "1680 x 1050"}))
        ' Item 1 of group 2 is saved when the form closes and is chosen again on the next start.
        form.ComboBox1.SelectedIndex = 1
        form.Close()

        form = StartForm1()
        Assert.That(form.RadioButton2.Checked, [Is].True)
        Assert.That(form.ComboBox1.SelectedItem, [Is].EqualTo("1680 x 1050"))
        form.Close()
    End Sub

    <Test>
    Public Sub CustomItemZeroAddsASizeThatStays()
        FreshSettings()
        AppSettings.RadioButtonChecked = 3
        Dim form As Form1 = StartForm1()
        Using answerer As New DialogAnswerer(Sub(dialog)
                                                 Dim size As Add_Resolution = CType(dialog, Add_Resolution)
                                                 size.nudWidth.Value = 1366
                                                 size.nudHeight.Value = 768
                                                 size.btnOK.PerformClick()
                                             End Sub)
            ' Setting -1 first ensures that setting 0 is a change, so item 0 opens the add dialog
            ' even if it was already chosen.
            form.ComboBox1.SelectedIndex = -1
            form.ComboBox1.SelectedIndex = 0
            Assert.That(answerer.Seen, [Is].EqualTo({"Add_Resolution"}))
        End Using
        Assert.That(form.ComboBox1.Items, Has.Member("1366 x 768"))
        Using answerer As New DialogAnswerer(Sub(dialog) CType(dialog, Add_Resolution).btnCancel.PerformClick())
            ' Moving to item 1 and back to item 0 opens the add dialog again, and this time it is
            ' cancelled.
            form.ComboBox1.SelectedIndex = 1
            form.ComboBox1.SelectedIndex = 0
        End Using
        ' Cancel adds nothing, so the count is still two.
        Assert.That(form.ComboBox1.Items.Count, [Is].EqualTo(2))
        form.Close()

        form = StartForm1()
        ' The added size is kept in settings across a restart.
        Assert.That(form.ComboBox1.Items, Has.Member("1366 x 768"))
        form.Close()
    End Sub
End Class
