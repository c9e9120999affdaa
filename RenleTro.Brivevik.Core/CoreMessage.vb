Imports System.Runtime.Serialization

''' <summary>
''' Base for every service message. DataContractSerializer writes these three base members before
''' the members of any derived class, so derived Order values start again at 0.
''' </summary>
<DataContract>
Public MustInherit Class CoreMessage
    ''' <summary>
    ''' Time this message was created.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=0)> Public CurrentTime As DateTime

    ''' <summary>
    ''' Error code associated with this message.  A success status is indicated if ErrCode equals Success (0).
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=1)> Public ErrCode As ErrorCode

    ''' <summary>
    ''' Error message.  This contains additional information concerning the success or failure of the message.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=2)> Public ErrMsg As String

    ''' <summary>
    ''' Creates a basic core message.
    ''' </summary>
    ''' <remarks>
    ''' The ErrCode is set to ErrorCode.Success (0), and the ErrMsg is set to an empty string.
    ''' </remarks>
    Public Sub New()
        ' Local time, not UTC.
        Me.CurrentTime = Date.Now
        Me.ErrCode = ErrorCode.Success
        Me.ErrMsg = ""
    End Sub

    ''' <summary>
    ''' Creates a basic core message.
    ''' </summary>
    ''' <param name="ErrCode">Error code</param>
    ''' <param name="ErrMsg">Error message</param>
    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        ' Runs the parameterless constructor first, so CurrentTime is stamped before the code and
        ' message are overwritten.
        Me.New()

        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub

    ''' <summary>
    ''' Creates a CoreMessage from an existing instance.
    ''' </summary>
    ''' <param name="Msg">Instance to copy into the  new instance.</param>
    Public Sub New(ByVal Msg As CoreMessage)
        ' Copies CurrentTime as well, so a copy keeps the original creation time instead of
        ' restamping it.
        Me.CurrentTime = Msg.CurrentTime
        Me.ErrCode = Msg.ErrCode
        Me.ErrMsg = Msg.ErrMsg
    End Sub

    ''' <summary>
    ''' Set error information for this message.
    ''' </summary>
    ''' <param name="ErrCode">Error code.</param>
    ''' <param name="ErrMsg">Error message.</param>
    Public Sub SetError(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub

    ''' <summary>
    ''' Clear error status information.
    ''' </summary>
    ''' <remarks>This clears the current time, error code, and error message to the default empty state.</remarks>
    Public Sub ClearError()
        ' Unlike SetError, this also restamps CurrentTime.
        Me.CurrentTime = Date.Now
        Me.ErrCode = ErrorCode.Success
        Me.ErrMsg = ""
    End Sub

    ''' <summary>
    ''' Indicates whether this message contains an error.
    ''' </summary>
    ''' <value>True if an error is indicated, False otherwise.</value>
    ''' <remarks>An error is indicated if the error code is not set to Success.</remarks>
    Public ReadOnly Property IsError() As Boolean
        Get
            Return (Me.ErrCode <> ErrorCode.Success)
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether this message indicates a transmission error.
    ''' </summary>
    ''' <value>True if a transmission error has occured, false otherwise.</value>
    ''' <remarks>This is evaluated on the error code.  If it is 13 or greater then it is considered a
    ''' transmission error.</remarks>
    Public ReadOnly Property IsTxError() As Boolean
        Get
            ' Numeric comparison on the enum value. Renumbering ErrorCode members changes which
            ' codes count as transmission errors.
            Return (Me.ErrCode >= ErrorCode.ServerFault)
        End Get
    End Property

    ''' <summary>
    ''' Returns all base class information in a string.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Enum.ToString gives the member name, or the bare number when the value is not a defined
        ' member.
        Return String.Format("Error code: {0}  Error message: {1}", Me.ErrCode.ToString(), Me.ErrMsg)
    End Function
End Class
