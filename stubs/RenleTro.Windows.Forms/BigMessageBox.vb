' Stand-in for RenleTro.Windows.Forms.BigMessageBox (the maker's library, not served by any
' registry): a message box in large text for a touch screen, with the buttons asked for.
Namespace RenleTro.Windows.Forms

    Public NotInheritable Class BigMessageBox

        Private Sub New()
        End Sub

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return Show(text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, options As MessageBoxOptions) As DialogResult
            Return Show(text, caption, buttons, icon, defaultButton)
        End Function

        ''' <summary>Shows the message modally and returns the DialogResult of the button pressed.</summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Using frm As New Form()
                frm.Text = caption
                frm.Font = New Font("Tahoma", 16.0F)
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.MinimizeBox = False
                frm.MaximizeBox = False
                frm.ShowInTaskbar = False

                Dim left As Integer = 20
                Dim picture As Icon = IconFor(icon)
                If picture IsNot Nothing Then
                    frm.Controls.Add(New PictureBox With {.Image = picture.ToBitmap(), .Location = New Point(20, 20), .Size = New Size(32, 32)})
                    left = 68
                End If
                Dim lbl As New Label With {.Text = text, .AutoSize = True, .MaximumSize = New Size(720, 0), .Location = New Point(left, 20)}
                frm.Controls.Add(lbl)
                Dim textSize As Size = lbl.GetPreferredSize(New Size(720, 0))

                Dim results As DialogResult() = ResultsFor(buttons)
                Dim btnWidth As Integer = 150
                Dim btnHeight As Integer = 56
                Dim width As Integer = Math.Max(left + textSize.Width + 20, results.Length * (btnWidth + 12) + 20)
                Dim top As Integer = 20 + Math.Max(textSize.Height, 32) + 24
                For i As Integer = 0 To results.Length - 1
                    Dim btn As New Button With {
                        .Text = results(i).ToString(),
                        .DialogResult = results(i),
                        .Size = New Size(btnWidth, btnHeight),
                        .Location = New Point(width - (results.Length - i) * (btnWidth + 12) - 8, top)}
                    frm.Controls.Add(btn)
                    If i = CInt(defaultButton) \ 256 Then frm.AcceptButton = btn
                    If results(i) = DialogResult.Cancel OrElse results.Length = 1 Then frm.CancelButton = btn
                Next
                frm.ClientSize = New Size(width, top + btnHeight + 20)
                If TypeOf frm.AcceptButton Is Button Then frm.ActiveControl = CType(frm.AcceptButton, Button)

                Return frm.ShowDialog()
            End Using
        End Function

        Private Shared Function ResultsFor(buttons As MessageBoxButtons) As DialogResult()
            Select Case buttons
                Case MessageBoxButtons.OKCancel : Return {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : Return {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case MessageBoxButtons.YesNoCancel : Return {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : Return {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.RetryCancel : Return {DialogResult.Retry, DialogResult.Cancel}
                Case Else : Return {DialogResult.OK}
            End Select
        End Function

        Private Shared Function IconFor(icon As MessageBoxIcon) As Icon
            Select Case icon
                Case MessageBoxIcon.Error : Return SystemIcons.Error
                Case MessageBoxIcon.Question : Return SystemIcons.Question
                Case MessageBoxIcon.Warning : Return SystemIcons.Warning
                Case MessageBoxIcon.Information : Return SystemIcons.Information
                Case Else : Return Nothing
            End Select
        End Function
    End Class

End Namespace
