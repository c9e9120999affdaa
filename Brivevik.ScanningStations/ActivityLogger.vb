Imports System.IO

''' <summary>
''' The station's activity log: one time-stamped line per operator action or station event, in
''' "Activity yyyy-MM-dd.log" in the Logs folder beside the program.
''' </summary>
Public NotInheritable Class ActivityLogger
    Private Shared ReadOnly FileLock As New Object

    Private Sub New()
    End Sub

    Public Shared Sub Log(Text As String)
        Try
            Dim Folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs")
            SyncLock FileLock
                Directory.CreateDirectory(Folder)
                File.AppendAllText(Path.Combine(Folder, String.Format("Activity {0:yyyy-MM-dd}.log", DateTime.Now)), String.Format("{0:HH:mm:ss.fff} {1}{2}", DateTime.Now, Text, Environment.NewLine))
            End SyncLock
        Catch ex As Exception
            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Warning, "ActivityLogger.Log failed: {0}", ex.Message)
        End Try
    End Sub
End Class
