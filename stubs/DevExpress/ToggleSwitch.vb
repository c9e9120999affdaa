' Stand-in for DevExpress.XtraEditors.ToggleSwitch (DevExpress, a UI component library no registry
' serves): a check box whose IsOn is its Checked state, raising Toggled when that changes and showing
' Properties.OnText or OffText.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Class ToggleSwitch
        Inherits CheckBox

        Public Event Toggled As EventHandler

        Public Sub New()
            Properties = New RepositoryItemToggleSwitch(Me)
            ShowState()
        End Sub

        Public ReadOnly Property Properties As RepositoryItemToggleSwitch

        Public Property IsOn As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            ShowState()
            RaiseEvent Toggled(Me, EventArgs.Empty)
        End Sub

        Friend Sub ShowState()
            Text = If(Checked, Properties.OnText, Properties.OffText)
            ' Only the font is taken from Properties.Appearance; its BackColor and FontSizeDelta
            ' are never applied, unlike DevExpress, which draws the switch with them.
            If Properties.Appearance.Options.UseFont Then Font = Properties.Appearance.Font
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The toggle switch's settings: its on and off captions and its font.</summary>
    Public Class RepositoryItemToggleSwitch
        Implements ISupportInitialize

        Private ReadOnly mOwner As DevExpress.XtraEditors.ToggleSwitch
        Private mOnText As String = "On"
        Private mOffText As String = "Off"

        Friend Sub New(owner As DevExpress.XtraEditors.ToggleSwitch)
            mOwner = owner
            AddHandler Appearance.Changed, Sub(s, e) mOwner.ShowState()
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()

        Public Property OnText As String
            Get
                Return mOnText
            End Get
            Set(value As String)
                mOnText = value
                mOwner.ShowState()
            End Set
        End Property

        Public Property OffText As String
            Get
                Return mOffText
            End Get
            Set(value As String)
                mOffText = value
                mOwner.ShowState()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mOwner.ShowState()
        End Sub
    End Class

End Namespace
