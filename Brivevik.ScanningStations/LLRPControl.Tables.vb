Imports System.Threading
Imports RenleTro.Threading
Imports RenleTro.RFID.EPCglobal.LLRP

Partial Public Class LLRPControl

    ''' <summary>
    ''' IPAddress is the reader's address, "host" (LLRP port 5084) or "host:port". Nothing connects until Start.
    ''' </summary>
    Public Sub New(IPAddress As String)
        mIPAddress = IPAddress
        mCommandQueue = New BlockingQueue(Of CtrlEvent)(100)
        mTagEventQueue = New BlockingQueue(Of List(Of TagReportData))(1000)
        mAntennaConfig = New SortedList(Of Integer, AntennaControl)
        mConfig = New RFIDMode()
        mRdrCap = New ReaderCapabilities()
        mTxPowerList = New TransmitPowerTable()
        mRxSensitivityList = New ReceiveSensitivityTable()
        mReadDisabled = New AutoResetEvent(False)
        mWakeupInterval = DEFAULT_WAKEUP_INTERVAL_MS
        ' Reader-wide power and sensitivity sent with the reader configuration; each antenna's own values go in the ROSpec.
        mTxPower_dBm = 30
        mRxSensitivity_dBm = -80
        mPrevState = CtrlState.Stopped
        mCurState = CtrlState.Stopped
    End Sub

    Partial Public Class AntennaControl
        Public Sub New(Source As AntennaControl)
            Me.New(Source.Enabled, Source.Active, Source.TxPower_dBm, Source.RxSensitivity_dBm)
        End Sub
    End Class

    ''' <summary>One antenna's settings as given to SetAntennaConfiguration.</summary>
    Public Class AntennaConfig
        Public AntennaId As Integer
        Public TxPower_dBm As Double
        Public RxSensitivity_dBm As Integer
        Public Enabled As Boolean

        Public Sub New(AntennaId As Integer, TxPower_dBm As Double, RxSensitivity_dBm As Integer, Enabled As Boolean)
            Me.AntennaId = AntennaId
            Me.TxPower_dBm = TxPower_dBm
            Me.RxSensitivity_dBm = RxSensitivity_dBm
            Me.Enabled = Enabled
        End Sub
    End Class

    ''' <summary>One of the reader's tables of levels by table index, in dBm.</summary>
    Public MustInherit Class LevelTable
        Protected ReadOnly mLevels As New SortedList(Of UShort, Double)

        Public ReadOnly Property Count As Integer
            Get
                Return mLevels.Count
            End Get
        End Property

        Public Sub Clear()
            mLevels.Clear()
        End Sub

        ''' <summary>The index of the level nearest Value (the lower index on a tie); 0 when the table is empty.</summary>
        Protected Function ClosestIndex(Value As Double) As UShort
            Dim Best As UShort = 0
            For Each Level As KeyValuePair(Of UShort, Double) In mLevels
                If Best = 0 OrElse Math.Abs(Level.Value - Value) < Math.Abs(mLevels(Best) - Value) Then Best = Level.Key
            Next
            Return Best
        End Function
    End Class

    ''' <summary>
    ''' The reader's transmit power levels by table index, in dBm. The reader reports each level in dBm*100.
    ''' </summary>
    Public Class TransmitPowerTable
        Inherits LevelTable

        Public Sub Add(Index As UShort, TransmitPowerValue As Short)
            mLevels(Index) = TransmitPowerValue / 100.0
        End Sub

        ''' <summary>The index of the level nearest TxPower_dBm (the lower index on a tie); 0 when the table is empty.</summary>
        Public Function GetTxPowerIndex(TxPower_dBm As Double) As UShort
            Return ClosestIndex(TxPower_dBm)
        End Function

        ''' <summary>The level nearest TxPower_dBm; TxPower_dBm itself when the table is empty.</summary>
        Public Function FindClosestTxPower(TxPower_dBm As Double) As Double
            If mLevels.Count = 0 Then Return TxPower_dBm
            Return mLevels(GetTxPowerIndex(TxPower_dBm))
        End Function
    End Class

    ''' <summary>
    ''' The reader's receive sensitivities by table index, in dBm. The reader reports each one in dB above its best
    ''' sensitivity, MAX_SENSITIVITY_DBM.
    ''' </summary>
    Public Class ReceiveSensitivityTable
        Inherits LevelTable

        Private Const MAX_SENSITIVITY_DBM As Integer = -80

        Public Sub Add(Index As UShort, ReceiveSensitivityValue As Short)
            mLevels(Index) = MAX_SENSITIVITY_DBM + ReceiveSensitivityValue
        End Sub

        ''' <summary>The index of the sensitivity nearest RxSensitivity_dBm (the lower index on a tie); 0 when the table is empty.</summary>
        Public Function GetRxSensitivityIndex(RxSensitivity_dBm As Integer) As UShort
            Return ClosestIndex(RxSensitivity_dBm)
        End Function

        ''' <summary>The sensitivity nearest RxSensitivity_dBm; RxSensitivity_dBm itself when the table is empty.</summary>
        Public Function FindClosestRxSensitivity(RxSensitivity_dBm As Integer) As Integer
            If mLevels.Count = 0 Then Return RxSensitivity_dBm
            Return CInt(mLevels(GetRxSensitivityIndex(RxSensitivity_dBm)))
        End Function
    End Class

End Class
