' Stand-in for RenleTro.Threading's BlockingQueue: a bounded thread-safe FIFO whose WaitDequeue
' handle is signalled while it holds items.
Imports System.Threading

Namespace RenleTro.Threading

    Public Class BlockingQueue(Of T)
        Private ReadOnly mItems As New Queue(Of T)
        Private ReadOnly mCapacity As Integer
        Private ReadOnly mNotEmpty As New ManualResetEvent(False)
        Private ReadOnly mNotFull As New ManualResetEvent(True)

        Public Sub New(Capacity As Integer)
            mCapacity = Capacity
        End Sub

        Public ReadOnly Property WaitDequeue As WaitHandle
            Get
                Return mNotEmpty
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                SyncLock mItems
                    Return mItems.Count
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Count = 0
            End Get
        End Property

        Public ReadOnly Property IsFull As Boolean
            Get
                Return Count >= mCapacity
            End Get
        End Property

        ''' <summary>Adds the item, waiting up to TimeoutMs for room; False when the queue stayed full.</summary>
        Public Function Enqueue(Item As T, Optional TimeoutMs As Integer = Timeout.Infinite) As Boolean
            Do
                SyncLock mItems
                    If mItems.Count < mCapacity Then
                        mItems.Enqueue(Item)
                        mNotEmpty.Set()
                        If mItems.Count >= mCapacity Then mNotFull.Reset()
                        Return True
                    End If
                End SyncLock
                If Not mNotFull.WaitOne(TimeoutMs) Then Return False
            Loop
        End Function

        Public Function Dequeue() As T
            SyncLock mItems
                Dim Item As T = mItems.Dequeue()
                Changed()
                Return Item
            End SyncLock
        End Function

        Public Function Peek() As T
            SyncLock mItems
                Return mItems.Peek()
            End SyncLock
        End Function

        Public Sub Clear()
            SyncLock mItems
                mItems.Clear()
                Changed()
            End SyncLock
        End Sub

        Private Sub Changed()
            If mItems.Count = 0 Then mNotEmpty.Reset()
            If mItems.Count < mCapacity Then mNotFull.Set()
        End Sub
    End Class

End Namespace
