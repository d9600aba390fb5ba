''' <summary>
''' A first-in first-out queue shared between threads; Dequeue waits while it is empty.
''' </summary>
Public Class BlockingQueue
    ''' <summary>
    ''' Doubles as the lock and monitor for every member, so Wait and Pulse pair up on it.
    ''' </summary>
    Private mQueue As New Queue(Of Object)

    Public Sub Enqueue(ByVal obj As Object)
        SyncLock mQueue
            mQueue.Enqueue(obj)
            ' Wakes one waiting Dequeue for each item added.
            Threading.Monitor.Pulse(mQueue)
        End SyncLock
    End Sub

    Public Function Dequeue() As Object
        SyncLock mQueue
            ' Rechecks after waking, because another reader or Clear may have emptied the queue
            ' first.
            While mQueue.Count = 0
                Threading.Monitor.Wait(mQueue)
            End While
            Return mQueue.Dequeue()
        End SyncLock
    End Function

    Public Sub Clear()
        SyncLock mQueue
            mQueue.Clear()
        End SyncLock
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            SyncLock mQueue
                Return mQueue.Count
            End SyncLock
        End Get
    End Property
End Class
