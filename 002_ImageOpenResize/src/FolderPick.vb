''' <summary>
''' The first-run folder picker: the path box shows the current folder and the list its
''' subfolders; double-clicking one (or "..") moves there, and Enter in the path box goes to the
''' typed folder. OK returns the folder shown as PathName, without a trailing separator.
''' </summary>
Public Class FolderPick
    Inherits Form
    Friend WithEvents txtPath As New TextBox With {.Name = "txtPath", .Dock = DockStyle.Top}
    Friend WithEvents lstFolders As New ListBox With {.Name = "lstFolders", .Dock = DockStyle.Fill, .IntegralHeight = False, .Sorted = True}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 32}
        buttons.Controls.AddRange({btnCancel, btnOK})
        Controls.AddRange({lstFolders, txtPath, buttons})
        Size = New Size(520, 400)
        StartPosition = FormStartPosition.CenterParent
        CancelButton = btnCancel
    End Sub

    Public ReadOnly Property PathName As String
        Get
            Dim folder As String = txtPath.Text
            If folder.Length > IO.Path.GetPathRoot(folder).Length Then folder = folder.TrimEnd(IO.Path.DirectorySeparatorChar)
            Return folder
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If txtPath.Text = "" Then ShowFolder(Environment.CurrentDirectory)
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Shows an existing folder and lists its subfolders; any other path is left alone.</summary>
    Protected Friend Overridable Sub ShowFolder(ByVal folder As String)
        If Not IO.Directory.Exists(folder) Then Exit Sub
        txtPath.Text = IO.Path.GetFullPath(folder)
        lstFolders.Items.Clear()
        lstFolders.Items.Add("..")
        For Each subfolder As String In IO.Directory.GetDirectories(txtPath.Text)
            lstFolders.Items.Add(IO.Path.GetFileName(subfolder))
        Next
    End Sub

    Private Sub lstFolders_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFolders.DoubleClick
        If lstFolders.SelectedItem IsNot Nothing Then ShowFolder(IO.Path.Combine(txtPath.Text, lstFolders.SelectedItem))
    End Sub

    Private Sub txtPath_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtPath.KeyDown
        If e.KeyCode = Keys.Enter Then ShowFolder(txtPath.Text) : e.SuppressKeyPress = True
    End Sub
End Class
