Imports System.Runtime.Serialization

''' <summary>
''' Antenna and port settings for one station. The DataMember Order values fix the element order on
''' the wire, so renumbering or reordering them changes the contract that clients expect.
''' </summary>
<CLSCompliant(False)>
<DataContract()>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
Public Class AntennaMaster
    Inherits CoreMessage

    <DataMember(Order:=0)>
    Public _id As Integer = 0 'Record Id

    <DataMember(Order:=1)>
    Public StationName As String = Nothing 'Name of the station HO_FM1_3Port500mW-1

    <DataMember(Order:=2)>
    Public PortalName As String = Nothing 'Which portal name or area is it part of

    <DataMember(Order:=3)>
    Public AntennaID As Integer = 0 'Numeric ID for the station.

    <DataMember(Order:=4)>
    Public RFIDAntenna As Integer = 0 'Which RFID antenna on the reader

    <DataMember(Order:=5)>
    Public TxPower As Double = 0.0 'Power for the Tx/send.  In mW

    <DataMember(Order:=6)>
    Public RxSensitivity As Integer = 0 'Sensitivity rating

    <DataMember(Order:=7)>
    Public Enabled As Boolean 'Enabled

    ''' <summary>
    ''' Nothing for a Date gives Date.MinValue rather than a null, so an unset record carries that
    ''' value.
    ''' </summary>
    <DataMember(Order:=8)>
    Public TimeStamp As Date = Nothing 'TimeStamp of the record

    'Constructors
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Error reply. Every setting field keeps its default.
    ''' </summary>
    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub

    ''' <summary>
    ''' Tab-separated. Enabled, _id and TimeStamp are left out, so two records that print the same
    ''' can still differ under Compare.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Join(vbTab, {StationName, PortalName, AntennaID.ToString(), RFIDAntenna.ToString(),
                                   TxPower.ToString(), RxSensitivity.ToString()})
    End Function

    'Comparing of two of these.
    Public Shared Function Compare(am1 As AntennaMaster, am2 As AntennaMaster) As Boolean
        ' Every field must match, including _id and TimeStamp. TxPower is an exact Double match.
        ' And evaluates every term.
        Return (am1._id = am2._id) And (am1.StationName = am2.StationName) And (am1.PortalName = am2.PortalName) And
            (am1.AntennaID = am2.AntennaID) And (am1.RFIDAntenna = am2.RFIDAntenna) And (am1.TxPower = am2.TxPower) And
            (am1.RxSensitivity = am2.RxSensitivity) And (am1.Enabled = am2.Enabled) And
            (Date.Compare(am1.TimeStamp, am2.TimeStamp) = 0)
    End Function

    Public Function CompareTo(AntMaster As AntennaMaster) As Boolean
        Return Compare(Me, AntMaster)
    End Function

    ''' <summary>
    ''' Value equality through Compare, and both operands are dereferenced, so neither may be
    ''' Nothing.
    ''' </summary>
    Public Shared Operator =(am1 As AntennaMaster, am2 As AntennaMaster) As Boolean
        Return am1.CompareTo(am2)
    End Operator

    Public Shared Operator <>(am1 As AntennaMaster, am2 As AntennaMaster) As Boolean
        Return Not am1.CompareTo(am2)
    End Operator
End Class
