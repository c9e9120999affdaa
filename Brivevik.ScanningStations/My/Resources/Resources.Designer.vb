Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Brivevik.ScanningStations.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property RenleTroLogo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RenleTroLogo"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Brivevik_logo_darktext1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Brivevik_logo_darktext1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RenleTroRFIDLogo255x133() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RenleTroRFIDLogo255x133"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
