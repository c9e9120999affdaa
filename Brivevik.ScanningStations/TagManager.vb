' Tracks recently read tags in a shared table and tells the caller, for each read, whether it
' counts as New, Duplicate or ReRead, keeping a running production count of New reads. AddTag
' classifies reads by comparing the current time with a tag's last New time and last report time.
' A background loop in ThreadMain wakes every WakeupInterval milliseconds and purges tags whose
' last New time is older than Remove_TimeOut, so a later read of that tag is fresh again.
' TagDataHash and AntennaListForProduction are always changed together while locked on
' TagDataHash, which every public method uses as its lock.
Imports System.Threading
Imports RenleTro.Threading
Imports RenleTro.Logger
Public Class TagManager
    Inherits ThreadManager

    ' 20K is the arbitrary amount of Time to keep a Tag in the Collection before Remove...
    Const Def_Max_Tag_List_size As Integer = 300
    Const Def_Trigger_Time As Integer = 0
    Const Def_Remove_Time As Integer = 20000
    Const Def_Dup_Rpt_Time As Integer = 20000
    'Moved to New Method as there is a Dependency on the Reader Wakeup Time
    Public WakeupInterval As Integer
    Const Def_Wakeup_Time As Integer = 5000

    Public Overrides ReadOnly Property Name As String
        Get

            Return "TagManager"

        End Get
    End Property

    ''' <summary>
    ''' Milliseconds after a tag's Timestamp at which the purge drops it and AddTag reports it as
    ''' New again.
    ''' </summary>
    Public Remove_TimeOut As Integer
    ''' <summary>
    ''' Milliseconds after a tag's DuplicateTime before another read is reported as Duplicate rather
    ''' than ReRead; it only takes effect if it is shorter than Remove_TimeOut.
    ''' </summary>
    Public Dup_Report_Time As Integer

    Public Enum TagStatus
        ''' <summary>
        ''' The DataBase [PAX_List_Data] table will be need to updated or added.
        ''' </summary>
        [New]
        ''' <summary>
        ''' The DataBase [PAX_List_Data] table will NOT be need to updated or added. 
        ''' A "NEW" Event for Duplicate Tag
        ''' </summary>
        Duplicate
        ''' <summary>
        ''' The DataBase [PAX_List_Data] table will NOT be need to updated or added.
        ''' </summary>
        ReRead
    End Enum
    ''' <summary>
    ''' Maps tag id strings to TagData; it is also the lock object for the pair list and the
    ''' counter.
    ''' </summary>
    Private TagDataHash As Hashtable
    Private m_ProductionCount As UInt32
    ''' <summary>
    ''' AddTag adds a pair for an id only when none exists, so each id has at most one pair; it is
    ''' removed whenever its hash entry is removed.
    ''' </summary>
    Private AntennaListForProduction As List(Of TagAntennaPair)
    Public Sub New(ProductionCount As UInt32)
        MyBase.New()
        AntennaListForProduction = New List(Of TagAntennaPair)
        m_ProductionCount = ProductionCount
        TagDataHash = New Hashtable(Def_Max_Tag_List_size)
        Remove_TimeOut = Def_Remove_Time
        Dup_Report_Time = Def_Dup_Rpt_Time
        WakeupInterval = Def_Wakeup_Time

    End Sub
    Public Sub New(ProductionCount As UInt32, DupRptTime As Integer, Wakeup As Integer)
        MyBase.New()
        AntennaListForProduction = New List(Of TagAntennaPair)
        m_ProductionCount = ProductionCount
        TagDataHash = New Hashtable(Def_Max_Tag_List_size)
        Remove_TimeOut = Def_Remove_Time

        Dup_Report_Time = DupRptTime

        ' The Double result of the division is rounded to an Integer, e.g. Wakeup 20000 gives a
        ' 5000 ms purge interval.
        WakeupInterval = Wakeup / 4

    End Sub
    Protected Overrides Sub ThreadMain()

        Dim events() As WaitHandle
        Dim exitflag As Boolean
        Dim retval As Integer
        Dim KeysList As ArrayList

        events = New WaitHandle() {MyBase.ShutdownEvent}
        exitflag = False
        retval = -1
        KeysList = New ArrayList
        ' Enter main processing loop. Not all events requited to terminate all given to specify
        'as required for the program being worked upon.
        While exitflag = False

            Try

                ' Returns 0 when shutdown is signalled and WaitTimeout once WakeupInterval has
                ' passed with no signal.
                retval = WaitHandle.WaitAny(events, WakeupInterval, False)

                Select Case retval
                    Case 0
                        exitflag = True

                    Case WaitHandle.WaitTimeout

                        Dim d As DateTime = System.DateTime.Now
                        Dim de As IDictionaryEnumerator

                        ' Expired keys are collected first and removed after enumeration, because
                        ' changing a Hashtable while enumerating it invalidates the enumerator.
                        KeysList.Clear()
                        SyncLock TagDataHash

                            de = TagDataHash.GetEnumerator
                            Dim EnterData As DictionaryEntry         'For Queue  "Out" of TagManager
                            Dim ThisTD As TagData
                            While de.MoveNext
                                EnterData = de.Current
                                ThisTD = EnterData.Value
                                If ThisTD IsNot Nothing Then
                                    ' Expired once now reaches Timestamp plus Remove_TimeOut, e.g.
                                    ' Timestamp 10:00:00 with 20000 ms is purged on the first pass
                                    ' at or after 10:00:20; ReRead and Duplicate reads do not move
                                    ' this Timestamp.
                                    If d.CompareTo(ThisTD.Timestamp.AddMilliseconds(Remove_TimeOut)) >= 0 Then
                                        KeysList.Add(EnterData.Key)
                                        AppLogger.LogMsg(LogLevel.DebugInfo, "Remove Tagmanager {0}", ThisTD.TagId)
                                    End If
                                End If
                            End While

                            'Loop thru List and remove timedout entries, with their antenna pairs
                            For Each sKeys As String In KeysList
                                TagDataHash.Remove(sKeys)
                                ' Dropping the pair too makes the next read take the unknown-tag
                                ' path in AddTag.
                                AntennaListForProduction.RemoveAll(Function(Pair) Pair.TagID = sKeys)
                            Next

                        End SyncLock


                End Select


            Catch ex As Exception

                ' Any exception is logged and the loop keeps running until shutdown.
                AppLogger.LogMsg(LogLevel.SeriousError, "WaitHandle Error On TagManager {0}", ex.Message)

            End Try
        End While

        If TagDataHash IsNot Nothing Then
            TagDataHash = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Empties both collections and zeroes the count in one locked step, so readers never see them
    ''' out of step.
    ''' </summary>
    Public Sub Clear()
        SyncLock TagDataHash

            m_ProductionCount = 0
            TagDataHash.Clear()
            AntennaListForProduction.Clear()

        End SyncLock
    End Sub
    Public ReadOnly Property ProductionCount As UInt32
        Get

            Return m_ProductionCount

        End Get
    End Property
    Public ReadOnly Property TagManagerCount As Integer
        Get

            Return TagDataHash.Count

        End Get
    End Property
    Public Sub ResetProductionCounter()

        m_ProductionCount = 0

    End Sub
    ''' <summary>
    ''' Unknown ids get a new TagData and pair. Known ids without a pair get only a new pair. Both
    ''' of these paths add one to the count and return New. Known ids with a pair are classified by
    ''' the pair's times.
    ''' </summary>
    Public Function AddTag(TagId As String) As TagStatus

        SyncLock TagDataHash
            If TagDataHash.Contains(TagId) Then
                '" If we have found an antenna in our hash table, we have already
                '" made previous events for it, so set this to true.
                Dim bHaveReportedThisBefore = False
                Dim ThisTAP As TagAntennaPair = New TagAntennaPair
                Dim Now As DateTime = System.DateTime.Now
                Dim ThisDateTD As TagData = TagDataHash(TagId)
                Dim RemoveCmp As Integer = Now.CompareTo(ThisDateTD.Timestamp.AddMilliseconds(Remove_TimeOut))
                Dim DupCmp As Integer = Now.CompareTo(ThisDateTD.DuplicateTime.AddMilliseconds(Dup_Report_Time))
                For Each pair As TagAntennaPair In AntennaListForProduction
                    If pair.TagID = TagId Then
                        bHaveReportedThisBefore = True
                        ThisTAP = pair
                        ' The pair's times replace the TagData values taken above. Example with
                        ' Remove_TimeOut 20000 and Dup_Report_Time 5000, pair stamped at 0 s: a
                        ' read at 6 s is Duplicate, 8 s is ReRead, 12 s is Duplicate, and 21 s is
                        ' New.
                        RemoveCmp = Now.CompareTo(pair.Timestamp.AddMilliseconds(Remove_TimeOut))
                        DupCmp = Now.CompareTo(pair.DuplicateTime.AddMilliseconds(Dup_Report_Time))
                        Exit For
                    End If
                Next
                If bHaveReportedThisBefore Then
                    If RemoveCmp >= 0 Then
                        ThisDateTD.Timestamp = Now
                        ThisDateTD.DuplicateTime = Now
                        ' ThisTAP refers to the pair stored in the list, so these assignments
                        ' update the stored pair directly.
                        ThisTAP.Timestamp = Now
                        ThisTAP.DuplicateTime = Now
                        ' This timeout path returns New without changing m_ProductionCount.
                        ThisDateTD.Status = TagStatus.[New]
                    ElseIf DupCmp >= 0 Then
                        ThisDateTD.DuplicateTime = Now
                        ThisTAP.DuplicateTime = Now
                        ThisDateTD.Status = TagStatus.Duplicate
                    Else
                        '" If we have already reported this Tag, Add the Time but DO NOT SET "NEW"
                        ThisDateTD.Status = TagStatus.ReRead
                    End If
                    Return ThisDateTD.Status
                Else
                    AppLogger.LogMsg(LogLevel.DebugInfo, "TagManager:  Unique Antenna n Tag in Queue")
                    Dim newPair As TagAntennaPair = New TagAntennaPair
                    newPair.TagID = TagId
                    newPair.Timestamp = Date.Now
                    AntennaListForProduction.Add(newPair)
                    m_ProductionCount += 1
                    Return TagStatus.[New]
                End If
            Else
                AppLogger.LogMsg(LogLevel.DebugInfo, "TagManager:  New Tag Added to Queue")
                TagDataHash.Add(TagId, New TagData(TagId))
                Dim newPair As TagAntennaPair = New TagAntennaPair
                newPair.TagID = TagId
                newPair.Timestamp = Date.Now
                AntennaListForProduction.Add(newPair)
                m_ProductionCount += 1
                Return TagStatus.[New]
            End If
        End SyncLock

    End Function

    ''' <summary>
    ''' Per-tag record held in TagDataHash; Status keeps the latest classification from AddTag, and
    ''' GoodTag starts True until MarkTagBad clears it.
    ''' </summary>
    Public Class TagData
        Public Timestamp As DateTime
        Public DuplicateTime As DateTime
        Public TagId As String
        Public Status As TagStatus
        Public GoodTag As Boolean
        Public Sub New(Tag_Id As String)
            TagId = Tag_Id
            Timestamp = System.DateTime.Now
            DuplicateTime = Timestamp
            Status = TagStatus.[New]
            GoodTag = True
        End Sub
    End Class

    ''' <summary>
    ''' Returns True only when the id was present; its pair goes with it, and the production count
    ''' is left unchanged.
    ''' </summary>
    Public Function removeTag(TagId As String) As Boolean

        SyncLock TagDataHash
            If TagDataHash.Contains(TagId) Then
                '" if NOT OK then Tag is NOT " have to reread to remove.
                TagDataHash.Remove(TagId)
                AntennaListForProduction.RemoveAll(Function(Pair) Pair.TagID = TagId)
                Return True
            End If
        End SyncLock
        Return False

    End Function
    Public Function isTagInList(TagId As String) As Boolean

        SyncLock TagDataHash

            If TagDataHash.Contains(TagId) Then

                Return True

            Else

                Return False

            End If

        End SyncLock


    End Function
    ''' <summary>
    ''' Unknown ids are ignored, and GoodTag stays False for as long as the entry remains in the
    ''' table.
    ''' </summary>
    Public Sub MarkTagBad(TagId As String)

        SyncLock TagDataHash

            If TagDataHash.Contains(TagId) Then

                Dim TD As TagData = DirectCast(TagDataHash(TagId), TagData)

                ' A tag is taken off the count once, however often it is marked bad, and the count
                ' never goes below zero.
                If TD.GoodTag AndAlso m_ProductionCount > 0 Then m_ProductionCount -= 1

                TD.GoodTag = False

            End If

        End SyncLock

    End Sub

End Class

''' <summary>
''' Per-tag read times that AddTag compares against; both times default to the moment of
''' construction.
''' </summary>
Public Class TagAntennaPair

    Public TagID As String
    Public AntennaUserID As String
    Public Timestamp As DateTime
    Public DuplicateTime As DateTime

    Public Sub New()
        Timestamp = System.DateTime.Now
        DuplicateTime = Timestamp
    End Sub

    ''' <summary>
    ''' Overwrites all four fields at once with the given values.
    ''' </summary>
    Public Sub Add(newTagID As String, newUserID As String, TS As DateTime, DupTS As DateTime)
        TagID = newTagID
        AntennaUserID = newUserID
        Timestamp = TS
        DuplicateTime = DupTS
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("TagID:{0}, AntennaUserID:{1},Timestamp:{2},DuplicateTime{3}", TagID, AntennaUserID, Timestamp, DuplicateTime)
    End Function

End Class
