''' <summary>
''' Asks for a custom size in whole pixels; after OK, Resolution reads "W x H" with single spaces,
''' the form every size handler splits.
''' </summary>
Public Class Add_Resolution
    Inherits Form
    ''' <summary>
    ''' Both sizes are limited to 1 through 16384 pixels, so Resolution never yields a zero or
    ''' negative side. The dialog opens at 1024 x 768, which is what an OK without edits adds.
    ''' </summary>
    Friend WithEvents nudWidth As New NumericUpDown With {.Name = "nudWidth", .Minimum = 1, .Maximum = 16384, .Value = 1024, .Location = New Point(70, 12)}
    Friend WithEvents nudHeight As New NumericUpDown With {.Name = "nudHeight", .Minimum = 1, .Maximum = 16384, .Value = 768, .Location = New Point(70, 42)}
    ''' <summary>
    ''' A button's DialogResult closes a modal ShowDialog with that result without any Click
    ''' handler. AcceptButton and CancelButton in New map Enter and Escape to these two buttons.
    ''' </summary>
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(20, 80)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(110, 80)}

    Public Sub New()
        Controls.AddRange({New Label With {.Text = "Width", .Location = New Point(12, 14), .AutoSize = True}, nudWidth,
                           New Label With {.Text = "Height", .Location = New Point(12, 44), .AutoSize = True}, nudHeight, btnOK, btnCancel})
        Text = "Add a size"
        ClientSize = New Size(210, 116)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Public ReadOnly Property Resolution As String
        Get
            ' NumericUpDown.Value is a Decimal, and CInt turns it into a whole number. For
            ' example, 1366 and 768 give "1366 x 768".
            Return CInt(nudWidth.Value) & " x " & CInt(nudHeight.Value)
        End Get
    End Property
End Class
