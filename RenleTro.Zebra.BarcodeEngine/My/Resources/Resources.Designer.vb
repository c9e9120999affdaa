Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RenleTro.Zebra.BarcodeEngine.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to &lt;inArgs&gt;&lt;scannerID&gt;{0}&lt;/scannerID&gt;&lt;cmdArgs&gt;&lt;arg-string&gt;{1}&lt;/arg-string&gt;&lt;arg-bool&gt;{2}&lt;/arg-bool&gt;&lt;arg-bool&gt;{3}&lt;/arg-bool&gt;&lt;/cmdArgs&gt;&lt;/inArgs&gt;.
        '''</summary>
        Friend ReadOnly Property CMDDeviceSwitchHostMode() As String
            Get
                Return ResourceManager.GetString("CMDDeviceSwitchHostMode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to &lt;inArgs&gt;&lt;/inArgs&gt;.
        '''</summary>
        Friend ReadOnly Property CMDGetDeviceTopology() As String
            Get
                Return ResourceManager.GetString("CMDGetDeviceTopology", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to &lt;inArgs&gt;&lt;cmdArgs&gt;&lt;arg-int&gt;{0}&lt;/arg-int&gt;&lt;arg-int&gt;{1}&lt;/arg-int&gt;&lt;arg-int&gt;{2}&lt;/arg-int&gt;&lt;arg-int&gt;{3}&lt;/arg-int&gt;&lt;/cmdArgs&gt;&lt;/inArgs&gt;.
        '''</summary>
        Friend ReadOnly Property CMDGetPairingBarcode() As String
            Get
                Return ResourceManager.GetString("CMDGetPairingBarcode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to &lt;inArgs&gt;&lt;scannerID&gt;{0}&lt;/scannerID&gt;&lt;cmdArgs&gt;&lt;arg-int&gt;{1}&lt;/arg-int&gt;&lt;/cmdArgs&gt;&lt;/inArgs&gt;.
        '''</summary>
        Friend ReadOnly Property CMDSetAction() As String
            Get
                Return ResourceManager.GetString("CMDSetAction", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
