' Stand-in for DevExpress.Utils (DevExpress, a UI component library no registry serves):
' the appearance settings and enums the station's grid and toggle switch are given.
Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment = HorzAlignment.Default
    End Class

    ''' <summary>Font, colours and text alignment of one part of a control; Changed tells its owner.</summary>
    Public Class AppearanceObject
        Private mFont As Font
        Private mBackColor As Color = Color.Empty
        Private mFontSizeDelta As Integer

        Public Event Changed As EventHandler

        Public ReadOnly Property Options As New AppearanceOptions()
        Public ReadOnly Property TextOptions As New TextOptions()

        ''' <summary>Setting a font also sets Options.UseFont, as the real control does.</summary>
        Public Property Font As Font
            Get
                Return If(mFont, Control.DefaultFont)
            End Get
            Set(value As Font)
                mFont = value
                Options.UseFont = True
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return mBackColor
            End Get
            Set(value As Color)
                mBackColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property FontSizeDelta As Integer
            Get
                Return mFontSizeDelta
            End Get
            Set(value As Integer)
                mFontSizeDelta = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Draws text in this appearance's font inside bounds, aligned as TextOptions says.</summary>
        Public Sub DrawString(cache As DevExpress.Utils.Drawing.GraphicsCache, text As String, bounds As Rectangle)
            Using fmt As New StringFormat()
                Select Case TextOptions.HAlignment
                    Case HorzAlignment.Center : fmt.Alignment = StringAlignment.Center
                    Case HorzAlignment.Far : fmt.Alignment = StringAlignment.Far
                    Case Else : fmt.Alignment = StringAlignment.Near
                End Select
                fmt.LineAlignment = StringAlignment.Center
                Using brush As New SolidBrush(SystemColors.ControlText)
                    cache.Graphics.DrawString(text, Font, brush, bounds, fmt)
                End Using
            End Using
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Drawing

    ''' <summary>The Graphics a custom-draw event draws on.</summary>
    Public Class GraphicsCache
        Public Sub New(graphics As Graphics)
            Me.Graphics = graphics
        End Sub

        Public ReadOnly Property Graphics As Graphics
    End Class

End Namespace
