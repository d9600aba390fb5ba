' Copies a list of files into one existing folder on a thread-pool thread, raising progress after
' each chunk and a single result event at the end. DoCopy resets the cancel flag, queues
' CopyFilesThread and returns at once. ProgressUpdate and CopyComplete are raised on that worker
' thread, so handlers that touch UI must marshal the call themselves. Cancel sets a flag that the
' worker checks after each chunk and after each file.
Imports System.IO
Imports System.Threading

Public Class FileCopier
    Private Class ThreadParms
        Public Sources As List(Of String)
        Public DestDir As String
    End Class

    Public Delegate Sub ProgressUpdateEventHandler(ByVal filename As String, ByVal overallProgressPct As Integer, ByVal fileProgressPct As Integer)
    Public Event ProgressUpdate As ProgressUpdateEventHandler

    Public Delegate Sub CopyCompleteEventHandler(ByVal success As Boolean, ByVal errlist As List(Of String))
    Public Event CopyComplete As CopyCompleteEventHandler
    ''' <summary>
    ''' Nonzero means a cancel was requested. Cancel leaves it at -1, the Integer value of True,
    ''' while ClearCancel and DoCopy leave it at 0.
    ''' </summary>
    Private m_bCancel As Integer = 0


    Public Sub New()

    End Sub


    Public Sub DoCopy(ByVal SourceFiles As List(Of String), ByVal destFolder As String)
        Dim parms As New ThreadParms
        parms.DestDir = destFolder
        parms.Sources = SourceFiles

        ' Any Cancel made before this call is discarded here.
        m_bCancel = 0

        ThreadPool.QueueUserWorkItem(AddressOf CopyFilesThread, parms)
    End Sub

    Public Sub ClearCancel()
        Dim foo As Object = m_bCancel
        Interlocked.Exchange(foo, False)
        m_bCancel = foo
    End Sub

    Public Sub Cancel()
        Dim foo As Object = m_bCancel
        Interlocked.Exchange(foo, True)
        m_bCancel = foo
    End Sub

    Private Function IsCanceled() As Boolean
        If Thread.VolatileRead(m_bCancel) <> 0 Then Return True

        Return False
    End Function

    Private Sub CopyFilesThread(ByVal args As ThreadParms)
        Dim errlist As New List(Of String)
        Dim destdir As String = args.DestDir

        Dim ValidFiles As New List(Of String)

        Dim TotalBytesToCopy As Long = 0
        Dim TotalBytesCopied As Long = 0
        Dim fileFrac As Integer
        Dim overallFrac As Integer
        Dim cur_src_file As String
        Dim cur_dest_file As String

        ' A missing destination ends the job at once with failure and nothing copied.
        If Not Directory.Exists(destdir) Then
            errlist.Add("Destination directory does not exist: " & destdir)
            RaiseEvent CopyComplete(False, errlist)
            Exit Sub
        End If

        ' verify files and get total size to be copied
        Dim fileObj As FileInfo
        ' First pass: missing sources are recorded as errors and skipped, and the sizes of the
        ' rest sum to the total used for overall progress.
        For Each cur_src_file In args.Sources
            fileObj = New FileInfo(cur_src_file)
            If Not fileObj.Exists Then
                errlist.Add("File not found, " & cur_src_file)
                Continue For
            End If

            TotalBytesToCopy = TotalBytesToCopy + fileObj.Length

            ValidFiles.Add(cur_src_file)
        Next


        For Each cur_src_file In ValidFiles

            ' construct destination path
            ' get filename from where we are copying from
            cur_dest_file = destdir & "\" & Path.GetFileName(cur_src_file)

            ' This is the filename that will show in the progress control
            Dim copy_to_fname As String = Path.GetFileName(cur_dest_file)

            Dim bytes_copied_file As Long = 0
            Dim fsSrc As FileStream = Nothing
            Dim fsDest As FileStream = Nothing

            Try
                fsSrc = New FileStream(cur_src_file, FileMode.Open)
                fsDest = New FileStream(cur_dest_file, FileMode.Create)

                Dim fsLen As Long = fsSrc.Length

                Dim buf(10240) As Byte
                Dim readtoread As Integer

                ' An empty file skips this loop, so it raises no progress event and no division by
                ' its zero length happens.
                Do While fsSrc.Position < fsLen
                    readtoread = fsSrc.Read(buf, 0, 10240)
                    fsDest.Write(buf, 0, readtoread)

                    ' Update progress counters
                    bytes_copied_file += readtoread
                    TotalBytesCopied = TotalBytesCopied + readtoread

                    ' Percentages are computed as Double and rounded to Integer, e.g. 30720 of
                    ' 102400 bytes gives 30.
                    fileFrac = (bytes_copied_file * 100) / fsLen
                    overallFrac = (TotalBytesCopied * 100) / TotalBytesToCopy

                    RaiseEvent ProgressUpdate(copy_to_fname, overallFrac, fileFrac)

                    ' Stopping here leaves the destination file only partly written.
                    If IsCanceled() Then Exit Do
                Loop

                fsDest.Flush()
                fsDest.Close()
                fsSrc.Close()


            Catch e As Exception
                errlist.Add("Failed to copy, " & cur_src_file & " to " & cur_dest_file)
                ' A failed file is recorded and the loop moves on, while Finally still closes both
                ' streams.
                Continue For
            Finally
                If fsDest IsNot Nothing Then fsDest.Close()
                If fsSrc IsNot Nothing Then fsSrc.Close()
            End Try

            If (IsCanceled()) Then
                errlist.Add("Copying operation canceled")
                Exit For
            End If
        Next

        ' Any recorded error, including a missing source or a cancel, makes the whole result False
        ' even when other files were copied.
        If errlist.Count Then
            RaiseEvent CopyComplete(False, errlist)
        Else
            RaiseEvent CopyComplete(True, errlist)
        End If

    End Sub
End Class
