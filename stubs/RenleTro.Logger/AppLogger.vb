' Stand-in for the maker's RenleTro.Logger library (not served by any registry):
' AppLogger sends each message to the loggers added to it, FileLogger writes a dated log file.
Imports System.IO

Namespace RenleTro.Logger

    ''' <summary>Message levels; the several names of one level are the names the callers use.</summary>
    Public Enum LogLevel
        ExtremeDebug = 0
        Trace = 1
        TRACE_LEVEL = 1
        Verbose = 2
        Debug = 2
        Debug_ = 2
        DebugInfo = 2
        Info = 3
        Information = 3
        Normal = 3
        Success = 3
        Warning = 4
        Warn = 4
        WARN_LEVEL = 4
        [Error] = 5
        ERR1 = 5
        ERR_LEVEL = 5
        ErrorLevel = 5
        SeriousError = 6
    End Enum

    ''' <summary>A destination for log messages that takes those at or above its level.</summary>
    Public MustInherit Class LoggerBase
        Public ReadOnly Property Level As LogLevel

        Protected Sub New(Level As LogLevel)
            Me.Level = Level
        End Sub

        Public MustOverride Sub Write(Level As LogLevel, Message As String)

        Public Overrides Function Equals(obj As Object) As Boolean
            Return obj IsNot Nothing AndAlso obj.GetType() Is Me.GetType() AndAlso CType(obj, LoggerBase).Level = Level
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Me.GetType().GetHashCode() Xor Level
        End Function
    End Class

    ''' <summary>Writes to "&lt;program&gt;.yyyy-MM-dd.log" in the Logs folder beside the program.</summary>
    Public Class FileLogger : Inherits LoggerBase
        Private Shared ReadOnly FileLock As New Object

        Public Sub New(Level As LogLevel)
            MyBase.New(Level)
        End Sub

        Public Shared ReadOnly Property LogFolder As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs")
            End Get
        End Property

        Public Shared ReadOnly Property LogFilePath As String
            Get
                Dim Name As String = Path.GetFileNameWithoutExtension(If(Reflection.Assembly.GetEntryAssembly()?.Location, "app"))
                Return Path.Combine(LogFolder, String.Format("{0}.{1:yyyy-MM-dd}.log", Name, DateTime.Now))
            End Get
        End Property

        Public Overrides Sub Write(Level As LogLevel, Message As String)
            SyncLock FileLock
                Directory.CreateDirectory(LogFolder)
                File.AppendAllText(LogFilePath, String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}{3}", DateTime.Now, Level, Message, Environment.NewLine))
            End SyncLock
        End Sub
    End Class

    ''' <summary>Sends each message on to every logger added.</summary>
    Public NotInheritable Class AppLogger
        Private Shared ReadOnly Loggers As New List(Of LoggerBase)

        Private Sub New()
        End Sub

        Public Shared Sub Add(Logger As LoggerBase)
            SyncLock Loggers
                If Not Loggers.Contains(Logger) Then Loggers.Add(Logger)
            End SyncLock
        End Sub

        Public Shared Sub Remove(Logger As LoggerBase)
            SyncLock Loggers
                Loggers.Remove(Logger)
            End SyncLock
        End Sub

        ''' <summary>Logs to each logger whose level the message reaches.</summary>
        Public Shared Sub LogMsg(Level As LogLevel, Format As String, ParamArray Args() As Object)
            Send(Level, Format, Args, False)
        End Sub

        ''' <summary>Logs to every logger, whatever its level.</summary>
        Public Shared Sub LogMsgUncond(Level As LogLevel, Format As String, ParamArray Args() As Object)
            Send(Level, Format, Args, True)
        End Sub

        Private Shared Sub Send(Level As LogLevel, Format As String, Args() As Object, Unconditional As Boolean)
            Dim Message As String = If(Args Is Nothing OrElse Args.Length = 0, Format, String.Format(Format, Args))
            Dim Targets As LoggerBase()
            SyncLock Loggers
                Targets = Loggers.ToArray()
            End SyncLock
            For Each Target As LoggerBase In Targets
                If Unconditional OrElse Level >= Target.Level Then
                    Try
                        Target.Write(Level, Message)
                    Catch ex As Exception
                        Console.Error.WriteLine("Logger failed: " & ex.Message)
                    End Try
                End If
            Next
        End Sub
    End Class

End Namespace
