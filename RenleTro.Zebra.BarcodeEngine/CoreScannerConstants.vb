''' <summary>Settings of the engine and the driver's event IDs it registers for.</summary>
Public NotInheritable Class CoreScannerConstants
  ''' <summary>When set, Close leaves the driver open and PNP events are ignored.</summary>
  Public Const DEBUG_PROGRAM As Boolean = False

  ''' <summary>Event IDs as integer text, for the "arg-int" elements of CMDRegisterForEvents.</summary>
  Public Const MSG_IMAGE As String = "2"
  Public Const MSG_PNP As String = "16"
End Class
