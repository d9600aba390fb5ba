''' <summary>
''' Process-wide queue. One background thread runs the callbacks one at a time, in the order they
''' were pushed.
''' </summary>
Public Class QueuedRequests

    Private Class RequestObj
        Public Name As String
        Public userData As Object
        Public callback As RequestCallBack
    End Class
    Public Delegate Sub RequestCallBack(ByVal RequestName As String, ByVal userData As Object)
    Private Shared m_instance As QueuedRequests

    Private CommandQueue As BlockingQueue
    Private m_threadQR As Threading.Thread

    Public Shared Function Instance() As QueuedRequests
        If m_instance Is Nothing Then
            m_instance = New QueuedRequests
        End If
        Return m_instance
    End Function

    ''' <summary>Pushes a request to the queue</summary>

    Public Sub PushRequest(ByVal RequestName As String, ByVal cb As RequestCallBack, ByVal userData As Object)

        Dim req As New RequestObj
        req.Name = RequestName
        req.callback = cb
        req.userData = userData
        ' Returns without waiting. The callback runs later on the background thread, not on the
        ' caller's thread.
        CommandQueue.Enqueue(req)

    End Sub
    Protected Sub New()
        m_threadQR = New Threading.Thread(AddressOf QRThread)
        ' A background thread does not keep the process alive on exit.
        m_threadQR.IsBackground = True
        ' The queue must exist before the thread starts, because the thread dequeues immediately.
        CommandQueue = New BlockingQueue
        StartBackGroundProcess()

    End Sub

    Public Sub Open()
        'Start the background thread
        StartBackGroundProcess()
    End Sub

    Public Sub Close()
        StopBackGroundProcess()

    End Sub

    Private Sub StartBackGroundProcess()
        If Not m_threadQR.IsAlive Then
            If (m_threadQR.ThreadState And Threading.ThreadState.Unstarted) = 0 Then
                m_threadQR = New Threading.Thread(AddressOf QRThread)
                m_threadQR.IsBackground = True
            End If
            m_threadQR.Start()
        End If
    End Sub

    ''' <summary>
    ''' This routine is used to stop the running thread
    ''' </summary>
    ''' <remarks>
    ''' To stop the thread, push a terminating request and
    ''' wait for 3 seconds, otherwise terminate the thread
    ''' </remarks>
    Private Sub StopBackGroundProcess()

        If m_threadQR.IsAlive Then
            ' The exit request queues behind pending ones, so those run first. A user request with
            ' this name also stops the thread.
            PushRequest("INT_EXIT_THREAD", Nothing, Nothing)
            ' 30 checks of 100 ms give about three seconds before the thread is aborted.
            Dim Max_Wait As Integer = 30
            While (Max_Wait <> 0)
                Threading.Thread.Sleep(100)
                If (m_threadQR.IsAlive = False) Then
                    Exit Sub
                Else
                    Max_Wait = Max_Wait - 1
                End If
            End While
            m_threadQR.Abort()
        End If

    End Sub

    ''' <summary>
    ''' This is the thread delegate 
    ''' </summary>
    ''' <remarks>
    ''' This is a sealed delegate used to process all requests
    ''' which are stored in the Command Queue
    ''' </remarks>
    Private Sub QRThread()

        Dim DoExit As Boolean = False
        While (True)
            Dim req As RequestObj
            ' Blocks until a request is pushed.
            req = PopRequest()
            Select Case req.Name
                Case "INT_EXIT_THREAD"
                    DoExit = True
                Case Else
                    ' Handle any callback
                    If Not IsNothing(req.callback) Then
                        req.callback.Invoke(req.Name, req.userData)
                    End If
            End Select
            If DoExit Then
                Exit While
            End If
        End While
    End Sub

    ''' <summary>Removes the first request from the queue</summary>
    ''' <returns>If the queue is empty, it will block until an object is pushed.</returns>

    Private Function PopRequest() As RequestObj

        Return CommandQueue.Dequeue()
    End Function

End Class
