''' <summary>USB host modes a scanner can be switched to (CMDDeviceSwitchHostMode).</summary>
Public Enum USBHostMode
  USB_IBMHID
  USB_IBMTT
  USB_HIDKB
  USB_OPOS
  USB_SNAPIwImaging
  USB_SNAPINoImaging
  USB_CDCSerialEmulation
  ''' <summary>The station's name for HID keyboard emulation.</summary>
  HostUsbKeyboardWedge = USB_HIDKB
End Enum

''' <summary>Beeper and LED actions of the driver's set action command (CMDSetAction).</summary>
Public Enum ActionCommand
  OneHighShortBeep = 0
  TwoHighShortBeeps = 1
  ThreeHighShortBeeps = 2
  FourHighShortBeeps = 3
  FiveHighShortBeeps = 4
  GreenLEDOff = 42
  GreenLEDOn = 43
  RedLEDOn = 47
  RedLEDOff = 48
End Enum

''' <summary>Barcode types known to the SDK, by the driver's datatype code.</summary>
Public Enum BarcodeDataType
  Unknown = &H0
  Code39 = &H1
  Codabar = &H2
  Code128 = &H3
  Discrete2of5 = &H4
  IATA = &H5
  Interleaved2of5 = &H6
  Code93 = &H7
  UPCA = &H8
  UPCE0 = &H9
  EAN8 = &HA
  EAN13 = &HB
End Enum
