''' <summary>
''' Asks for the options password; OK gives the typed text as Password.
''' </summary>
Public Class FrmEnterPassword
    Inherits Form

    ''' <summary>
    ''' The text is masked, and Password returns it unchanged, so the caller does the hashing and
    ''' comparing.
    ''' </summary>
    Private ReadOnly txtPassword As New TextBox With {.Location = New Point(20, 50), .Width = 300, .UseSystemPasswordChar = True}

    Public Sub New()
        Text = "Enter Password"
        ClientSize = New Size(340, 140)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Dim btnOK As New Button With {.Text = "OK", .Location = New Point(140, 90), .Size = New Size(85, 35), .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "Cancel", .Location = New Point(235, 90), .Size = New Size(85, 35), .DialogResult = DialogResult.Cancel}
        Controls.Add(New Label With {.Text = "Password:", .Location = New Point(20, 20), .AutoSize = True})
        Controls.AddRange({txtPassword, btnOK, btnCancel})
        ' Enter and Esc close the dialog through these buttons, and their DialogResult values
        ' become the result of ShowDialog without any click handler.
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Public ReadOnly Property Password As String
        Get
            Return txtPassword.Text
        End Get
    End Property
End Class
