Imports RenleTro.Brivevik.Core

''' <summary>
''' Takes a part number and description. For a new part (no part given) OK sets the main form's
''' PartToAdd and starts the scan of its tag; for an existing part OK saves the changed description
''' to the Core service.
''' </summary>
Public Class FrmNewPart
    Inherits Form

    Private ReadOnly mFrmMain As FrmMain
    Private ReadOnly mPart As Part
    Friend ReadOnly txtPartNumber As New TextBox With {.Location = New Point(140, 20), .Width = 260}
    Friend ReadOnly txtDescription As New TextBox With {.Location = New Point(140, 60), .Width = 260}
    Friend WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(220, 105), .Size = New Size(85, 35)}

    Public Sub New(MainForm As FrmMain, ExistingPart As Part)
        mFrmMain = MainForm
        mPart = ExistingPart
        Text = If(ExistingPart Is Nothing, "New Part", "Edit Part")
        ClientSize = New Size(420, 155)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Dim btnCancel As New Button With {.Text = "Cancel", .Location = New Point(315, 105), .Size = New Size(85, 35), .DialogResult = DialogResult.Cancel}
        Controls.Add(New Label With {.Text = "Part number:", .Location = New Point(20, 23), .AutoSize = True})
        Controls.Add(New Label With {.Text = "Description:", .Location = New Point(20, 63), .AutoSize = True})
        Controls.AddRange({txtPartNumber, txtDescription, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        If ExistingPart IsNot Nothing Then
            txtPartNumber.Text = ExistingPart.PartNumber
            txtPartNumber.ReadOnly = True
            txtDescription.Text = ExistingPart.Description
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If mPart Is Nothing Then
            mFrmMain.PartToAdd = New Part(txtPartNumber.Text.Trim(), txtDescription.Text.Trim(), Nothing)
            mFrmMain.ScanNewPart()
        Else
            mPart.Description = txtDescription.Text.Trim()
            mFrmMain.EditPartInCore(mPart)
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
