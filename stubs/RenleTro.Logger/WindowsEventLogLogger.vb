' Stand-in for RenleTro.Logger's WindowsEventLogLogger: there is no Windows event log under Mono,
' so the messages go to standard error, tagged with the event source.
Namespace RenleTro.Logger

    Public Class WindowsEventLogLogger : Inherits LoggerBase
        Private ReadOnly Source As String

        Public Sub New(Level As LogLevel, Source As String, LogName As String)
            MyBase.New(Level)
            Me.Source = Source
        End Sub

        Public Overrides Sub Write(Level As LogLevel, Message As String)
            Console.Error.WriteLine("{0} [{1}] {2}", Source, Level, Message)
        End Sub
    End Class

End Namespace
