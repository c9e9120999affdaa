Imports System.IO
Imports System.Runtime.Serialization

''' <summary>
''' Observations that could not reach the Core service yet, kept in the local store folder, one
''' file per observation named by its key, so that they survive a restart of the station. Keys
''' grow with each added observation, so the lowest key is the oldest.
''' </summary>
Public Class TagObservationStore
    Private Const FILE_EXTENSION As String = ".obs"

    Private ReadOnly m_Folder As String
    Private ReadOnly m_Keys As New SortedSet(Of Integer)
    Private ReadOnly m_Serializer As New DataContractSerializer(GetType(Observation))
    Private m_NextKey As Integer = 1

    ''' <summary>
    ''' The folder must exist. Initialize reads what it already holds.
    ''' </summary>
    Public Sub New(ByVal StorePath As String)
        m_Folder = StorePath
    End Sub

    ''' <summary>
    ''' Takes in the observations left in the folder by an earlier run.
    ''' </summary>
    Public Sub Initialize()
        SyncLock m_Keys
            m_Keys.Clear()
            For Each fileName As String In Directory.GetFiles(m_Folder, "*" & FILE_EXTENSION)
                Dim key As Integer
                If Integer.TryParse(Path.GetFileNameWithoutExtension(fileName), key) Then m_Keys.Add(key)
            Next
            m_NextKey = If(m_Keys.Count = 0, 1, m_Keys.Max + 1)
        End SyncLock
    End Sub

    Public Function IsEmpty() As Boolean
        SyncLock m_Keys
            Return m_Keys.Count = 0
        End SyncLock
    End Function

    Public Sub AddObservation(ByVal Obs As Observation)
        SyncLock m_Keys
            Using stream As FileStream = File.Create(KeyPath(m_NextKey))
                m_Serializer.WriteObject(stream, Obs)
            End Using
            m_Keys.Add(m_NextKey)
            m_NextKey += 1
        End SyncLock
    End Sub

    ''' <summary>
    ''' Gives the oldest stored observation and its key, without removing it. False when the
    ''' store is empty.
    ''' </summary>
    Public Function TryGetObservation(ByRef Key As Integer, ByRef Obs As Observation) As Boolean
        SyncLock m_Keys
            If m_Keys.Count = 0 Then Return False
            Key = m_Keys.Min
            Using stream As FileStream = File.OpenRead(KeyPath(Key))
                Obs = CType(m_Serializer.ReadObject(stream), Observation)
            End Using
            Return True
        End SyncLock
    End Function

    Public Sub RemoveObservation(ByVal Key As Integer)
        SyncLock m_Keys
            File.Delete(KeyPath(Key))
            m_Keys.Remove(Key)
        End SyncLock
    End Sub

    Private Function KeyPath(ByVal Key As Integer) As String
        Return Path.Combine(m_Folder, Key.ToString("D10") & FILE_EXTENSION)
    End Function
End Class
