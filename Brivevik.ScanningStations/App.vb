Imports Westwind.Utilities.Configuration

''' <summary>
''' Holds the station's settings, loaded from the program's .config file on first use.
''' </summary>
Public NotInheritable Class App

    ''' <summary>
    ''' Configuration is built once, when App is first used, and every later read gets that same
    ''' instance, so changes made through it are what Write() saves.
    ''' </summary>
    Public Shared ReadOnly Property Configuration As ApplicationConfiguration = CreateConfiguration()

    Private Shared Function CreateConfiguration() As ApplicationConfiguration
        Dim Config As New ApplicationConfiguration()
        ' Initialize loads the stored settings onto this object, so the defaults below apply only
        ' where nothing is stored.
        Config.Initialize()
        Return Config
    End Function
End Class

''' <summary>
''' The station's settings; Write() saves them. Every address points at this machine by default.
''' </summary>
Public Class ApplicationConfiguration
    Inherits AppConfiguration

    ''' <summary>
    ''' StationName is shown in the centred station label on the main form.
    ''' </summary>
    Public Property StationName As String = "Scanning Station 1"
    ''' <summary>
    ''' When this changes in the options dialog, the current order is cleared before the reader
    ''' restarts.
    ''' </summary>
    Public Property CoreEndPointName As String = "CoreService"
    Public Property Impinj_Reader_Address As String = "127.0.0.1"
    ''' <summary>
    ''' Sales orders not held locally are fetched with a PUT to this URL.
    ''' </summary>
    Public Property REST_Server_URL As String = "http://127.0.0.1:8080/api/salesorder"
    ''' <summary>SHA-256 of the options password; the default password is "brivevik".</summary>
    Public Property InstalledResourceCode As String = "f70cc79db82eaa7fd4a2f76a3d8393ded31ce0b3be7cacd1cbc64f50b03e0ef7"
    Public Property VerboseLoggingEnabled As Boolean = False
    ''' <summary>
    ''' FrmMain maps this text to a grid font size, and any value it does not match falls back to
    ''' 13.
    ''' </summary>
    Public Property View_Font_Size As String = "13"
    ''' <summary>
    ''' The Flat File button appears only when this is on and the reader status shows green.
    ''' </summary>
    Public Property EnableFlatFileReading As Boolean = False
    Public Property FlatFileFilepath As String = ""
    Public Property BarcodeRepeaterEnabled As Boolean = False
    Public Property BarcodeRepeaterComPort As String = "COM1"
    Public Property RFID_ReaderMode As String = "Auto Set"
    Public Property RFID_SearchMode As String = "Single Target"
    Public Property RFID_Session As String = "Session 1"
    Public Property Ant1Enabled As Boolean = True
    Public Property Ant2Enabled As Boolean = True
    Public Property Ant3Enabled As Boolean = True
    Public Property Ant4Enabled As Boolean = True
    Public Property Ant1TxPower_dBm As Double = 30
    Public Property Ant2TxPower_dBm As Double = 30
    Public Property Ant3TxPower_dBm As Double = 30
    Public Property Ant4TxPower_dBm As Double = 30
    Public Property Ant1RxSens_dBm As Integer = -70
    Public Property Ant2RxSens_dBm As Integer = -70
    Public Property Ant3RxSens_dBm As Integer = -70
    Public Property Ant4RxSens_dBm As Integer = -70
    ''' <summary>
    ''' After the options dialog closes, these names replace the antenna names in DictAntennas.
    ''' </summary>
    Public Property Ant1UserId As String = "Antenna 1"
    Public Property Ant2UserId As String = "Antenna 2"
    Public Property Ant3UserId As String = "Antenna 3"
    Public Property Ant4UserId As String = "Antenna 4"
    ''' <summary>
    ''' SaveWindowState stores RestoreBounds while minimised or maximised, so this holds the
    ''' normal-size rectangle.
    ''' </summary>
    Public Property Bounds As Rectangle
    Public Property WindowState As FormWindowState = FormWindowState.Normal
    Public Property Previous_Time_Interval As DateTime
End Class
