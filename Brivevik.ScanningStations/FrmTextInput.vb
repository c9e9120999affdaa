''' <summary>
''' Asks for a sales order number (typed or scanned into txtSalesOrder); OK gives it as EnteredText.
''' </summary>
Public Class FrmTextInput
    Inherits Form

    Friend WithEvents txtSalesOrder As New TextBox With {.Location = New Point(20, 60), .Width = 360, .Font = New Font("Microsoft Sans Serif", 14.25!)}
    ''' <summary>
    ''' Because its DialogResult is OK, a click closes the dialog shown modally with OK, with no
    ''' click handler needed.
    ''' </summary>
    Friend WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(200, 110), .Size = New Size(85, 40), .DialogResult = DialogResult.OK}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .Location = New Point(295, 110), .Size = New Size(85, 40), .DialogResult = DialogResult.Cancel}

    Public Sub New(MainForm As FrmMain, InitialText As String)
        Text = "Sales Order"
        ClientSize = New Size(400, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(New Label With {.Text = "Enter or scan the sales order number:", .Location = New Point(20, 20), .AutoSize = True})
        Controls.AddRange({txtSalesOrder, btnOK, btnCancel})
        ' Pressing Enter clicks OK, and pressing Escape clicks Cancel through CancelButton.
        AcceptButton = btnOK
        CancelButton = btnCancel
        ' A Nothing InitialText leaves the box empty.
        txtSalesOrder.Text = InitialText
    End Sub

    Public ReadOnly Property EnteredText As String
        Get
            ' Leading and trailing spaces are dropped, so an entry of only spaces gives an empty
            ' string.
            Return txtSalesOrder.Text.Trim()
        End Get
    End Property
End Class
