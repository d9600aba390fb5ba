Imports PlayerMP400Av2
Imports Xunit

''' <summary>MP400ACommander jobs run through the SIMULATOR backend.</summary>
Public Class SimulatorCommandTests

    ' Runs one command and returns its extended status of the given code once it has completed.
    Private Shared Function Run(ByVal cmd As MP400ACommander.Commands, ByVal args As Object, ByVal code As MP400ACommander.StatusCode) As Object
        ' Each call builds and initializes its own commander on the SIMULATOR backend, so the
        ' tests share no commander.
        Dim pc As New MP400ACommander(MP400ACommander.SNMPLib.SIMULATOR)
        pc.Initialize("")
        Dim result As Object = Nothing
        Dim completed As MP400ACommander.StatusCode
        Dim done As New Threading.ManualResetEvent(False)
        pc.Command(cmd, "127.0.0.1", 161, args, Nothing,
            Sub(ms As MP400AStatus)
                ' Statuses arrive as the job runs. A status matching code keeps its extended
                ' object, and a later match replaces an earlier one.
                If ms.status_code = code Then result = ms.extStatusObj
                ' Either completion code ends the wait. The assertion after it then fails the test
                ' if the job completed with an error.
                If ms.status_code = MP400ACommander.StatusCode.sc_command_complete_no_error OrElse ms.status_code = MP400ACommander.StatusCode.sc_command_complete_with_error Then
                    completed = ms.status_code
                    done.Set()
                End If
            End Sub)
        ' Limited to 20 seconds, so a job that never completes fails the test instead of hanging
        ' it.
        Assert.True(done.WaitOne(20000))
        Assert.Equal(MP400ACommander.StatusCode.sc_command_complete_no_error, completed)
        Return result
    End Function

    <Fact>
    Public Sub CurrentStatusReadsVideoPlaying()
        ' The expected state and file name are what the simulator reports as current status.
        Dim cs As MP400ACommander.es_current_status = Run(MP400ACommander.Commands.current_status, Nothing, MP400ACommander.StatusCode.sc_current_status)
        Assert.Equal(MP400ACommander.PlayerState.PSVideoOn, cs.player_state)
        Assert.True(cs.VideoPlaying)
        Assert.Equal("HD Promo 1.wmv", cs.VideoFile)
    End Sub

    <Fact>
    Public Sub ExistingFilesReadsNamesAndSizes()
        Dim fl As MP400ACommander.es_file_list = Run(MP400ACommander.Commands.get_existing_files, New MP400ACommander.args_get_existing_files, MP400ACommander.StatusCode.sc_file_list)
        Assert.Equal({"SimulatedFile1.mpg", "SimulatedFile2.mpg", "SimulatedFile3.mpg"}, fl.FL_existing.List.Select(Function(f) f.Name))
        Assert.Equal({10000000L, 15000000L, 5000000L}, fl.FL_existing.List.Select(Function(f) f.Size))
    End Sub

    <Fact>
    Public Sub DownloadFileIsAcceptedByThePlayer()
        ' Passing the completion code itself as code makes the returned object that status's
        ' extended object, and it is discarded. What matters is Run's assertion that the job
        ' completed with no error.
        Run(MP400ACommander.Commands.download_file, New MP400ACommander.args_download_file With {.server_address = "http://127.0.0.1/clip.mpg", .filename = "clip.mpg"}, MP400ACommander.StatusCode.sc_command_complete_no_error)
    End Sub

End Class
