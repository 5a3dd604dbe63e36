''' <summary>
''' The program's file-open form: the folder picker with a list of filters ("label|pattern|...",
''' patterns split by ";") and the files of the shown folder that the chosen filter matches.
''' Selecting a file sets FileName; double-clicking it or OK accepts.
''' </summary>
Public Class frmExplorerLike
    Inherits FolderPick
    Friend WithEvents cboFilter As New ComboBox With {.Name = "cboFilter", .Dock = DockStyle.Bottom, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents lstFiles As New ListBox With {.Name = "lstFiles", .Dock = DockStyle.Right, .Width = 260, .IntegralHeight = False, .Sorted = True}
    Private m_Filter() As String = {}

    Public Property FileName As String = ""

    Public Sub New()
        Controls.Add(lstFiles)
        Controls.Add(cboFilter)
        lstFiles.BringToFront()
        Text = "Open an image"
    End Sub

    Public Property Filter As String
        Get
            Return String.Join("|", m_Filter)
        End Get
        Set(ByVal value As String)
            m_Filter = value.Split("|"c)
            cboFilter.Items.Clear()
            For i As Integer = 0 To m_Filter.Length - 2 Step 2
                cboFilter.Items.Add(m_Filter(i))
            Next
            FilterIndex = 1
        End Set
    End Property

    ''' <summary>1-based, as in OpenFileDialog.</summary>
    Public Property FilterIndex As Integer
        Get
            Return cboFilter.SelectedIndex + 1
        End Get
        Set(ByVal value As Integer)
            If value >= 1 And value <= cboFilter.Items.Count Then cboFilter.SelectedIndex = value - 1
        End Set
    End Property

    Protected Friend Overrides Sub ShowFolder(ByVal folder As String)
        MyBase.ShowFolder(folder)
        lstFiles.Items.Clear()
        If cboFilter.SelectedIndex < 0 Or Not IO.Directory.Exists(txtPath.Text) Then Exit Sub
        ' Patterns match without regard to case, so "*.tga" also lists "A.TGA".
        Dim files() As String = IO.Directory.GetFiles(txtPath.Text)
        For Each pattern As String In m_Filter(cboFilter.SelectedIndex * 2 + 1).Split(";"c)
            For Each file As String In files
                If IO.Path.GetFileName(file).ToLower Like pattern.ToLower And Not lstFiles.Items.Contains(IO.Path.GetFileName(file)) Then lstFiles.Items.Add(IO.Path.GetFileName(file))
            Next
        Next
    End Sub

    Private Sub cboFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboFilter.SelectedIndexChanged
        ShowFolder(txtPath.Text)
    End Sub

    Private Sub lstFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFiles.SelectedIndexChanged
        If lstFiles.SelectedItem IsNot Nothing Then FileName = IO.Path.Combine(txtPath.Text, lstFiles.SelectedItem)
    End Sub

    Private Sub lstFiles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFiles.DoubleClick
        If lstFiles.SelectedItem IsNot Nothing Then DialogResult = DialogResult.OK
    End Sub
End Class
