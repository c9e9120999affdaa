' Stand-in for RenleTro.Windows.Forms.FormValidator (the maker's library, not served by any
' registry): each Add call puts the setting's value into a text box and keeps a rule for it;
' IsControlValid checks the box's current text against its rule.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace RenleTro.Windows.Forms

    Public Class FormValidator

        Public Delegate Sub MovingFocusToControlEventHandler(Ctrl As Control)

        ''' <summary>Tells the form which control is about to get the focus for correcting.</summary>
        Public Event MovingFocusToControl As MovingFocusToControlEventHandler

        Private ReadOnly mRules As New Dictionary(Of Control, Func(Of String, Boolean))()

        ''' <summary>Shows Value; the text must not be blank.</summary>
        Public Sub AddNotBlank(Ctrl As TextBox, Value As String)
            Ctrl.Text = Value
            mRules(Ctrl) = Function(t) Not String.IsNullOrWhiteSpace(t)
        End Sub

        ''' <summary>Shows Value rounded to Decimals places; the text must be a number from Min to Max.</summary>
        Public Sub AddDouble(Ctrl As TextBox, Value As Double, Min As Double, Max As Double, Decimals As Integer, AllowBlank As Boolean, MoveFocusOnError As Boolean)
            Ctrl.Text = Math.Round(Value, Decimals).ToString(CultureInfo.CurrentCulture)
            mRules(Ctrl) = Function(t)
                               If AllowBlank AndAlso String.IsNullOrWhiteSpace(t) Then Return True
                               Dim number As Double
                               Return Double.TryParse(t, NumberStyles.Float, CultureInfo.CurrentCulture, number) AndAlso number >= Min AndAlso number <= Max
                           End Function
            If MoveFocusOnError Then AddHandler Ctrl.Validating, AddressOf ControlValidating
        End Sub

        ''' <summary>Shows Value; the text must match Pattern.</summary>
        Public Sub AddCustomRegEx(Ctrl As TextBox, Value As String, Pattern As String, AllowBlank As Boolean)
            Ctrl.Text = Value
            mRules(Ctrl) = Function(t) (AllowBlank AndAlso String.IsNullOrWhiteSpace(t)) OrElse Regex.IsMatch(t, Pattern)
        End Sub

        ''' <summary>True when Ctrl's text passes its rule; a control with no rule is valid.</summary>
        Public Function IsControlValid(Ctrl As Control) As Boolean
            Dim rule As Func(Of String, Boolean) = Nothing
            If Not mRules.TryGetValue(Ctrl, rule) Then Return True
            Return rule(Ctrl.Text)
        End Function

        ''' <summary>Keeps the focus on a box left with a wrong value, telling the form first.</summary>
        Private Sub ControlValidating(sender As Object, e As System.ComponentModel.CancelEventArgs)
            Dim ctrl As Control = CType(sender, Control)
            If Not IsControlValid(ctrl) Then
                RaiseEvent MovingFocusToControl(ctrl)
                e.Cancel = True
            End If
        End Sub
    End Class

End Namespace
