' Stand-in for RenleTro.OnScreenKeyboardButton (the maker's library, not served by any registry):
' a keyboard button that puts the focus on FocusControl and opens the system's on-screen keyboard
' (osk.exe on Windows, onboard on Linux) when one is installed; otherwise the click only focuses.
Imports System.IO

Namespace RenleTro

    Public Class OnScreenKeyboardButton
        Inherits UserControl

        Private Shared ReadOnly KeyboardPrograms As String() = {
            Path.Combine(Environment.SystemDirectory, "osk.exe"),
            "/usr/bin/onboard"}

        Private ReadOnly mButton As New Button()

        Public Sub New()
            mButton.Dock = DockStyle.Fill
            mButton.Text = ChrW(&H2328)
            mButton.Font = New Font(FontFamily.GenericSansSerif, 18.0F)
            mButton.TabStop = False
            AddHandler mButton.Click, AddressOf ButtonClick
            Controls.Add(mButton)
        End Sub

        ''' <summary>The control that gets the focus, so the keys typed go into it.</summary>
        Public Property FocusControl As Control

        Private Sub ButtonClick(sender As Object, e As EventArgs)
            If FocusControl IsNot Nothing Then FocusControl.Select()
            Dim program As String = KeyboardPrograms.FirstOrDefault(Function(p) File.Exists(p))
            If program Is Nothing Then Return
            Try
                Process.Start(program)
            Catch ex As Exception
                ' A keyboard that cannot start leaves the focused box to a real keyboard.
            End Try
        End Sub
    End Class

End Namespace
