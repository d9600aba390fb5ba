' Drives networked media players over SNMP for a caller. Each public Command call becomes a
' RequestObj, which is checked against the requests already running for the same IP and port and
' is then discarded, queued or handed to a thread-pool handler named cb_<command>. Handlers reach
' the player through the ISNMPCommander chosen at construction, report progress through the
' caller's StatusCallBack, and finish through a completion helper. That helper also removes the
' request and starts the next queued command for that player. Four lists guarded by objLock hold
' the shared state (active, hard-canceled, soft-canceled and queued requests), and Initialize must
' run before Command accepts work.
Imports CCMServerLib
Imports NetToolWorks.Snmp
Imports ICSharpCode.SharpZipLib.Tar
Imports System.IO
Imports System.Net
Imports ICSharpCode.SharpZipLib
Imports System.Threading


''' <summary>
''' Keeps no per-player state outside the request lists, so one instance serves many players at
''' once. Each IP and port pair has at most one running command, because Command adds to
''' m_ActiveRequests only after CheckBusy finds no match while objLock is held.
''' </summary>
Public Class MP400ACommander

    ''' <summary>
    ''' Set by Initialize and never cleared. While it is False, Command completes every dispatched
    ''' request with an error. SetSNMPLib also reads it to decide whether a replacement SNMP
    ''' commander needs the MIB directory loaded.
    ''' </summary>
    Private m_bInitialized As Boolean = False
    ''' <summary>
    ''' Kept so that SetSNMPLib can load the same MIB directory into a newly created SNMP commander.
    ''' It stays Nothing until Initialize runs.
    ''' </summary>
    Private m_MIBDirectory As String = Nothing

    ''' <summary>
    ''' Commands are dispatched by name as text. The Integer overloads turn a member into its name
    ''' with Enum.GetName, and the private Command compares that string branch by branch. A new
    ''' command therefore needs both a member here and a matching branch in the dispatch chain;
    ''' without the branch the request ends with the 'non-existent command' error.
    ''' </summary>
    Public Enum Commands
        download_file
        download_media_pl
        download_browser_pl
        download_file_list
        run_download
        delete_file
        delete_file_list
        get_existing_files
        start_playlist
        stop_all_play
        run_snmp_set_command
        run_snmp_get_command
        run_snmp_walk_command
        download_browser_file_list
        current_status
        transfer_logs
        download_playlists
        quick_transfer_logs
        smart_check_current_status
        cleanup_disk_and_download
        format_media
        firmware_upgrade
        load_xapp
        set_resolution
        apply_network_settings
        test_download_and_play_video
        run_script
        ' Names the QuickSignPro dialogs write for commands this commander never runs.
        DeleteFile
        get_id
        poll_extract_file
        poll_get_file
        poll_player
    End Enum

    ''' <summary>
    ''' Loads the MIB definitions into the current SNMP commander, records the directory for later
    ''' library switches and marks the commander ready. It returns True on every path that reaches
    ''' the end, so a caller cannot learn of a problem from the return value.
    ''' </summary>
    Public Function Initialize(ByVal dir As String) As Boolean
        m_SNMP.LoadMIBDirectory(dir)
        m_MIBDirectory = dir
        m_bInitialized = True
        Return True
    End Function

    ''' <summary>
    ''' Returns the live commander field itself, so outside code can issue its own SNMP requests. A
    ''' reference taken before SetSNMPLib swaps libraries still points at the old commander.
    ''' </summary>
    Public ReadOnly Property SNMP As ISNMPCommander
        Get
            Return m_SNMP
        End Get
    End Property

    ''' <summary>
    ''' Maps the integers accepted by args_set_resolution.resolution to display labels. The
    ''' constructor fills it once with keys 0 to 68, and the dictionary object itself is returned,
    ''' so a caller that changes it changes what every later reader sees.
    ''' </summary>
    Public ReadOnly Property ResolutionToString As Dictionary(Of Integer, String)
        Get
            Return mResolutionToString
        End Get
    End Property

    ''' <summary>
    ''' Selects which ISNMPCommander implementation the constructor and SetSNMPLib create. NTW is
    ''' the constructor's default and also its choice for a value that matches no Case.
    ''' </summary>
    Public Enum SNMPLib
        NTW
        SIMULATOR
        STANDARD
    End Enum


    ''' <summary>
    ''' Values start at 1 and reach 30 with sc_script_exit_result. The aliases reuse those values,
    ''' and Enum.GetName does not promise which of several equal members it returns, so
    ''' StatusCodeToString on an aliased value may give either name. The second group restarts at
    ''' 100, which leaves 31 to 99 free for new sc_ codes added after the first group.
    ''' </summary>
    Public Enum StatusCode
        sc_file_list = 1
        sc_space_available
        sc_media_pl_download_started
        sc_media_pl_downloaded
        sc_media_pl_download_error
        sc_browser_pl_download_started
        sc_browser_pl_downloaded
        sc_browser_pl_download_error
        sc_command_complete_with_error
        sc_command_complete_no_error
        sc_file_download_started
        sc_file_downloaded
        sc_file_download_error
        sc_command_error
        sc_download_started
        sc_snmp_get_result
        sc_snmp_walk_result
        sc_current_status
        sc_deleted_files
        sc_transfer_logs
        sc_test
        sc_command_initiated
        sc_smart_check_current_status
        sc_format_media_progress
        sc_firmware_progress
        sc_xapp_progress
        sc_file_progress
        sc_file_deleted
        sc_script_message
        sc_script_exit_result
        ' The names the QuickSignPro dialogs write for the codes above.
        poll_started = sc_command_initiated
        delete_failed = sc_command_complete_with_error
        completed_error = sc_command_complete_with_error
        http_get_failed = sc_command_complete_no_error
        cancelled = sc_command_error
        run_snmp_get_command_command_complete = sc_snmp_get_result
        success_with_values = sc_snmp_get_result
        ' Codes of other commands that this commander never sends.
        download_to_cf_started = 100
        http_get_extract_file_present
        http_get_downloading
        download_to_cf_downloading
        extract_to_mem_card_commanded
        display_started
        download_to_cf_failed
        extract_to_mem_card_failed
        get_id_command_failed
        get_id_command_process_command_failed
        run_snmp_get_command_command_failed
        checkDestinationFailed
        ping_start_failed
        run_snmp_get_command_process_command_failed
        run_snmp_set_command_command_complete
        run_snmp_set_command_command_failed
        run_snmp_set_command_process_command_failed
        imageGalleryCreated
        imageGalleryCreateInProgress
    End Enum

    ''' <summary>
    ''' Set by the status handlers: PSVideoOn when either layer reports playing, PSVideoOff
    ''' otherwise, and PSNoComm when the player did not answer. No code in this class sets
    ''' item_missing or PSUnknown.
    ''' </summary>
    Public Enum PlayerState
        item_missing = 1
        PSUnknown = 2
        PSNoComm = 3
        PSVideoOn = 4
        PSVideoOff = 5
    End Enum

    ''' <summary>
    ''' Arguments for run_download. FL_download and FL_delete must both be set, because
    ''' cb_run_download reads them before any other check. The two playlist file names are joined to
    ''' playlist_server_address with '/', and the four playlist flags decide which playlists are
    ''' fetched and which layers end up playing.
    ''' </summary>
    Public Class args_run_download
        Public file_server_address As String
        Public playlist_server_address As String
        Public FL_download As SmartFileList
        Public FL_delete As SmartFileList
        Public bSmartDelete As Boolean = False
        Public bEnableBrowserPL As Boolean = False
        Public bEnableMediaPL As Boolean = False
        Public bDownloadMediaPL As Boolean = False
        Public bDownloadBrowserPL As Boolean = False
        Public media_pl_filename As String
        Public browser_pl_filename As String
        Public bIncludePathforDownload As Boolean = False
    End Class

    ''' <summary>
    ''' Arguments for run_snmp_set_command. value goes unchanged to SNMPSet together with valueType.
    ''' After a successful set, doConfigSave adds a configuration save and doReboot adds a reboot,
    ''' in that order.
    ''' </summary>
    Public Class args_run_snmp_set_command
        Public snmp_command As String
        Public valueType As ISNMPCommander.Type
        Public value As Object
        Public doConfigSave As Boolean = False
        Public doReboot As Boolean = False
    End Class

    ''' <summary>
    ''' Base OID for run_snmp_walk_command. Each line of the walk result becomes its own
    ''' sc_snmp_walk_result callback.
    ''' </summary>
    Public Class args_run_snmp_walk_command
        Public snmp_oid_base As String
    End Class

    ''' <summary>
    ''' One queued or running command: the target player, its arguments, the caller's userData
    ''' (echoed in every status) and the callback. The request lists compare instances by reference,
    ''' so the same object moves unchanged from the queue to the active list.
    ''' </summary>
    Private Class RequestObj
        Public cmd_name As String
        Public ip As String
        Public port As Integer
        Public commandArgs As Object
        Public userData As Object
        Public CB As StatusCallBack
    End Class

    ''' <summary>
    ''' One entry parsed from the currentItemBeingPlayed reply by ParseCurrentItemString. If the
    ''' entry cannot be parsed, StateCode keeps its default 0, and the status handlers read
    ''' StateCode without checking Valid.
    ''' </summary>
    Private Class CurrentItemData
        Public Valid As Boolean
        Public PlayListFileName As String
        Public PlayListName As String
        Public State As String
        Public ItemName As String
        Public StateCode As Integer
    End Class

    ''' <summary>
    ''' Outcome of CreateAndCopyPlayList. When gotError is True, the caller passes the message
    ''' straight to the error completion.
    ''' </summary>
    Private Class ResultObj
        Public gotError As Boolean
        Public errorMessage As String
        Public Sub New(gotErr As Boolean, errMsg As String)
            gotError = gotErr
            errorMessage = errMsg
        End Sub
    End Class

    ''' <summary>
    ''' Arguments for download_file. With waitForTransfer set, the handler polls the transfer status
    ''' before completing; otherwise it completes as soon as the player accepts the request.
    ''' </summary>
    Public Class args_download_file
        Public server_address As String
        Public filename As String
        Public filesize As Long
        Public waitForTransfer As Boolean = False
    End Class

    ''' <summary>
    ''' Arguments for quick_transfer_logs. The player is sent ftp_address/PlayerID, the handler
    ''' waits for the archive in ftp_local_path\PlayerID, and the archive is then copied under
    ''' log_repository\PlayerID.
    ''' </summary>
    Public Class args_quick_transfer_logs
        Public PlayerID As String
        Public ftp_address As String
        Public ftp_local_path As String
        Public username As String
        Public password As String
        Public log_repository As String
    End Class

    ''' <summary>
    ''' Arguments for transfer_logs. The paths are built as in the quick variant, and PlayerID and
    ''' PlayerName are also passed to the log parser for each extracted file.
    ''' </summary>
    Public Class args_transfer_logs
        Public PlayerID As String
        Public PlayerName As String
        Public ftp_address As String
        Public ftp_local_path As String
        Public username As String
        Public password As String
    End Class

    ''' <summary>
    ''' useWalk defaults to True. Passing Nothing as the arguments, however, makes
    ''' cb_get_existing_files use the index-by-index listing instead of the walk.
    ''' </summary>
    Public Class args_get_existing_files
        Public useWalk As Boolean = True
    End Class

    ''' <summary>
    ''' Arguments for download_playlists. media_pl and browser_pl supply the text written to the
    ''' server, and each is read only when its enable flag is set.
    ''' </summary>
    Public Class args_download_playlists
        Public useCCMServer As Boolean = False
        Public server_address As String = ""
        Public server_local_directory As String = ""
        Public bEnableBrowserPL As Boolean = False
        Public bEnableMediaPL As Boolean = False
        Public media_pl As MP400AMediaPL
        Public browser_pl As MP400ABrowserPL
    End Class

    Public Class args_download_media_pl
        Public server_address As String
        Public media_pl_filename As String
        Public waitForTransfer As Boolean = False
    End Class

    Public Class args_download_browser_pl
        Public server_address As String
        Public browser_pl_filename As String
        Public waitForTransfer As Boolean = False
    End Class

    Public Class args_download_file_list
        Public server_address As String
        Public FL_download As SmartFileList
        Public bIncludePathforDownload As Boolean = False
    End Class

    ''' <summary>
    ''' individualStatus chooses between one sc_file_deleted per file and a single sc_deleted_files
    ''' summary at the end.
    ''' </summary>
    Public Class args_delete_file_list
        Public FL_delete As SmartFileList
        Public individualStatus As Boolean = False
        Public verifyDelete As Boolean = False
    End Class

    Public Class args_delete_file
        Public filename As String
        Public verifyDelete As Boolean = False
    End Class

    ''' <summary>
    ''' Either flag may be set, or both. With both set, the media layer is started first and the
    ''' browser layer second.
    ''' </summary>
    Public Class args_start_playlist
        Public startMediaPL As Boolean
        Public startBrowserPL As Boolean
    End Class

    Public Class args_run_snmp_get_command
        Public snmp_command As String
    End Class

    Public Class args_download_browser_file_list
        Public server_address As String
        Public FL_browser As SmartFileList
        Public bIncludePathforDownload As Boolean = False
    End Class

    ''' <summary>
    ''' waitSeconds is the pause between the first and second poll, used when the first poll shows
    ''' nothing playing or fails. The default 30 becomes a 30,000 ms sleep.
    ''' </summary>
    Public Class args_smart_check_current_status
        Public waitSeconds As Integer = 30
    End Class


    ''' <summary>
    ''' Arguments for cleanup_disk_and_download. Both limits are multiplied by 1000 before being
    ''' compared with the player's freeSpace reply. MinimumFreeMB decides whether cleanup runs, and
    ''' AbsoluteMinimumFreeMB decides whether the download may still go ahead after cleanup.
    ''' </summary>
    Public Class args_cleanup_disk_and_download
        Public server_address As String
        Public FL_download As SmartFileList
        Public FL_delete As SmartFileList
        Public MinimumFreeMB As Long = 500
        Public AbsoluteMinimumFreeMB As Long = 100
        Public bIncludePathforDownload As Boolean = False
    End Class


    ''' <summary>
    ''' mediaType is written as an integer to FormatMedia. bWaitForCompletion adds polling and a
    ''' reboot, and bReportProgress controls whether in-progress polls produce
    ''' sc_format_media_progress callbacks.
    ''' </summary>
    Public Class args_format_media
        Public mediaType As Integer = 0
        Public bWaitForCompletion As Boolean = True
        Public bReportProgress As Boolean = True
    End Class

    ''' <summary>
    ''' Either URL may be empty, and an empty URL skips its stage. When both are empty, the command
    ''' completes successfully without contacting the player.
    ''' </summary>
    Public Class args_firmware_upgrade
        Public firmware_url As String = ""
        Public software_url As String = ""
    End Class

    ''' <summary>
    ''' xapp_passcode and xapp_url are joined into one semicolon-separated command string. With
    ''' bReboot False, the command ends as soon as the load succeeds.
    ''' </summary>
    Public Class args_load_xapp
        Public xapp_url As String = ""
        Public xapp_passcode As String = ""
        Public bReboot As Boolean = True
    End Class

    ''' <summary>
    ''' resolution is one of the keys in ResolutionToString. The handler always saves the
    ''' configuration and reboots only when bReboot is set.
    ''' </summary>
    Public Class args_set_resolution
        Public resolution As Integer
        Public bReboot As Boolean = True
    End Class

    ''' <summary>
    ''' commitOpts values other than 0, 1 and 2 are sent to netCommit as 0. doReboot adds a reboot
    ''' about five seconds after the commit.
    ''' </summary>
    Public Class args_apply_network_settings
        Public enableDHCP As Boolean
        Public IPAddress As String
        Public SubnetAddress As String
        Public GateWayAddress As String
        Public PrimaryDNS As String
        Public SecondaryDNS As String
        Public commitOpts As Integer = 0
        Public doReboot As Boolean = True
    End Class

    ''' <summary>
    ''' loopVideo appends '?loop=0' to the play target. filename is used both in the download path
    ''' and as the name of the video played on the player.
    ''' </summary>
    Public Class args_test_download_and_play_video
        Public server_address As String
        Public filename As String
        Public loopVideo As Boolean = True
    End Class

    ''' <summary>
    ''' Already parsed commands. The handler runs them in list order and jumps by index when a
    ''' command names a label.
    ''' </summary>
    Public Class args_run_script
        Public script_commands As List(Of TScriptParser.TScriptCommand)
    End Class


    ''' <summary>
    ''' Payload of sc_file_list. The list is the one filled by GetFilesOnPlayer or
    ''' GetFilesOnPlayerNoWalk for this request.
    ''' </summary>
    Public Class es_file_list
        Public FL_existing As SmartFileList
        Public Sub New(FL_existing As SmartFileList)
            Me.FL_existing = FL_existing
        End Sub
    End Class

    Public Class es_media_pl_download_started
        Public filename As String
        Public Sub New(filename As String)
            Me.filename = filename
        End Sub
    End Class

    Public Class es_media_pl_download_error
        Public filename As String
        Public errorMsg As String
        Public Sub New(filename As String, errorMsg As String)
            Me.filename = filename
            Me.errorMsg = errorMsg
        End Sub
    End Class

    ''' <summary>
    ''' mpl is Nothing when cb_run_download sends this. When cb_download_playlists sends it, mpl is
    ''' the playlist object whose text produced the file.
    ''' </summary>
    Public Class es_media_pl_downloaded
        Public filename As String
        Public mpl As MP400AMediaPL
        Public Sub New(filename As String, mpl As MP400AMediaPL)
            Me.filename = filename
            Me.mpl = mpl
        End Sub
    End Class

    Public Class es_browser_pl_download_started
        Public filename As String
        Public Sub New(filename As String)
            Me.filename = filename
        End Sub
    End Class

    Public Class es_browser_pl_download_error
        Public filename As String
        Public errorMsg As String
        Public Sub New(filename As String, errorMsg As String)
            Me.filename = filename
            Me.errorMsg = errorMsg
        End Sub
    End Class

    Public Class es_browser_pl_downloaded
        Public filename As String
        Public bpl As MP400ABrowserPL
        Public Sub New(filename As String, bpl As MP400ABrowserPL)
            Me.filename = filename
            Me.bpl = bpl
        End Sub
    End Class

    ''' <summary>
    ''' The constructor takes fullname, then filename, then size, so the first two are in the
    ''' reverse of the field order. bytesUploaded carries the SmartFileItem size rather than a count
    ''' measured during the transfer, and the test video command passes 0.
    ''' </summary>
    Public Class es_file_downloaded
        Public filename As String
        Public fullname As String
        Public bytesUploaded As Long
        Public Sub New(fullname As String, filename As String, bytesUploaded As Long)
            Me.fullname = fullname
            Me.filename = filename
            Me.bytesUploaded = bytesUploaded
        End Sub
    End Class

    Public Class es_file_deleted
        Public filename As String
        Public Sub New(fname As String)
            filename = fname
        End Sub
    End Class

    ''' <summary>
    ''' The constructor takes fullname before filename. Handlers pass a SmartFileItem's FullName and
    ''' Name, while the test video command passes the same file name twice.
    ''' </summary>
    Public Class es_download_started
        Public filename As String
        Public fullname As String
        Public Sub New(fullname As String, filename As String)
            Me.fullname = fullname
            Me.filename = filename
        End Sub
    End Class

    Public Class es_file_download_error
        Public filename As String
        Public fullname As String
        Public message As String
        Public Sub New(fullname As String, filename As String, message As String)
            Me.fullname = fullname
            Me.filename = filename
            Me.message = message
        End Sub
    End Class

    ''' <summary>
    ''' Carried by sc_command_error for problems that do not end the command. The two-argument
    ''' constructor sets extended_message to an empty string rather than Nothing.
    ''' </summary>
    Public Class es_command_error
        Public command_name As String
        Public message As String
        Public extended_message As String
        Public Sub New(command_name As String, message As String, extMessage As String)
            Me.command_name = command_name
            Me.message = message
            Me.extended_message = extMessage
        End Sub
        Public Sub New(command_name As String, message As String)
            Me.command_name = command_name
            Me.message = message
            Me.extended_message = ""
        End Sub
    End Class

    Public Class es_snmp_get_result
        Public snmpResult As Object
        Public Sub New(snmpResult As Object)
            Me.snmpResult = snmpResult
        End Sub
    End Class

    Public Class es_snmp_walk_result
        Public snmpResult As Object
        Public Sub New(snmpResult As Object)
            Me.snmpResult = snmpResult
        End Sub
    End Class

    ''' <summary>
    ''' The defaults describe a player with nothing playing, so a status built after a failed poll
    ''' only needs player_state set.
    ''' </summary>
    Public Class es_current_status
        Public player_state As PlayerState
        Public BrowserPlaying As Boolean = False
        Public BrowserURL As String = ""
        Public VideoPlaying As Boolean = False
        Public VideoFile As String = ""
        Public Sub New()
        End Sub
        Public Sub New(PS As PlayerState, VideoPlaying As Boolean, VideoFile As String, BrowserPlaying As Boolean, BrowserURL As String)

            player_state = PS
            Me.BrowserPlaying = BrowserPlaying
            Me.BrowserURL = BrowserURL
            Me.VideoPlaying = VideoPlaying
            Me.VideoFile = VideoFile
        End Sub
    End Class

    Public Class es_deleted_files
        Public FL_deleted As SmartFileList
        Public Sub New(FL_deleted As SmartFileList)
            Me.FL_deleted = FL_deleted
        End Sub
    End Class

    Public Class es_transfer_logs
        Public DTLogs As DTPlayerLog
        Public Sub New(dt As DTPlayerLog)
            DTLogs = dt

        End Sub
    End Class

    ''' <summary>
    ''' Payload of the sc_test diagnostic messages. Command and RemoveActiveRequest send these with
    ''' the request-list counts after every change to the lists.
    ''' </summary>
    Public Class es_test
        Public message As String
        Public Sub New(msg As String)
            message = msg
        End Sub
    End Class

    ''' <summary>
    ''' Filled by cb_smart_check_current_status. That handler also takes the video file from the
    ''' first entry when only the first entry reports a video file playing.
    ''' </summary>
    Public Class es_smart_check_current_status
        Public player_state As PlayerState
        Public BrowserPlaying As Boolean = False
        Public BrowserURL As String = ""
        Public VideoPlaying As Boolean = False
        Public VideoFile As String = ""
        Public Sub New()
        End Sub
        Public Sub New(PS As PlayerState, VideoPlaying As Boolean, VideoFile As String, BrowserPlaying As Boolean, BrowserURL As String)

            player_state = PS
            Me.BrowserPlaying = BrowserPlaying
            Me.BrowserURL = BrowserURL
            Me.VideoPlaying = VideoPlaying
            Me.VideoFile = VideoFile
        End Sub
    End Class


    ''' <summary>
    ''' While formatting, percent comes from the player's progress characters. Once the handler has
    ''' issued the reboot, percent is 100 and bRebooting is True.
    ''' </summary>
    Public Class es_format_media_progress
        Public bFormatInProgress As Boolean = False
        Public percent As Integer = 0
        Public bRebooting As Boolean = False
        Public Sub New(inProgress As Boolean, pct As Integer, rebooting As Boolean)
            bFormatInProgress = inProgress
            percent = pct
            bRebooting = rebooting
        End Sub
    End Class

    ''' <summary>
    ''' cb_firmware_upgrade reuses one instance for both stages. Flags set during the firmware stage
    ''' therefore stay True in the software-stage callbacks.
    ''' </summary>
    Public Class es_firmware_progress
        Public bFirmwareComplete As Boolean = False
        Public bFirmwareInProgress As Boolean = False
        Public bSoftwareComplete As Boolean = False
        Public bSoftwareInProgress As Boolean = False
        Public bRebooting As Boolean = False
        Public Sub New(FirmwareComplete As Boolean, FirmwareInProgress As Boolean, SoftwareComplete As Boolean, SoftwareInProgress As Boolean, rebooting As Boolean)
            bFirmwareComplete = FirmwareComplete
            bFirmwareInProgress = FirmwareInProgress
            bSoftwareComplete = SoftwareComplete
            bSoftwareInProgress = SoftwareInProgress
            bRebooting = rebooting
        End Sub
    End Class

    ''' <summary>
    ''' Sent in three shapes: in progress after the load command, complete without reboot, and
    ''' complete with reboot when bReboot is set.
    ''' </summary>
    Public Class es_xapp_progress
        Public bInProgress As Boolean = False
        Public bComplete As Boolean = False
        Public bRebooting As Boolean = False
        Public Sub New(InProgress As Boolean, Complete As Boolean, rebooting As Boolean)
            bInProgress = InProgress
            bComplete = Complete
            bRebooting = rebooting
        End Sub
    End Class

    Public Class es_script_message
        Public message As String
        Public Sub New(message As String)
            Me.message = message
        End Sub
    End Class

    ''' <summary>
    ''' success is False both for EXIT_SCRIPT_FAIL and for scripts that stop early or are canceled.
    ''' The command itself still completes without error, except on cancel.
    ''' </summary>
    Public Class es_script_result
        Public success As Boolean
        Public message As String
        Public Sub New(success As Boolean, message As String)
            Me.success = success
            Me.message = message
        End Sub
    End Class

    ''' <summary>
    ''' Called synchronously on whichever thread raises the status. The initiated and discard
    ''' callbacks run on the thread calling Command, and progress and completion callbacks run on
    ''' the thread-pool worker. Implementations must therefore tolerate calls arriving from several
    ''' threads.
    ''' </summary>
    Public Delegate Sub StatusCallBack(ByVal ms As MP400AStatus)

    Private m_bCancel As Integer = 0
    ''' <summary>
    ''' Requests currently running. CheckBusy scans it for the target IP and port, and
    ''' RemoveActiveRequest takes an entry out when its handler completes.
    ''' </summary>
    Private m_ActiveRequests As List(Of RequestObj)
    ''' <summary>
    ''' Hard-cancel marks. An entry here is also in m_ActiveRequests, because CancelCommand and
    ''' CancelAll add only from that list and RemoveActiveRequest removes both together. Handlers
    ''' and wait loops poll it through TestCanceled.
    ''' </summary>
    Private m_CanceledRequests As List(Of RequestObj)
    ''' <summary>
    ''' Soft-cancel marks added by CancelAfterDownloadComplete. They are checked only before a new
    ''' file starts, so a transfer already running is allowed to finish.
    ''' </summary>
    Private m_SoftCanceledRequests As List(Of RequestObj)
    ''' <summary>
    ''' Commands that arrived while their player was busy with DiscardIfBusy False, kept in arrival
    ''' order. RemoveActiveRequest restarts the first one whose IP and port match the finished
    ''' request.
    ''' </summary>
    Private m_PlayerQueuedCommands As List(Of RequestObj)
    ''' <summary>
    ''' The handlers reach the player through this commander. SetSNMPLib may replace it when no
    ''' requests are active, queued or hard-canceled.
    ''' </summary>
    Private m_SNMP As ISNMPCommander
    Private m_bUseNetToolWorksLib As Boolean = True

    ''' <summary>
    ''' Guards the contents of the four request lists. Each list read or change in this class runs
    ''' inside SyncLock objLock, and CheckBusy relies on its caller already holding the lock.
    ''' </summary>
    Private objLock As New Object
    Private counterLock As New Object

    ''' <summary>
    ''' Advanced only through Interlocked.Increment in GenerateTemporaryID, so concurrent playlist
    ''' downloads each get their own counter value.
    ''' </summary>
    Private m_Counter As Integer = 0

    ''which snmp library is being used for all communication with players
    Private m_snmpLibrary As SNMPLib

    Private mResolutionToString As Dictionary(Of Integer, String)

    ''' <summary>
    ''' Marks every running request as hard-canceled and drops every queued one. Dropped requests
    ''' get no callback at all. Running handlers see the mark at their next TestCanceled check and
    ''' then complete themselves.
    ''' </summary>
    Public Sub CancelAll()
        SyncLock objLock
            For Each ro As RequestObj In m_ActiveRequests
                If Not m_CanceledRequests.Contains(ro) Then
                    m_CanceledRequests.Add(ro)
                End If
            Next
            m_PlayerQueuedCommands.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Overload for typed commands. The enum member is turned into its name, which is the form the
    ''' dispatcher compares against.
    ''' </summary>
    Public Sub Command(ByVal commandID As Commands, ByVal Ip As String, ByVal Port As Integer, ByVal args As Object, ByVal userData As Object, ByVal CB As StatusCallBack, Optional ByVal DiscardIfBusy As Boolean = True)
        Command([Enum].GetName(GetType(Commands), commandID), Ip, Port, args, userData, CB, DiscardIfBusy)
    End Sub

    ''' <summary>
    ''' The port arrives as text. Convert.ToInt32 returns 0 for Nothing, which the Integer overload
    ''' turns into 161, and it throws for text that is not a number.
    ''' </summary>
    Public Sub Command(ByVal commandID As Commands, ByVal Ip As String, ByVal Port As String, ByVal args As Object, ByVal userData As Object, ByVal CB As StatusCallBack, Optional ByVal DiscardIfBusy As Boolean = True)
        Command([Enum].GetName(GetType(Commands), commandID), Ip, Convert.ToInt32(Port), args, userData, CB, DiscardIfBusy)
    End Sub


    ''' <summary>
    ''' String command name with a text port. Unknown names are not rejected here; they are admitted
    ''' like any other request and then end with the 'non-existent command' error.
    ''' </summary>
    Public Sub Command(ByVal command_name As String, ByVal Ip As String, ByVal Port As String, ByVal args As Object, ByVal userData As Object, ByVal CB As StatusCallBack, Optional ByVal DiscardIfBusy As Boolean = True)
        Command(command_name, Ip, Convert.ToInt32(Port), args, userData, CB, DiscardIfBusy)
    End Sub

    ''' <summary>
    ''' Port 0 stands for the standard SNMP port 161. The public overloads default DiscardIfBusy to
    ''' True, so a second command for a busy player is rejected rather than queued unless the caller
    ''' asks otherwise.
    ''' </summary>
    Public Sub Command(ByVal command_name As String, ByVal Ip As String, ByVal Port As Integer, ByVal args As Object, ByVal userData As Object, ByVal CB As StatusCallBack, Optional ByVal DiscardIfBusy As Boolean = True)
        If Port = 0 Then
            Port = 161
        End If
        Dim ro As New RequestObj
        ro.cmd_name = command_name
        ro.ip = Ip
        ro.port = Port
        ro.commandArgs = args
        ro.userData = userData
        ro.CB = CB
        Command(ro, DiscardIfBusy)
    End Sub

    ''' <summary>
    ''' Admission and dispatch. While objLock is held, the request is discarded, queued or made
    ''' active; the callbacks then run outside the lock. Only an active request is dispatched, onto
    ''' the thread pool, so Command returns before the work is done. RemoveActiveRequest relies on
    ''' the private default DiscardIfBusy False when it restarts a queued command.
    ''' </summary>
    Private Sub Command(ByVal callerRo As RequestObj, Optional ByVal DiscardIfBusy As Boolean = False)
        With callerRo
            Dim cmd_name As String = .cmd_name
            Dim ip As String = .ip
            Dim port As Integer = .port

            Dim bPreExecutionDiscard As Boolean = False
            Dim bPreExecuteCommand As Boolean = False
            Dim cntActive As Integer
            Dim cntCancel As Integer
            Dim cntQueued As Integer
            Dim cntSoftCancel As Integer

            Dim status As String = ""

            ' The busy check and the add must happen in one lock hold. Split apart, two callers
            ' could both see the player idle and both become active.
            SyncLock objLock
                If CheckBusy(ip, port) Then
                    '' Already a command running for this player
                    If DiscardIfBusy Then
                        bPreExecutionDiscard = True
                    Else
                        '' Add this command to the queue
                        m_PlayerQueuedCommands.Add(callerRo)
                        bPreExecuteCommand = True
                        status = "queued command "
                    End If
                Else
                    '' Proceed to execute the command
                    m_ActiveRequests.Add(callerRo)
                    status = "added active request "
                End If
                ' The counts are copied inside the lock so the sc_test text reflects one
                ' consistent moment, even though the callback itself runs unlocked.
                cntActive = m_ActiveRequests.Count
                cntCancel = m_CanceledRequests.Count
                cntQueued = m_PlayerQueuedCommands.Count
                cntSoftCancel = m_SoftCanceledRequests.Count
                status += "(active:" & CStr(cntActive) & " cancel:" & CStr(cntCancel) & " queued:" & CStr(cntQueued) & " soft: " & CStr(cntSoftCancel) & ")"
            End SyncLock
            ' Every call, including discarded and queued ones, first produces this diagnostic
            ' sc_test callback.
            DoStatusCallBack(callerRo, StatusCode.sc_test, New es_test(status))
            ' A queued request gets no initiated callback yet. It receives one when
            ' RemoveActiveRequest passes it back through Command.
            If bPreExecuteCommand Then
                '' The queued command runs when the active one completes
            ElseIf bPreExecutionDiscard Then
                ' A discarded request still gets an initiated callback and a complete-with-error
                ' callback, so the caller sees a finished command. RemoveActiveRequest is not
                ' called, because the request never joined the active list.
                DoCommandInitiatedCallBack(callerRo)
                Dim msg As String = "command discarded, ip and port already active."
                Dim ms As New MP400AStatus(callerRo.cmd_name, StatusCode.sc_command_complete_with_error, msg, Nothing, callerRo.userData)
                If Not IsNothing(callerRo.CB) Then
                    callerRo.CB(ms)
                End If
            Else
                ' This check comes after the request was made active. The error completion
                ' therefore removes it again and may start a queued command for the same player,
                ' which fails the same way.
                If Not m_bInitialized Then
                    DoCommandCompleteErrorCallBack(callerRo, "commander not initialized")
                    Exit Sub
                End If
                ' Initiated is reported on the calling thread before the handler is queued, so it
                ' precedes all of the handler's own callbacks.
                DoCommandInitiatedCallBack(callerRo)
                ' Each branch only queues the handler. An exception thrown inside a handler
                ' happens on a pool thread and does not reach the caller of Command.
                If cmd_name = [Enum].GetName(GetType(Commands), Commands.download_file) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_download_file, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.download_media_pl) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_download_media_pl, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.download_browser_pl) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_download_browser_pl, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.download_file_list) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_download_file_list, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.run_download) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_run_download, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.delete_file) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_delete_file, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.delete_file_list) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_delete_file_list, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.get_existing_files) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_get_existing_files, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.start_playlist) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_start_playlist, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.stop_all_play) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_stop_all_play, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.run_snmp_set_command) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_run_snmp_set_command, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.run_snmp_get_command) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_run_snmp_get_command, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.run_snmp_walk_command) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_run_snmp_walk_command, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.download_browser_file_list) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_download_browser_file_list, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.current_status) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_current_status, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.transfer_logs) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_transfer_logs, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.download_playlists) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_download_playlists, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.quick_transfer_logs) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_quick_transfer_logs, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.smart_check_current_status) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_smart_check_current_status, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.cleanup_disk_and_download) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_cleanup_disk_and_download, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.format_media) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_format_media, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.firmware_upgrade) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_firmware_upgrade, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.load_xapp) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_load_xapp, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.set_resolution) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_set_resolution, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.apply_network_settings) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_apply_network_settings, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.test_download_and_play_video) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_test_download_and_play_video, callerRo)
                ElseIf cmd_name = [Enum].GetName(GetType(Commands), Commands.run_script) Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf cb_run_script, callerRo)
                Else
                    ' Reached for names with no branch above, including the Commands members that
                    ' have no handler. The completion removes the request and frees the player.
                    DoCommandCompleteErrorCallBack(callerRo, "non-existent command")
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Asks the player to fetch a video file by writing server_address to storeVideoFile. With
    ''' waitForTransfer, the outcome comes from WaitTransfer; otherwise success only means the
    ''' player accepted the set.
    ''' </summary>
    Private Sub cb_download_file(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_download_file = CType(callerRo.commandArgs, args_download_file)
        With m_SNMP
            Dim res As SNMPResult = .SNMPSet("enterprises.technovare.tnet300.media.storeVideoFile.0", callerRo.ip, callerRo.port, "public", args.server_address, ISNMPCommander.Type.StringValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set storeVideoFile")
                Exit Sub
            End If
            If args.waitForTransfer Then
                Dim err As String = ""
                If WaitTransfer(callerRo, err) Then
                    DoCommandCompleteSuccessCallBack(callerRo)
                Else
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                End If
            Else
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub


    ''' <summary>
    ''' Polls transferControl after each sleep (15 s, or 5 s in FastMode) and returns True only
    ''' after reading 1. maxcount allows three polls without progress and each 255 reading resets
    ''' it, so a transfer in progress is waited on for as long as it lasts. For example, three
    ''' readings of 0 end after about 45 s with err 'download never started'. err keeps the last
    ''' problem seen.
    ''' </summary>
    Private Function WaitTransfer(ByVal ro As RequestObj, ByRef err As String, Optional FastMode As Boolean = False) As Boolean
        Dim sError As Boolean = False
        Dim maxcount As Integer
        With m_SNMP
            maxcount = 3
            Dim bSuccessfulDownload As Boolean = False

            ' Counts consecutive failed GETs. Any successful GET resets it, and the third failure
            ' in a row sets the communication error.
            Dim getErrorCount As Integer = 3

            Do
                ' The sleep comes first, so the player has time to start the transfer before the
                ' first status read.
                Try
                    If FastMode Then
                        Thread.Sleep(5000)
                    Else
                        Thread.Sleep(15000)
                    End If
                Catch ex1 As Threading.ThreadInterruptedException
                Catch ex As Exception

                End Try
                '' status 0 = download never started
                '' status 1 = download finished
                '' status 2 = download canceled
                '' 128 and above = download error
                '' 255 = download in progress
                Dim res As SNMPResult = .SNMPGet("enterprises.technovare.tnet300.media.transferControl.0", ro.ip, ro.port, "public")
                If Not res.snmpError Then
                    getErrorCount = 3
                    ' VB converts the reply to its first character, and that character must be a
                    ' digit before conversion. A reply starting otherwise is ignored for this poll
                    ' but still uses one of the three attempts.
                    If Char.IsDigit(res.resultMessage) Then
                        Dim transferstatus As Integer
                        transferstatus = Convert.ToInt32(res.resultMessage)
                        Select Case (transferstatus)
                            Case 255
                                maxcount = 3
                            ' A reading of 0 records an error text but does not stop the loop, so
                            ' a late-starting transfer can still report 255 or 1 on a later poll.
                            Case 0
                                err = "download never started"
                            Case 1
                                ' sError doubles as the stop flag, so success also sets it to end
                                ' the loop.
                                bSuccessfulDownload = True
                                sError = True
                            Case 2
                                err = "Download Status: Download canceled"
                                sError = True
                            Case 128
                                err = "Download Status: No server"
                                sError = True
                            Case 129
                                err = "Download Status: Network error"
                                sError = True
                            Case 130
                                err = "Download Status: File error"
                                sError = True
                            Case 131
                                err = "Download Status: Image too large"
                                sError = True
                            Case 132
                                err = "File too small, check server address"
                                sError = True
                            Case 133
                                err = "FTP login error"
                                sError = True
                            Case 134
                                err = "Other transfer error, file likely not found"
                                sError = True
                            Case 135
                                err = "Transfer aborted"
                                sError = True
                            Case Else
                                err = "Download Status: Unknown error: "
                                sError = True
                        End Select
                    End If
                Else
                    getErrorCount -= 1
                    If getErrorCount = 0 Then
                        err = "SNMP communication error"
                        sError = True
                    End If
                End If
                maxcount -= 1
                ' Cancellation is acted on only while no final status has been seen. It writes
                ' 135, the value this method reads back as 'Transfer aborted'. DoDownloadFiles and
                ' cb_download_browser_file_list search err for the fixed text 'Transfer canceled',
                ' so changing that text breaks their cancel handling.
                If TestCanceled(ro) AndAlso Not sError Then
                    Dim res2 As SNMPResult
                    res2 = .SNMPSet("enterprises.technovare.tnet300.media.transferControl.0", ro.ip, ro.port, "public", "135", ISNMPCommander.Type.IntegerValue)
                    If res2.snmpError Then
                        ''just keep trying because the status is already 135
                    End If
                    err = "Transfer canceled"
                    sError = True
                    bSuccessfulDownload = False
                End If
            Loop Until (sError OrElse maxcount = 0)

            Return bSuccessfulDownload
        End With
    End Function

    ''' <summary>
    ''' Reports completion with an error, then releases the player. The callback comes before
    ''' RemoveActiveRequest, so the caller sees this command end before any queued command for the
    ''' same player starts. A handler path that ends the command must go through this method or the
    ''' success variant exactly once, or the player stays marked busy.
    ''' </summary>
    Private Sub DoCommandCompleteErrorCallBack(ByVal ro As RequestObj, ByVal errmsg As String)
        Dim ms As New MP400AStatus(ro.cmd_name, StatusCode.sc_command_complete_with_error, errmsg, Nothing, ro.userData)
        If Not IsNothing(ro.CB) Then
            ro.CB(ms)
        End If
        RemoveActiveRequest(ro)
    End Sub

    ''' <summary>
    ''' Success counterpart of DoCommandCompleteErrorCallBack, with an empty message and no payload.
    ''' It releases the player and restarts any queued command the same way.
    ''' </summary>
    Private Sub DoCommandCompleteSuccessCallBack(ByVal ro As RequestObj)
        Dim ms As New MP400AStatus(ro.cmd_name, StatusCode.sc_command_complete_no_error, "", Nothing, ro.userData)
        If Not IsNothing(ro.CB) Then
            ro.CB(ms)
        End If
        RemoveActiveRequest(ro)
    End Sub

    ''' <summary>
    ''' Progress or data report that leaves the request active. extendedStatusObj is the es_ payload
    ''' class that matches status_code.
    ''' </summary>
    Private Sub DoStatusCallBack(ByVal ro As RequestObj, ByVal status_code As StatusCode, ByVal extendedStatusObj As Object)
        Dim ms As New MP400AStatus(ro.cmd_name, status_code, "", extendedStatusObj, ro.userData)
        If Not IsNothing(ro.CB) Then
            ro.CB(ms)
        End If
    End Sub

    ''' <summary>
    ''' Sent once for each dispatched or discarded request, before any handler output.
    ''' </summary>
    Private Sub DoCommandInitiatedCallBack(ByVal ro As RequestObj)
        Dim ms As New MP400AStatus(ro.cmd_name, StatusCode.sc_command_initiated, "", Nothing, ro.userData)
        If Not IsNothing(ro.CB) Then
            ro.CB(ms)
        End If
    End Sub

    ''' <summary>
    ''' Downloads a file list and deletes old files, then optionally fetches the media and browser
    ''' playlists, sets which layers play and makes the default startup item match the enabled
    ''' playlists. Playlist download failures are only reported. Layer and startup-item errors are
    ''' sent as sc_command_error, and the command still completes with success after them.
    ''' </summary>
    Private Sub cb_run_download(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_run_download = CType(callerRo.commandArgs, args_run_download)

        Dim download_error_msg As String = ""
        Dim player_free_space As Long


        With m_SNMP

            Dim res As SNMPResult = .SNMPGet("enterprises.technovare.tnet300.media.freeSpace.0", callerRo.ip, callerRo.port, "public")
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to get player free space, " & res.resultMessage)
                Exit Sub
            End If
            ' CLng expects a numeric free-space reply. The same number is then compared with the
            ' file total divided by 1000.
            player_free_space = CLng(res.resultMessage)
            Dim bDone As Boolean
            bDone = False
            ' Each pass without enough room deletes FL_delete again, waits 4 s and reads freeSpace
            ' again. The fifth such pass ends the command with an error.
            Dim getLoopCount As Integer = 0
            ''Try loop up to 5 times
            Do
                Dim bytesize As Double
                bytesize = (args.FL_download.TotalFileSize / 1000)

                ' A margin of 200,000 is kept. Example: files totalling 150,000,000 give 150,000,
                ' so the free value must be above 350,000 for the download to start.
                If bytesize < player_free_space - 200000 Then
                    ' When DoDownloadFiles returns False it has already sent the error completion,
                    ' so this handler must exit without completing again.
                    If Not DoDownloadFiles(callerRo, args) Then
                        Exit Sub
                    End If
                    ' When space was sufficient, the old files are deleted after the new ones have
                    ' been fetched.
                    DoDeleteFiles(callerRo, args)
                    bDone = True
                Else
                    DoDeleteFiles(callerRo, args)

                    Thread.Sleep(4000)
                    res = .SNMPGet("enterprises.technovare.tnet300.media.freeSpace.0", callerRo.ip, callerRo.port, "public")
                    If Not res.snmpError Then
                        player_free_space = CLng(res.resultMessage)
                    End If
                    getLoopCount = getLoopCount + 1
                End If
                If getLoopCount >= 5 Then
                    DoCommandCompleteErrorCallBack(callerRo, "unable to free enough space to download files")
                    Exit Sub
                End If
            Loop Until bDone


            ' A playlist is fetched in two steps: targetPlaylistFile picks the slot (H2 for media,
            ' H3 for browser) and storePlaylistFile gives the source. WaitTransfer then runs in
            ' fast mode.
            If args.bDownloadMediaPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", callerRo.ip, callerRo.port, "public", TNET300PL_MEDIA, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command targetPlaylistFile failed for media playlist")
                    Exit Sub
                End If
                Dim targetpath As String
                targetpath = args.playlist_server_address & "/" & args.media_pl_filename
                res = .SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", callerRo.ip, callerRo.port, "public", targetpath, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command storePlaylistFile failed for media playlist")
                    Exit Sub
                End If
                If WaitTransfer(callerRo, download_error_msg, True) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_media_pl_downloaded, New es_media_pl_downloaded(args.media_pl_filename, Nothing))
                Else
                    ''not canceled and not successful, we got an error
                    DoStatusCallBack(callerRo, StatusCode.sc_media_pl_download_error, New es_media_pl_download_error(args.media_pl_filename, download_error_msg))
                End If
            End If

            If args.bDownloadBrowserPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", callerRo.ip, callerRo.port, "public", TNET300PL_BROWSER, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command targetPlaylistFile failed for browser playlist")
                    Exit Sub
                End If
                Dim targetpath As String
                targetpath = args.playlist_server_address & "/" & args.browser_pl_filename
                res = .SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", callerRo.ip, callerRo.port, "public", targetpath, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command storePlaylist failed for browser playlist")
                    Exit Sub
                End If
                If WaitTransfer(callerRo, download_error_msg, True) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_browser_pl_downloaded, New es_browser_pl_downloaded(args.browser_pl_filename, Nothing))
                Else
                    ' not canceled and not successful
                    DoStatusCallBack(callerRo, StatusCode.sc_browser_pl_download_error, New es_browser_pl_download_error(args.browser_pl_filename, download_error_msg))
                End If
            End If

            ' Layers are set up only for playlists downloaded in this command. The enable flags
            ' then choose between stopping a layer and making it the active, playing one.
            If args.bDownloadBrowserPL Then
                If Not args.bEnableBrowserPL Then
                    Dim cmd As Integer = TNET300PL_BROWSER_STOP_COMMAND
                    res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", cmd, ISNMPCommander.Type.IntegerValue)
                    If res.snmpError Then
                        DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "failed to stop browser"))
                    End If
                Else
                    ' When the browser playlist is enabled but the media playlist is not, playMode
                    ' is also written with 33, the write this class reports as 'failed to stop
                    ' media' when it is rejected.
                    If Not args.bEnableMediaPL Then
                        Dim cmd As Integer = 33
                        res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", cmd, ISNMPCommander.Type.IntegerValue)
                        If res.snmpError Then
                            DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "failed to stop media"))
                        End If
                    End If
                    ' Browser playlists play on layer 0 as H3 and media playlists on layer 1 as
                    ' H2, the same pairing cb_start_playlist uses.
                    res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "0", ISNMPCommander.Type.IntegerValue)
                    If res.snmpError Then
                        DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set activeLayer to 0"))
                    End If
                    res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H3", ISNMPCommander.Type.StringValue)
                    If res.snmpError Then
                        DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set playLayer"))
                    End If
                End If
            End If

            If args.bDownloadMediaPL Then
                If Not args.bEnableMediaPL Then
                    Dim cmd As Integer = 33
                    res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", cmd, ISNMPCommander.Type.IntegerValue)
                    If res.snmpError Then
                        DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "failed to stop media"))
                    End If
                Else
                    If Not args.bEnableBrowserPL Then
                        Dim cmd As Integer = TNET300PL_BROWSER_STOP_COMMAND
                        res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", cmd, ISNMPCommander.Type.IntegerValue)
                        If res.snmpError Then
                            DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "failed to stop browser"))
                        End If
                    End If
                    res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                    If res.snmpError Then
                        DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set activeLayer to 1"))
                    Else
                        res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H2", ISNMPCommander.Type.StringValue)
                        If res.snmpError Then
                            DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set playLayer"))
                        End If
                    End If
                End If
            End If

            Dim startupItem As String

            startupItem = ""

            ' Both flags select the two-entry string. Browser only selects the H3-only string,
            ' media only selects the H2-only string, and neither selects an empty string.
            If args.bEnableBrowserPL And args.bEnableMediaPL Then
                startupItem = TNET300_defaultStartupItem_All
            ElseIf Not args.bEnableBrowserPL And Not args.bEnableMediaPL Then
                ''set startup item to blank
                startupItem = ""
            ElseIf Not args.bEnableBrowserPL Then
                '' no template
                startupItem = TNET300_defaultStartupItem_NoTemplate
            Else
                '' no video
                startupItem = TNET300_defaultStartupItem_NoVideo
            End If

            ' The player's reply is expected in double quotes, so the comparison wraps startupItem
            ' the same way. Only a different value is written and followed by configSave, so an
            ' unchanged item causes no save.
            res = .SNMPGet("enterprises.technovare.tnet300.player.defaultStartupItem.0", callerRo.ip, callerRo.port, "public")
            If res.snmpError Then
                DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "Failed to get defaultStartupItem"))
            ElseIf res.resultMessage <> """" & startupItem & """" Then
                res = .SNMPSet("enterprises.technovare.tnet300.player.defaultStartupItem.0", callerRo.ip, callerRo.port, "public", startupItem, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "Failed to set defaultStartupItem"))
                End If
                res = .SNMPSet("enterprises.technovare.tnet300.system.configSave.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.AutoDetect)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "Failed to set save defaultStartupItem"))
                End If
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Returns the enum member name for sc, or Nothing for a value outside the enum. For an aliased
    ''' value either name may be returned.
    ''' </summary>
    Public Shared Function StatusCodeToString(ByVal sc As StatusCode) As String
        Return System.Enum.GetName(GetType(StatusCode), sc)
    End Function

    ''' <summary>
    ''' Fills fl from a walk of the file listing table. Names and sizes arrive as separate lines and
    ''' are paired by position: the nth size line sets the size of the nth name, and a name without
    ''' a size keeps 0. Each value is the text after the first ':' in its line, so a value that
    ''' contains ':' is cut at that point.
    ''' </summary>
    Private Function GetFilesOnPlayer(ByVal IP As String, ByVal Port As Integer, ByRef fl As SmartFileList) As SNMPWalkResult
        With m_SNMP
            Dim SizeList As New List(Of Long)
            ' fl is cleared first, so after a walk error the caller holds an empty list.
            fl.Clear()
            Dim results As SNMPWalkResult = .SNMPWalk("enterprises.technovare.tnet300.media.fileListingTable.dirListingEntry", IP, Port, "public")
            If Not results.snmpError Then
                Dim thisstring As String
                Dim idx As Integer
                For Each thisstring In results.walkResults
                    ' Walk lines are told apart by the OID text they contain. Name lines are
                    ' trimmed of quotes and spaces, size lines of spaces only.
                    If thisstring.Contains("27276.3.4.6.1.2") Then
                        Dim datapart() As String
                        datapart = thisstring.Split(":")
                        Dim remove_chars() As Char = {Chr(34), Chr(32)}
                        If datapart.Length > 1 Then
                            thisstring = datapart(1).Trim(remove_chars)
                            fl.Add(thisstring, 0)
                        End If
                    ElseIf thisstring.Contains("27276.3.4.6.1.3") Then
                        Dim datapart() As String
                        datapart = thisstring.Split(":")
                        Dim remove_chars() As Char = {Chr(32)}
                        If datapart.Length > 1 Then
                            thisstring = datapart(1).Trim(remove_chars)
                            Dim fs As Long
                            fs = Convert.ToInt64(thisstring)
                            SizeList.Add(fs)
                        End If
                    End If
                Next
                idx = 0
                For Each sfi As SmartFileItem In fl.List
                    If SizeList.Count > idx Then
                        sfi.Size = SizeList.Item(idx)
                    End If
                    idx += 1
                Next
            Else
                Return results
            End If
            Return results
        End With

    End Function

    ''' <summary>
    ''' Loads the media playlist into slot H2. With waitForTransfer it waits for the transfer and
    ''' then sets layer 1 to play H2; without it, success only means the player accepted the
    ''' request.
    ''' </summary>
    Private Sub cb_download_media_pl(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_download_media_pl = CType(callerRo.commandArgs, args_download_media_pl)
        With m_SNMP
            Dim res As SNMPResult

            res = .SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", callerRo.ip, callerRo.port, "public", TNET300PL_MEDIA, ISNMPCommander.Type.StringValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "targetPlaylistFile failed")
                Exit Sub
            End If
            Dim targetpath As String
            targetpath = args.server_address & "/" & args.media_pl_filename
            res = .SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", callerRo.ip, callerRo.port, "public", targetpath, ISNMPCommander.Type.StringValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "storePlaylistFile failed")
                Exit Sub
            End If

            ' Layers change only after a successful transfer. Without waitForTransfer they are
            ' left as they were.
            If args.waitForTransfer Then
                Dim err As String = ""
                If Not WaitTransfer(callerRo, err) Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                    Exit Sub
                End If
                ''Set layers after transfer is complete
                res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set activeLayer to 1")
                    Exit Sub
                Else
                    res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H2", ISNMPCommander.Type.StringValue)
                    If res.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set playLayer")
                        Exit Sub
                    End If
                End If
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Browser counterpart that uses slot H3 and layer 0. With waitForTransfer it also writes
    ''' TNET300PL_BROWSER_STOP_COMMAND to playMode before waiting. A rejected stop ends the command
    ''' before the transfer is awaited.
    ''' </summary>
    Private Sub cb_download_browser_pl(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_download_browser_pl = CType(callerRo.commandArgs, args_download_browser_pl)
        With m_SNMP
            Dim res As SNMPResult
            res = .SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", callerRo.ip, callerRo.port, "public", TNET300PL_BROWSER, ISNMPCommander.Type.StringValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "targetPlaylistFile failed")
                Exit Sub
            End If
            Dim targetpath As String
            targetpath = args.server_address & "/" & args.browser_pl_filename
            res = .SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", callerRo.ip, callerRo.port, "public", targetpath, ISNMPCommander.Type.StringValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "storePlaylistFile failed")
                Exit Sub
            End If

            If args.waitForTransfer Then
                res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", TNET300PL_BROWSER_STOP_COMMAND, ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "failed to stop layer 0 for browser playlist")
                    Exit Sub
                End If
                Dim err As String = ""
                If Not WaitTransfer(callerRo, err) Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                    Exit Sub
                End If
                ''Set layers after transfer is complete
                res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "0", ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set activeLayer to 0")
                    Exit Sub
                End If
                res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H3", ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set playLayer")
                    Exit Sub
                End If
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Downloads each file in FL_download in turn. Soft cancel is checked before each file and hard
    ''' cancel after each one, so a soft cancel lets the current transfer finish while a hard cancel
    ''' also cuts into WaitTransfer. A failed file is reported and counted, and the loop continues;
    ''' any failure turns the final completion into an error.
    ''' </summary>
    Private Sub cb_download_file_list(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_download_file_list = CType(callerRo.commandArgs, args_download_file_list)
        With m_SNMP
            Dim overall_errors As Integer = 0
            Dim numretries As Integer = 1
            Dim err As String
            Dim targetfilepath As String
            targetfilepath = ""

            Dim bFirstFile As Boolean = True

            For Each finfo As SmartFileItem In args.FL_download.List
                ''Test for cancel after last download was complete
                If TestCanceledAfterDownloadComplete(callerRo) Then
                    DoCommandCompleteErrorCallBack(callerRo, "command canceled before downloading next file")
                    Exit Sub
                End If

                ' There is a 1 s pause before the first file and 5 s between files, so transfer
                ' requests reach the player spaced apart.
                If Not bFirstFile Then
                    Threading.Thread.Sleep(5000)
                Else
                    bFirstFile = False
                    Thread.Sleep(1000)
                End If

                ' Example: server 'srv' and FullName 'sub\clip.mpg' give 'srv/sub/clip.mpg' with
                ' the path flag set, and 'srv/clip.mpg' without it.
                If args.bIncludePathforDownload Then
                    Dim oid As String
                    oid = finfo.FullName.Replace("\", "/")
                    targetfilepath = args.server_address & "/" & oid
                Else
                    targetfilepath = args.server_address & "/" & finfo.Name
                End If
                Dim setres As SNMPResult
                ' numretries 1 means two attempts, 5 s apart. Only the second failure ends the
                ' command.
                For i = 0 To numretries
                    setres = .SNMPSet("enterprises.technovare.tnet300.media.storeVideoFile.0", callerRo.ip, callerRo.port, "public", targetfilepath, ISNMPCommander.Type.StringValue)
                    If Not setres.snmpError Then
                        Exit For
                    Else
                        If i = numretries Then
                            DoCommandCompleteErrorCallBack(callerRo, "ERROR: storeVideoFile failed")
                            Exit Sub
                        Else
                            Thread.Sleep(5000)
                        End If
                    End If
                Next

                DoStatusCallBack(callerRo, StatusCode.sc_download_started, New es_download_started((finfo.FullName), finfo.Name))

                err = ""
                ' A transfer failure, including a canceled one, is reported for this file. The
                ' cancel itself is acted on by the check below.
                If WaitTransfer(callerRo, err) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_file_downloaded, New es_file_downloaded((finfo.FullName), finfo.Name, finfo.Size))
                Else
                    DoStatusCallBack(callerRo, StatusCode.sc_file_download_error, New es_file_download_error(finfo.FullName, finfo.Name, err))
                    overall_errors += 1
                End If
                ' Checked after the file's result is reported, so the last file's outcome reaches
                ' the caller before the canceled completion.
                If TestCanceled(callerRo) Then
                    DoCommandCompleteErrorCallBack(callerRo, "command canceled")
                    Exit Sub
                End If
            Next
            If overall_errors <> 0 Then
                DoCommandCompleteErrorCallBack(callerRo, "One or more errors occurred during download")
            Else
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes one file by exactly the name given. Success means the player accepted the set.
    ''' </summary>
    Private Sub cb_delete_file(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_delete_file = CType(callerRo.commandArgs, args_delete_file)
        With m_SNMP
            Dim overall_errors As Integer = 0
            Dim deletefile As String
            Dim res As SNMPResult

            deletefile = args.filename
            res = .SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", callerRo.ip, callerRo.port, "public", deletefile, ISNMPCommander.Type.StringValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: deleteMediaFile failed")
                Exit Sub
            End If
            DoStatusCallBack(callerRo, StatusCode.sc_file_deleted, New es_file_deleted(deletefile))
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Deletes each file by its FullName and stops at the first rejected set, leaving earlier
    ''' deletions in place. With individualStatus off, the summary (which lists the whole input
    ''' list) is sent only when every delete was accepted.
    ''' </summary>
    Private Sub cb_delete_file_list(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_delete_file_list = CType(callerRo.commandArgs, args_delete_file_list)
        With m_SNMP
            Dim overall_errors As Integer = 0
            Dim finfo As SmartFileItem
            Dim deletefile As String
            Dim res As SNMPResult

            For Each finfo In args.FL_delete.List
                deletefile = finfo.FullName
                res = .SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", callerRo.ip, callerRo.port, "public", deletefile, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: deleteMediaFile failed")
                    Exit Sub
                Else
                    If args.individualStatus Then
                        DoStatusCallBack(callerRo, StatusCode.sc_file_deleted, New es_file_deleted(deletefile))

                    End If
                End If
            Next
            ' The summary payload is the caller's own FL_delete list, not a list built from the
            ' replies.
            If Not args.individualStatus Then
                DoStatusCallBack(callerRo, StatusCode.sc_deleted_files, New es_deleted_files(args.FL_delete))
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub


    ''' <summary>
    ''' Reads the player's file list, either by a walk or by reading table indexes one at a time,
    ''' and returns it in one sc_file_list callback followed by success.
    ''' </summary>
    Private Sub cb_get_existing_files(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        With m_SNMP
            ' errflag selects the walk-based listing here. It becomes True only when arguments are
            ' given with useWalk set.
            Dim errflag As Boolean = False
            If Not IsNothing(callerRo.commandArgs) Then
                Dim args As args_get_existing_files = CType(callerRo.commandArgs, args_get_existing_files)
                If args.useWalk Then
                    errflag = True
                End If
            End If

            Dim res As SNMPResult
            ' fileTypeIndex is set to 0 before either listing method runs. If this set is
            ' rejected, nothing is listed.
            res = .SNMPSet("enterprises.technovare.tnet300.media.fileTypeIndex.0", callerRo.ip, callerRo.port, "public", "0", ISNMPCommander.Type.IntegerValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set fileTypeIndex")
                Exit Sub
            End If
            Dim fl As New SmartFileList
            If errflag Then
                Dim wres As SNMPWalkResult
                wres = GetFilesOnPlayer(callerRo.ip, callerRo.port, fl)
                If wres.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & wres.resultMessage)
                    Exit Sub
                End If
            Else
                ' On the index-by-index path, an error result carries the message of the last
                ' failing GET.
                res = GetFilesOnPlayerNoWalk(callerRo.ip, callerRo.port, fl)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & res.resultMessage)
                    Exit Sub
                End If
            End If
            DoStatusCallBack(callerRo, StatusCode.sc_file_list, New es_file_list(fl))
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Starts the media layer (layer 1, H2), the browser layer (layer 0, H3), or both. A failure at
    ''' any step ends the command, and the steps already done stay in effect.
    ''' </summary>
    Private Sub cb_start_playlist(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_start_playlist = CType(callerRo.commandArgs, args_start_playlist)
        With m_SNMP
            Dim res As SNMPResult
            If args.startMediaPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set activeLayer to 1")
                    Exit Sub
                End If
                res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H2", ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set playLayer")
                    Exit Sub
                End If
            End If
            If args.startBrowserPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "0", ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set activeLayer to 0")
                    Exit Sub
                End If
                res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H3", ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set playLayer")
                    Exit Sub
                End If
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Writes 1 to playMode. The command completes with the outcome of that single set.
    ''' </summary>
    Private Sub cb_stop_all_play(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        With m_SNMP
            Dim res As SNMPResult
            res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", 1, ISNMPCommander.Type.IntegerValue)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to stop all play")
                Exit Sub
            Else
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reports the raw GET reply text as the payload and then completes, so the caller has to parse
    ''' the text.
    ''' </summary>
    Private Sub cb_run_snmp_get_command(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_run_snmp_get_command
        args = CType(callerRo.commandArgs, args_run_snmp_get_command)

        With m_SNMP
            Dim res As SNMPResult
            res = .SNMPGet(args.snmp_command, callerRo.ip, callerRo.port, "public")
            If Not res.snmpError Then
                DoStatusCallBack(callerRo, StatusCode.sc_snmp_get_result, New es_snmp_get_result(res.resultMessage))
                DoCommandCompleteSuccessCallBack(callerRo)
            Else
                DoCommandCompleteErrorCallBack(callerRo, "Get command failed")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Applies the caller's set, then optionally saves the configuration after 1 s and reboots
    ''' after a further 2 s. A failure in either later step ends the command with an error even
    ''' though the set itself was already applied.
    ''' </summary>
    Private Sub cb_run_snmp_set_command(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_run_snmp_set_command
        args = CType(callerRo.commandArgs, args_run_snmp_set_command)

        With m_SNMP
            Dim res As SNMPResult
            res = .SNMPSet(args.snmp_command, callerRo.ip, callerRo.port, "public", args.value, args.valueType)
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "Set command failed")
            Else
                If args.doConfigSave Then
                    System.Threading.Thread.Sleep(1000)
                    res = .SNMPSet("enterprises.technovare.tnet300.system.configSave.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.AutoDetect)
                    If res.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "failed to save configuration")
                        Exit Sub
                    End If
                End If
                If args.doReboot Then
                    System.Threading.Thread.Sleep(2000)
                    res = .SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                    If res.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "failed to reboot")
                        Exit Sub
                    End If
                End If
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sends the walk to the caller one line per callback and only then completes, so all
    ''' sc_snmp_walk_result callbacks come before the completion.
    ''' </summary>
    Private Sub cb_run_snmp_walk_command(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_run_snmp_walk_command
        args = CType(callerRo.commandArgs, args_run_snmp_walk_command)

        With m_SNMP
            Dim walkres As SNMPWalkResult
            walkres = .SNMPWalk(args.snmp_oid_base, callerRo.ip, callerRo.port, "public")
            If Not walkres.snmpError Then
                Dim res As String
                For Each res In walkres.walkResults
                    DoStatusCallBack(callerRo, StatusCode.sc_snmp_walk_result, New es_snmp_walk_result(res))
                Next
            Else
                DoCommandCompleteErrorCallBack(callerRo, "SNMP error!, " & walkres.resultMessage)
                Exit Sub
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Like cb_download_file_list, but it fetches browser files through storeBrowserFile with one
    ''' attempt per file, fast-mode polling and no pause between files. A hard cancel is detected
    ''' through WaitTransfer's 'Transfer canceled' text and ends the command, while other failures
    ''' are counted.
    ''' </summary>
    Private Sub cb_download_browser_file_list(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_download_browser_file_list = CType(callerRo.commandArgs, args_download_browser_file_list)
        With m_SNMP
            Dim targetfilepath As String
            Dim overall_errors As Integer = 0
            Dim err As String
            For Each finfo As SmartFileItem In args.FL_browser.List

                If TestCanceledAfterDownloadComplete(callerRo) Then
                    DoCommandCompleteErrorCallBack(callerRo, "command canceled before downloading next file")
                    Exit Sub
                End If

                If args.bIncludePathforDownload Then
                    Dim oid As String
                    oid = finfo.FullName.Replace("\", "/")
                    targetfilepath = args.server_address & "/" & oid
                Else
                    targetfilepath = args.server_address & "/" & finfo.Name
                End If
                Dim res As SNMPResult
                res = .SNMPSet("enterprises.technovare.tnet300.media.storeBrowserFile.0", callerRo.ip, callerRo.port, "public", targetfilepath, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: storeVideoFile failed")
                    Exit Sub
                End If

                DoStatusCallBack(callerRo, StatusCode.sc_download_started, New es_download_started((finfo.FullName), finfo.Name))

                err = ""
                If WaitTransfer(callerRo, err, True) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_file_downloaded, New es_file_downloaded((finfo.FullName), finfo.Name, finfo.Size))
                Else
                    If err.Contains("Transfer canceled") Then
                        DoCommandCompleteErrorCallBack(callerRo, "command canceled")
                        Exit Sub
                    End If
                    DoStatusCallBack(callerRo, StatusCode.sc_file_download_error, New es_file_download_error(finfo.FullName, finfo.Name, err))
                    overall_errors += 1
                End If

            Next
            If overall_errors <> 0 Then
                DoCommandCompleteErrorCallBack(callerRo, "One or more errors occurred during download")
            Else
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub


    ''' <summary>
    ''' One poll of currentItemBeingPlayed. The first entry decides whether the browser is playing
    ''' and the second whether video is playing, and either one makes the state PSVideoOn. On an
    ''' SNMP failure a PSNoComm status is sent before the error completion, so listeners receive a
    ''' status even then.
    ''' </summary>
    Private Sub cb_current_status(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        With m_SNMP
            Dim cs As New es_current_status
            Dim res As SNMPResult
            res = .SNMPGet("enterprises.technovare.tnet300.player.currentItemBeingPlayed.0", callerRo.ip, callerRo.port, "public")
            If Not res.snmpError Then
                Dim cid1 As New CurrentItemData
                Dim cid2 As New CurrentItemData
                ParseCurrentItemString(res.resultMessage, cid1, cid2)
                If CodeToString(cid1.StateCode) = "PlayingBrowserFile" Then
                    cs.BrowserPlaying = True
                    cs.BrowserURL = cid1.ItemName
                End If
                If CodeToString(cid2.StateCode) = "PlayingVideoFile" Then
                    cs.VideoPlaying = True
                    cs.VideoFile = cid2.ItemName
                End If
                If cs.BrowserPlaying Or cs.VideoPlaying Then
                    cs.player_state = PlayerState.PSVideoOn
                Else
                    cs.player_state = PlayerState.PSVideoOff
                End If

                DoStatusCallBack(callerRo, StatusCode.sc_current_status, cs)
                DoCommandCompleteSuccessCallBack(callerRo)
            Else
                cs.player_state = PlayerState.PSNoComm
                DoStatusCallBack(callerRo, StatusCode.sc_current_status, cs)
                DoCommandCompleteErrorCallBack(callerRo, "currentItemBeingPlayed command failed, " & res.resultMessage)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Splits the trimmed reply on '%' into up to two entries, then splits each entry on ',' into
    ''' five fields, or three when the playlist fields are absent. Example:
    ''' 'a,b,Playing,page.html,24%c,d,Playing,clip.mpg,20' gives cid1 code 24 and cid2 code 20. An
    ''' entry with any other field count, or a reply without '%', leaves that entry's fields
    ''' untouched and Valid False.
    ''' </summary>
    Private Sub ParseCurrentItemString(ByVal status_string As String, ByRef cid1 As CurrentItemData, ByRef cid2 As CurrentItemData)
        ' Quotes, spaces, CR and LF are trimmed only from the two ends of the whole reply, not
        ' around each field.
        Dim remove_chars() As Char = {Chr(34), Chr(32), Chr(13), Chr(10)}
        Dim ss = status_string.Trim(remove_chars)
        cid1.Valid = False
        cid2.Valid = False
        If ss.Contains("%") Then

            Dim parts() As String = ss.Split("%")
            If parts.Length >= 1 Then
                Dim subparts() As String = parts(0).Split(",")
                ''Playlistfile, playlist name, state, item name, state code
                If subparts.Length = 5 Then
                    cid1.Valid = True
                    cid1.PlayListFileName = subparts(0)
                    cid1.PlayListName = subparts(1)
                    cid1.State = subparts(2)
                    cid1.ItemName = subparts(3)
                    ' The last field must be numeric, because CInt converts it directly.
                    cid1.StateCode = CInt(subparts(4))
                ElseIf subparts.Length = 3 Then
                    cid1.Valid = True
                    cid1.PlayListFileName = ""
                    cid1.PlayListName = ""
                    cid1.State = subparts(0)
                    cid1.ItemName = subparts(1)
                    cid1.StateCode = CInt(subparts(2))
                End If
            End If
            If parts.Length >= 2 Then
                Dim subparts() As String = parts(1).Split(",")
                ''Playlistfile, playlist name, state, item name, state code
                If subparts.Length = 5 Then
                    cid2.Valid = True
                    cid2.PlayListFileName = subparts(0)
                    cid2.PlayListName = subparts(1)
                    cid2.State = subparts(2)
                    cid2.ItemName = subparts(3)
                    cid2.StateCode = CInt(subparts(4))
                ElseIf subparts.Length = 3 Then
                    cid2.Valid = True
                    cid2.PlayListFileName = ""
                    cid2.PlayListName = ""
                    cid2.State = subparts(0)
                    cid2.ItemName = subparts(1)
                    cid2.StateCode = CInt(subparts(2))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns player state codes into names that the status handlers compare as literal strings, so
    ''' renaming a returned name breaks those checks. Unlisted codes, such as 22 or anything from 10
    ''' to 19, get the catch-all string and are treated as not playing.
    ''' </summary>
    Private Function CodeToString(ByVal code As Integer) As String
        Select Case code
            Case 0
                Return "Idle"
            Case 1
                Return "IdleWithStreamAddress"
            Case 2
                Return "Image"
            Case 3
                Return "ImageWithStreamAddress"
            Case 4
                Return "ImageWhileStreaming"
            Case 5
                Return "Streaming"
            Case 6
                Return "PlayerError"
            Case 7
                Return "StreamServerError"
            Case 8
                Return "NetworkError"
            Case 9
                Return "UnknownError"
            Case 20
                Return "PlayingVideoFile"
            Case 21
                Return "PlayingAudioFile"
            Case 23
                Return "PlayingPictureFile"
            Case 24
                Return "PlayingBrowserFile"
            Case 30
                Return "FilePlayError"
            Case Else
                Return "UnkownState"
        End Select
    End Function

    ''' <summary>
    ''' Sets fileTypeIndex to 0, then requests each file as file_server_address + '/' + FullName,
    ''' with backslashes left as they are, and waits for each with WaitTransfer. It returns False
    ''' only after it has sent the error completion itself, for rejected sets or a cancel. Other
    ''' transfer failures are reported per file and do not change the result.
    ''' </summary>
    Private Function DoDownloadFiles(ByVal ro As RequestObj, ByVal rd As args_run_download) As Boolean
        Dim f_err_msg As String = ""
        Dim numretries As Integer = 1
        Dim targetfilepath As String = ""
        With m_SNMP
            Dim res As SNMPResult
            For i = 0 To numretries
                res = .SNMPSet("enterprises.technovare.tnet300.media.fileTypeIndex.0", ro.ip, ro.port, "public", "0", ISNMPCommander.Type.IntegerValue)
                If Not res.snmpError Then
                    Exit For
                Else
                    If i = numretries Then
                        DoCommandCompleteErrorCallBack(ro, "ERROR: Failed to set fileTypeIndex")
                        Return False

                    Else
                        Thread.Sleep(5000)
                    End If
                End If
            Next

            For Each finfo As SmartFileItem In rd.FL_download.List
                Dim res2 As SNMPResult
                targetfilepath = rd.file_server_address & "/" & finfo.FullName
                For i = 0 To numretries
                    res2 = .SNMPSet("enterprises.technovare.tnet300.media.storeVideoFile.0", ro.ip, ro.port, "public", targetfilepath, ISNMPCommander.Type.StringValue)
                    If Not res2.snmpError Then
                        Exit For
                    Else
                        If i = numretries Then
                            DoCommandCompleteErrorCallBack(ro, "ERROR: Failed to set storeVideoFile for " & finfo.FullName)
                            Return False '' Do not continue trying to download files
                        Else
                            Thread.Sleep(5000)
                        End If
                    End If
                Next

                DoStatusCallBack(ro, StatusCode.sc_download_started, New es_download_started(finfo.FullName, finfo.Name))

                If WaitTransfer(ro, f_err_msg) Then
                    DoStatusCallBack(ro, StatusCode.sc_file_downloaded, New es_file_downloaded(finfo.FullName, finfo.Name, finfo.Size))
                Else
                    If f_err_msg.Contains("Transfer canceled") Then
                        DoCommandCompleteErrorCallBack(ro, "command canceled")
                        Return False ''Do not continue trying to download next file
                    End If
                    DoStatusCallBack(ro, StatusCode.sc_file_download_error, New es_file_download_error(finfo.FullName, finfo.Name, f_err_msg))
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Deletes each FL_delete entry by Name and reports each rejected set as sc_command_error. It
    ''' then sends one sc_deleted_files that lists only the accepted deletions, and it returns True
    ''' on every path.
    ''' </summary>
    Private Function DoDeleteFiles(ByVal ro As RequestObj, ByVal rd As args_run_download) As Boolean
        Dim SizeList As New SmartFileList
        With m_SNMP
            Dim fname As String
            For Each finfo As SmartFileItem In rd.FL_delete.List
                fname = finfo.Name
                Dim res As SNMPResult
                res = .SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", ro.ip, ro.port, "public", fname, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoStatusCallBack(ro, StatusCode.sc_command_error, New es_command_error(ro.cmd_name, "deleteMediaFile failed for " & finfo.Name))
                Else
                    SizeList.Add(finfo.Name, finfo.Size)
                End If
            Next
            DoStatusCallBack(ro, StatusCode.sc_deleted_files, New es_deleted_files(SizeList))
            Return True
        End With
    End Function


    ''' <summary>
    ''' Writes the enabled playlists as text files on the server, has the player fetch them into
    ''' slots H2 and H3, then sets the layers and the default startup item. A failure to create a
    ''' file or transfer a playlist ends the command. Later layer and startup-item problems are
    ''' counted in errcount and only turn the final completion into an error.
    ''' </summary>
    Private Sub cb_download_playlists(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_download_playlists = CType(callerRo.commandArgs, args_download_playlists)

        Dim download_error_msg As String = ""

        ' tid is the counter reduced to two digits and shown in a four-digit field, so file names
        ' such as 'mpl0007.txt' repeat after 100 downloads.
        Dim tid As String = GenerateTemporaryID()

        Dim media_local_filename As String = ""
        Dim browser_local_filename As String = ""
        Dim sCommand As String
        Dim targetpath As String

        Dim errcount As Integer = 0

        If args.bEnableMediaPL Then
            media_local_filename = "mpl" & tid & ".txt"
            Dim res As ResultObj
            res = CreateAndCopyPlayList(args, media_local_filename, args.media_pl.CreateMP400AOutputFile())
            If res.gotError Then
                DoCommandCompleteErrorCallBack(callerRo, res.errorMessage)
                Exit Sub
            End If
        End If

        If args.bEnableBrowserPL Then
            browser_local_filename = "bpl" & tid & ".txt"
            Dim res As ResultObj
            res = CreateAndCopyPlayList(args, browser_local_filename, args.browser_pl.CreateMP400AOutputFile())
            If res.gotError Then
                DoCommandCompleteErrorCallBack(callerRo, res.errorMessage)
                Exit Sub
            End If
        End If


        With m_SNMP
            Dim res As SNMPResult
            If args.bEnableMediaPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", callerRo.ip, callerRo.port, "public", TNET300PL_MEDIA, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command targetPlaylistFile failed for media playlist")
                    Exit Sub
                End If

                If args.useCCMServer Then
                    targetpath = args.server_address & "/Media/" & media_local_filename
                Else
                    targetpath = args.server_address & "/" & media_local_filename
                End If

                res = .SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", callerRo.ip, callerRo.port, "public", targetpath, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command storePlaylistFile failed for media playlist")
                    Exit Sub
                End If

                ' A failed playlist transfer is reported with its own status and then ends the
                ' command, unlike cb_run_download, which only reports it.
                If WaitTransfer(callerRo, download_error_msg, True) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_media_pl_downloaded, New es_media_pl_downloaded(media_local_filename, args.media_pl))
                Else
                    ''not canceled and not successful, we got an error
                    DoStatusCallBack(callerRo, StatusCode.sc_media_pl_download_error, New es_media_pl_download_error(media_local_filename, download_error_msg))
                    DoCommandCompleteErrorCallBack(callerRo, "media playlist download error")
                    Exit Sub
                End If
            End If

            If args.bEnableBrowserPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", callerRo.ip, callerRo.port, "public", TNET300PL_BROWSER, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command targetPlaylistFile failed for browser playlist")
                    Exit Sub
                End If

                If args.useCCMServer Then
                    targetpath = args.server_address & "/Media/" & browser_local_filename
                Else
                    targetpath = args.server_address & "/" & browser_local_filename
                End If

                res = .SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", callerRo.ip, callerRo.port, "public", targetpath, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "command storePlaylist failed for browser playlist")
                    Exit Sub
                End If

                If WaitTransfer(callerRo, download_error_msg, True) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_browser_pl_downloaded, New es_browser_pl_downloaded(browser_local_filename, args.browser_pl))
                Else
                    ''not canceled and not successful
                    DoStatusCallBack(callerRo, StatusCode.sc_browser_pl_download_error, New es_browser_pl_download_error(browser_local_filename, download_error_msg))
                    DoCommandCompleteErrorCallBack(callerRo, "browser playlist download error")
                    Exit Sub
                End If
            End If

            ' Two seconds pass after the transfers before any layer is changed.
            System.Threading.Thread.Sleep(2000)

            ' Each disabled playlist has its layer stopped, and each enabled one is made active
            ' and played. When both are enabled the media layer is set last, so layer 1 ends up as
            ' the active layer.
            If Not args.bEnableBrowserPL Then
                Dim cmd As Integer = TNET300PL_BROWSER_STOP_COMMAND
                res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", cmd, ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "failed to stop browser"))
                    errcount += 1
                End If
            End If

            If Not args.bEnableMediaPL Then
                Dim cmd As Integer = 33
                res = .SNMPSet("enterprises.technovare.tnet300.player.playMode.0", callerRo.ip, callerRo.port, "public", cmd, ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "failed to stop media"))
                    errcount += 1
                End If
            End If

            If args.bEnableBrowserPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "0", ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set activeLayer to 0"))
                    errcount += 1
                End If
                res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H3", ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set playLayer"))
                    errcount += 1
                End If
            End If

            If args.bEnableMediaPL Then
                res = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set activeLayer to 1"))
                    errcount += 1
                Else
                    res = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", "ide::Playlist://H2", ISNMPCommander.Type.StringValue)
                    If res.snmpError Then
                        DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "ERROR: Failed to set playLayer"))
                        errcount += 1
                    End If
                End If
            End If

            sCommand = ""


            If args.bEnableBrowserPL And args.bEnableMediaPL Then
                sCommand = TNET300_defaultStartupItem_All
            ElseIf Not args.bEnableBrowserPL And Not args.bEnableMediaPL Then
                ''set startup item to blank
                sCommand = ""
            ElseIf Not args.bEnableBrowserPL Then
                '' no template
                sCommand = TNET300_defaultStartupItem_NoTemplate
            Else
                '' no video
                sCommand = TNET300_defaultStartupItem_NoVideo
            End If


            ' Uses the same quoted comparison as cb_run_download, except that here each failure
            ' adds to errcount.
            res = .SNMPGet("enterprises.technovare.tnet300.player.defaultStartupItem.0", callerRo.ip, callerRo.port, "public")
            If res.snmpError Then
                DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "Failed to get defaultStartupItem"))
                errcount += 1
            ElseIf res.resultMessage <> """" & sCommand & """" Then
                res = .SNMPSet("enterprises.technovare.tnet300.player.defaultStartupItem.0", callerRo.ip, callerRo.port, "public", sCommand, ISNMPCommander.Type.StringValue)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "Failed to set defaultStartupItem"))
                    errcount += 1
                End If
                res = .SNMPSet("enterprises.technovare.tnet300.system.configSave.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.AutoDetect)
                If res.snmpError Then
                    DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "Failed to set configSave"))
                    errcount += 1
                End If
            End If

            If errcount <> 0 Then
                DoCommandCompleteErrorCallBack(callerRo, "one or more errors occurred")
            Else
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub

    ''since we cannot test file existance through SNMP we simply add the file
    ''to the filelist without any way to test file existance
    Private Function GetFilesOnPlayerNoWalk(ByVal IP As String, ByVal Port As Integer, ByRef fl As SmartFileList) As SNMPResult
        ' Reads fileName.N and fileSize.N for N = 0, 1, 2 and so on, until a name request is
        ' answered with snmp_unimplemented, which ends the listing with a no-error result. A
        ' non-empty size adds the entry; an empty or unimplemented size skips it and moves to the
        ' next index. Three consecutive failures of any other kind return that failing result.
        With m_SNMP
            Dim errflag As Boolean = False
            Dim SizeList As New List(Of Long)
            fl.Clear()
            Dim getTries As Integer
            errflag = False
            getTries = 3
            Dim tindex As Integer = 0
            Dim oidgetfilenames As String = ""
            Dim oidgetfilesizes As String = ""
            Dim filename As String = ""

            Do
                oidgetfilenames = "enterprises.technovare.tnet300.media.fileListingTable.dirListingEntry.fileName." & CStr(tindex)
                oidgetfilesizes = "enterprises.technovare.tnet300.media.fileListingTable.dirListingEntry.fileSize." & CStr(tindex)

                Dim res As SNMPResult
                '' Try to get filename
                res = .SNMPGet(oidgetfilenames, IP, Port, "public")
                If Not res.snmpError Then
                    getTries = 3
                    Dim val As String
                    val = res.resultMessage
                    If val.Length <> 0 Then
                        ' NUL characters are trimmed as well as quotes and spaces, so NUL padding
                        ' is removed from both ends of the name.
                        Dim name_trim_chars() As Char = {Chr(34), Chr(32), Chr(0)}
                        filename = val.Trim(name_trim_chars)
                    End If
                    '' Try to get filesize
                    Do
                        res = .SNMPGet(oidgetfilesizes, IP, Port, "public")
                        If Not res.snmpError Then
                            getTries = 3
                            val = res.resultMessage
                            If val.Length = 0 Then
                                '' we're done
                                Exit Do
                            End If
                            Dim size_trim_chars() As Char = {Chr(34), Chr(32), Chr(0)}
                            val = val.Trim(size_trim_chars)
                            If val.Length <> 0 Then
                                Dim fs As Long
                                fs = Convert.ToInt64(val)
                                fl.Add(filename, fs)
                            End If
                            ''we're done with this item, break out, examine next index
                            Exit Do
                        Else
                            If res.ErrorType = SNMPErrorType.snmp_unimplemented Then
                                ''we're done
                                Exit Do
                            End If
                            getTries -= 1
                            If getTries = 0 Then
                                errflag = True
                            End If
                        End If
                    Loop Until errflag
                    If errflag Then
                        Return res
                    Else
                        ''Get next index
                        tindex += 1
                    End If
                Else
                    If res.ErrorType = SNMPErrorType.snmp_unimplemented Then
                        ''we're done
                        Exit Do
                    End If
                    getTries -= 1
                    If getTries = 0 Then
                        errflag = True
                    End If
                End If
                If errflag Then
                    Return res
                End If
            Loop
            Return New SNMPResult("", SNMPErrorType.snmp_no_error)
        End With
    End Function


    ''' <summary>
    ''' Has the player send its log archive to the FTP address and waits for log_file.tar to appear
    ''' in the matching local folder. It then extracts the archive there and parses each extracted
    ''' file whose name starts with 'log' into one DTPlayerLog, sent as sc_transfer_logs before
    ''' success.
    ''' </summary>
    Private Sub cb_transfer_logs(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_transfer_logs = CType(callerRo.commandArgs, args_transfer_logs)

        With m_SNMP
            ' Both paths are built before the empty-argument check, and that check looks at the
            ' raw arguments rather than the combined paths.
            Dim ftp_path As String = args.ftp_address & "/" & args.PlayerID
            Dim ftp_local_path As String = args.ftp_local_path & "\" & args.PlayerID

            If args.ftp_local_path.Length = 0 OrElse args.ftp_address.Length = 0 Then
                DoCommandCompleteErrorCallBack(callerRo, "Invalid ftp server address or path")
                Exit Sub
            End If

            Try
                Dim createDir As Boolean = False
                If Directory.Exists(ftp_local_path) = False Then
                    Directory.CreateDirectory(ftp_local_path)
                End If
            Catch ex As Exception
                DoCommandCompleteErrorCallBack(callerRo, "Error creating directory: " & vbCrLf & ex.Message)
                Exit Sub
            End Try

            '' delete any existing files in the local directory before getting new ones

            Dim logfiles As List(Of String)

            ' Old log* files, including any earlier log_file.tar, are deleted first so the wait
            ' below finds the new archive rather than a stale one. Deletion failures are ignored.
            logfiles = GetLogFiles(ftp_local_path)

            For Each fname In logfiles
                Try
                    If File.Exists(fname) Then
                        File.Delete(fname)
                    End If
                Catch ex As Exception
                End Try
            Next


            Dim rv As SNMPResult
            ' The wait below can only succeed if ftp_address/PlayerID and ftp_local_path\PlayerID
            ' refer to the same folder, seen from the player and from this machine.
            rv = .SNMPSet("enterprises.technovare.tnet300.system.transferLog.0", callerRo.ip, callerRo.port, "public", ftp_path, ISNMPCommander.Type.StringValue)
            If rv.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "transferLog failed")
                Exit Sub
            End If
            Dim local_base_name As String = ftp_local_path & "\log_file.tar"

            Dim log_stream As Stream = Nothing
            Dim tar As TarArchive

            ' Polls once a second for up to 30 s and checks for hard cancel on each pass. Finding
            ' the file leaves the loop with Exit Do, and running out of time ends the command.
            Dim tc As Integer = 30 '' maximum wait of 30 seconds
            Do
                Try
                    '' Test to see if the file exists yet
                    If Not IO.File.Exists(local_base_name) Then
                        Thread.Sleep(1000)
                        tc = tc - 1
                        If tc = 0 Then
                            DoCommandCompleteErrorCallBack(callerRo, "Log file not found")
                            Exit Sub
                        End If
                    Else
                        'Log_file exists
                        Exit Do
                    End If

                Catch ex As Exception
                    Thread.Sleep(1000)
                    tc = tc - 1
                    If tc = 0 Then
                        DoCommandCompleteErrorCallBack(callerRo, "Log file not found")
                        Exit Sub
                    End If
                End Try
                If TestCanceled(callerRo) Then
                    DoCommandCompleteErrorCallBack(callerRo, "Command canceled")
                    Exit Sub
                End If

            Loop Until tc = 0


            ''Give copying time to complete if any
            Thread.Sleep(1000)

            ' Opening can fail while the file is still being written, so extraction gets five
            ' attempts one second apart. The stream is closed after each attempt, and the last
            ' failure reports the exception message.
            tc = 5
            Do
                Try
                    log_stream = New FileStream(local_base_name, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Dim fileParents As String = Path.GetDirectoryName(local_base_name)
                    ExtractTarContents(log_stream, fileParents)

                    tc = 0
                Catch ex As Exception
                    Thread.Sleep(1000)
                    tc = tc - 1
                    If tc = 0 Then
                        If Not IsNothing(log_stream) Then
                            log_stream.Close()
                        End If
                        DoCommandCompleteErrorCallBack(callerRo, "Failed to extract logs: " & ex.Message)
                        Exit Sub
                    End If

                End Try
                If Not IsNothing(log_stream) Then
                    log_stream.Close()
                End If
            Loop Until tc = 0

            Dim filelist As List(Of String)
            filelist = GetLogFiles(ftp_local_path)
            Dim logf As New LogFile
            Dim dataStruct As New DTPlayerLog
            ' The tar itself is skipped, and dataStruct is shared across all files. The first
            ' parse failure ends the command and discards what was parsed so far.
            For Each fname In filelist
                If fname.Contains(".tar") Then
                    Continue For
                End If
                If Not logf.PLParseToDT(fname, dataStruct, args.PlayerID, args.PlayerName) Then
                    DoCommandCompleteErrorCallBack(callerRo, "Log parse error")
                    Exit Sub
                End If
            Next
            DoStatusCallBack(callerRo, StatusCode.sc_transfer_logs, New es_transfer_logs(dataStruct))
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    'returns true if the command was found and canceled,
    'returns false otherwise
    Public Function CancelCommand(ByVal playerIP As String, ByVal PlayerPort As Integer) As Boolean
        Dim bRes As Boolean = False
        ' Port 0 is normalized to 161 as in Command, so the same pair matches the stored request.
        ' Only active requests are marked, so a queued command for the player is unaffected and
        ' still runs later.
        If PlayerPort = 0 Then
            PlayerPort = 161
        End If
        SyncLock objLock
            For Each ro As RequestObj In m_ActiveRequests
                If ro.ip = playerIP AndAlso ro.port = PlayerPort Then
                    If Not m_CanceledRequests.Contains(ro) Then
                        m_CanceledRequests.Add(ro)
                        bRes = True
                    End If
                End If
            Next
        End SyncLock
        Return bRes
    End Function

    ''' <summary>
    ''' Polled by handlers and wait loops between steps. A cancel mark has no effect until one of
    ''' those checks runs.
    ''' </summary>
    Private Function TestCanceled(ByVal ro As RequestObj) As Boolean
        Dim bCanceled As Boolean = False
        SyncLock objLock
            If m_CanceledRequests.Contains(ro) Then
                bCanceled = True
            End If
        End SyncLock
        Return bCanceled
    End Function

    ' Check to see if player is already active.
    ' This check must come BEFORE when the command is added to the
    ' active request list
    Private Function CheckBusy(ByVal Ip As String, ByVal Port As Integer) As Boolean
        ' Reads m_ActiveRequests without locking, so its answer is only reliable while the caller
        ' holds objLock, as Command does.
        Dim bBusy As Boolean = False
        For Each ro As RequestObj In m_ActiveRequests
            If ro.ip = Ip AndAlso ro.port = Port Then
                bBusy = True
                Exit For
            End If
        Next
        Return bBusy
    End Function

    ''' <summary>
    ''' Releases a finished request. It removes the request from the active, hard-cancel and
    ''' soft-cancel lists so no stale mark remains, and takes the first queued request for the same
    ''' player off the queue. The restart happens after the lock is released and after the sc_test
    ''' callback, by passing the request back through Command with DiscardIfBusy False. If another
    ''' request took the player in between, the restarted one is queued again rather than lost.
    ''' </summary>
    Private Sub RemoveActiveRequest(ByRef ro As RequestObj)
        Dim activeCount As Integer = 0
        Dim canceledCount As Integer = 0
        Dim queuedCount As Integer = 0
        Dim QueuedroToRestart As RequestObj = Nothing
        Dim bRestartQueued As Boolean = False
        SyncLock objLock
            m_ActiveRequests.Remove(ro)
            If m_CanceledRequests.Contains(ro) Then
                m_CanceledRequests.Remove(ro)
            End If
            If m_SoftCanceledRequests.Contains(ro) Then
                m_SoftCanceledRequests.Remove(ro)
            End If
            ' look for queued command
            For Each qro As RequestObj In m_PlayerQueuedCommands
                ' The first match in list order wins, so queued commands for one player run in
                ' arrival order.
                If qro.ip = ro.ip AndAlso qro.port = ro.port Then
                    QueuedroToRestart = qro
                    bRestartQueued = True
                    Exit For
                End If
            Next
            If bRestartQueued Then
                m_PlayerQueuedCommands.Remove(QueuedroToRestart)
            End If
            activeCount = m_ActiveRequests.Count
            canceledCount = m_CanceledRequests.Count
            queuedCount = m_PlayerQueuedCommands.Count
        End SyncLock

        Dim status As String = ""
        If bRestartQueued Then
            status = "removed active request and executed queued command(active:" & CStr(activeCount) & " cancel:" & CStr(canceledCount) & " queued:" & CStr(queuedCount) & ")"
        Else
            status = "removed active request(active:" & CStr(activeCount) & " cancel:" & CStr(canceledCount) & " queued:" & CStr(queuedCount) & ")"
        End If
        ' This sc_test goes to the finished request's callback, after that request's completion
        ' callback.
        DoStatusCallBack(ro, StatusCode.sc_test, New es_test(status))
        If bRestartQueued Then
            Command(QueuedroToRestart, False)
        End If
    End Sub

    ''' <summary>
    ''' Returns the full paths of top-level files whose names start with 'log', which includes
    ''' log_file.tar. A missing folder or a failed listing gives an empty list.
    ''' </summary>
    Private Function GetLogFiles(ByVal dirname As String) As List(Of String)
        Dim filename As String = dirname
        Dim filelist As New List(Of String)

        If Directory.Exists(filename) = False Then
            ''no directory so return empty list
            Return filelist
        End If

        Dim filePath As String = ""
        Dim Dir As System.IO.DirectoryInfo
        Dim DirInfo As System.IO.FileInfo()
        Dim file As System.IO.FileInfo
        Try
            Dir = New DirectoryInfo(filename)
            DirInfo = Dir.GetFiles("log*", SearchOption.TopDirectoryOnly)

            For Each file In DirInfo
                '  file path
                filelist.Add(file.FullName)
            Next

        Catch ex As Exception
            ''directory does not exist, or no files in directory
        End Try
        Return filelist
    End Function

    ''' <summary>
    ''' Extracts each tar entry under destDir using SharpZipLib's TarInputStream. Entry names are
    ''' converted to local separators and resolved with GetFullPath, and only targets inside baseDir
    ''' are written. For example, with baseDir 'C:\L\' an entry '../x' resolves to 'C:\x' and is
    ''' skipped. Existing files are overwritten and missing parent folders are created.
    ''' </summary>
    Private Sub ExtractTarContents(ByVal tarStream As Stream, ByVal destDir As String)
        ' The trailing separator stops the prefix test from accepting a sibling folder such as
        ' 'C:\Logs2' for a base of 'C:\Logs'.
        Dim baseDir As String = Path.GetFullPath(destDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim tis As New TarInputStream(tarStream)
        Dim entry As TarEntry = tis.GetNextEntry()
        While entry IsNot Nothing
            Dim entryName As String = entry.Name.Replace("/"c, Path.DirectorySeparatorChar).TrimStart(Path.DirectorySeparatorChar)
            Dim target As String = Path.GetFullPath(Path.Combine(baseDir, entryName))
            ' The comparison ignores case, matching how Windows file systems compare paths.
            If target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
                If entry.IsDirectory Then
                    Directory.CreateDirectory(target)
                Else
                    Dim parentDir As String = Path.GetDirectoryName(target)
                    If Not Directory.Exists(parentDir) Then
                        Directory.CreateDirectory(parentDir)
                    End If
                    Using outStream As New FileStream(target, FileMode.Create, FileAccess.Write)
                        tis.CopyEntryContents(outStream)
                    End Using
                End If
            End If
            entry = tis.GetNextEntry()
        End While
    End Sub

    ''' <summary>
    ''' A snapshot of the three list sizes taken in one lock hold. The numbers may be out of date as
    ''' soon as the method returns.
    ''' </summary>
    Public Sub GetRequestCounts(ByRef active As Integer, ByRef queued As Integer, ByRef canceled As Integer)
        SyncLock objLock
            active = m_ActiveRequests.Count
            queued = m_PlayerQueuedCommands.Count
            canceled = m_CanceledRequests.Count
        End SyncLock
    End Sub

    ''' <summary>
    ''' Drops waiting commands without any callback to them. Running commands are not affected.
    ''' </summary>
    Public Sub ClearQueuedCommands()
        SyncLock objLock
            If m_PlayerQueuedCommands.Count Then
                m_PlayerQueuedCommands.Clear()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Creates the four request lists and the SNMP commander for the chosen library, then fills the
    ''' resolution table with keys 0 through 68. Initialize must still be called before commands
    ''' run.
    ''' </summary>
    Public Sub New(Optional snmpLibrary As SNMPLib = SNMPLib.NTW)
        m_ActiveRequests = New List(Of RequestObj)
        m_CanceledRequests = New List(Of RequestObj)
        m_SoftCanceledRequests = New List(Of RequestObj)
        m_PlayerQueuedCommands = New List(Of RequestObj)
        m_snmpLibrary = snmpLibrary
        Select Case snmpLibrary
            Case SNMPLib.STANDARD
                m_SNMP = New SNMPCommander
            Case SNMPLib.NTW
                m_SNMP = New SNMPCommanderNTW
            Case SNMPLib.SIMULATOR
                m_SNMP = New SNMPCommanderSIMULATOR
            Case Else
                m_SNMP = New SNMPCommanderNTW
        End Select

        mResolutionToString = New Dictionary(Of Integer, String)
        mResolutionToString.Add(0, "VESA (1600x1200x60)")
        mResolutionToString.Add(1, "RGB (1360x768x60)")
        mResolutionToString.Add(2, "RGB (1280x1024x60)")
        mResolutionToString.Add(3, "RGB (1280x768x60)")
        mResolutionToString.Add(4, "RGB (1024x768x60)")
        mResolutionToString.Add(5, "RGB (800x600x60)")
        mResolutionToString.Add(6, "RGB (1080i50)")
        mResolutionToString.Add(7, "HDMI (1080i50)")
        mResolutionToString.Add(8, "HDMI (1080p60)")
        mResolutionToString.Add(9, "HDMI (1080i60)")
        mResolutionToString.Add(10, "HDMI (720p60)")
        mResolutionToString.Add(11, "HDMI (480p60)")
        mResolutionToString.Add(12, "HDMI (480i60)")
        mResolutionToString.Add(13, "HDMI (720p50)")
        mResolutionToString.Add(14, "HDMI (576p50)")
        mResolutionToString.Add(15, "HDMI (640x480p59)")
        mResolutionToString.Add(16, "HDMI (640x480p60)")
        mResolutionToString.Add(17, "HDMI (480p59)")
        mResolutionToString.Add(18, "HDMI (720p59)")
        mResolutionToString.Add(19, "HDMI (1080i59)")
        mResolutionToString.Add(20, "HDMI_VESA (800x600x60)")
        mResolutionToString.Add(21, "HDMI_VESA (1024x768x60)")
        mResolutionToString.Add(22, "HDMI_VESA (1280x768x60)")
        mResolutionToString.Add(23, "HDMI_VESA (1280x1024x60)")
        mResolutionToString.Add(24, "HDMI_VESA (1360x768x60)")
        mResolutionToString.Add(25, "HDMI_VESA (1600x1200x60)")
        mResolutionToString.Add(26, "HDMI (2880x240p60)")
        mResolutionToString.Add(27, "HDMI (1440x480p59)")
        mResolutionToString.Add(28, "HDMI (1440x480p60)")
        mResolutionToString.Add(29, "HDMI (1080p59)")
        mResolutionToString.Add(30, "HDMI (720x288p50)")
        mResolutionToString.Add(31, "HDMI (2880x576i50)")
        mResolutionToString.Add(32, "HDMI (2880x288p50)")
        mResolutionToString.Add(33, "HDMI (1440x576i50)")
        mResolutionToString.Add(34, "HDMI (1080p50)")
        mResolutionToString.Add(35, "HDMI (1080p23)")
        mResolutionToString.Add(36, "HDMI (1080p24)")
        mResolutionToString.Add(37, "HDMI (1080p25)")
        mResolutionToString.Add(38, "HDMI (1080p29)")
        mResolutionToString.Add(39, "HDMI (1080p30)")
        mResolutionToString.Add(40, "HDMI (2880x480p59)")
        mResolutionToString.Add(41, "HDMI (2880x480p60)")
        mResolutionToString.Add(42, "HDMI (2880x576p50)")
        mResolutionToString.Add(43, "HDMI (1080i50_1250)")
        mResolutionToString.Add(44, "HDMI (1080i100)")
        mResolutionToString.Add(45, "HDMI (720p100)")
        mResolutionToString.Add(46, "HDMI (576p100)")
        mResolutionToString.Add(47, "HDMI (576i100)")
        mResolutionToString.Add(48, "HDMI (1080i119)")
        mResolutionToString.Add(49, "HDMI (1080i120)")
        mResolutionToString.Add(50, "Component (1080p60)")
        mResolutionToString.Add(51, "Component (1080i60)")
        mResolutionToString.Add(52, "Component (720p60)")
        mResolutionToString.Add(53, "Component (480p60)")
        mResolutionToString.Add(54, "Component (480i60)")
        mResolutionToString.Add(55, "Component (720p119)")
        mResolutionToString.Add(56, "Component (720p120)")
        mResolutionToString.Add(57, "Component (480i119)")
        mResolutionToString.Add(58, "Component (480i120)")
        mResolutionToString.Add(59, "Component (480p240)")
        mResolutionToString.Add(60, "Component (1080p50)")
        mResolutionToString.Add(61, "Component (1080i50)")
        mResolutionToString.Add(62, "Component (720p50)")
        mResolutionToString.Add(63, "Component (576p50)")
        mResolutionToString.Add(64, "Component (720x288p50)")
        mResolutionToString.Add(65, "Component (2880x576i50)")
        mResolutionToString.Add(66, "Component (2880x288p50)")
        mResolutionToString.Add(67, "Component (1440x576p50)")
        mResolutionToString.Add(68, "Composite")
    End Sub

    ''' <summary>
    ''' With useCCMServer False, the playlist text is written to server_local_directory\filename,
    ''' replacing any existing file. With useCCMServer True, the method returns an error once the
    ''' address check passes. Both modes need a non-empty server_address, and the file mode also
    ''' needs a local directory.
    ''' </summary>
    Private Function CreateAndCopyPlayList(ByVal adpl As args_download_playlists, ByVal filename As String, ByVal pldata As String) As ResultObj
        Dim bUseFTP As Boolean = Not (adpl.useCCMServer)

        If adpl.server_local_directory.Length = 0 Then
            If bUseFTP Then
                Return New ResultObj(True, "Invalid server path, cannot write " & filename)
            End If
        End If


        If adpl.server_address.Length = 0 Then
            Return New ResultObj(True, "Invalid CCM server address, cannot write " & filename)
        End If
        If bUseFTP Then
            Dim bWriteTest As Boolean
            Dim localfilepath As String = adpl.server_local_directory & "\" & filename

            bWriteTest = False
            '' try to create and write the playlist to the local server
            Try
                Using streamwriter As New StreamWriter(localfilepath, False)
                    streamwriter.Write(pldata)
                    streamwriter.Close()
                End Using
                bWriteTest = True
            Catch ex As Exception
                Return New ResultObj(True, "Error writing media playlist file")
            End Try
        Else
            Return New ResultObj(True, "CCM Server not supported for PlayerMP400Av2")
        End If
        Return New ResultObj(False, "")
    End Function


    ''' <summary>
    ''' Example: counter value 7 gives '0007' and 1234 gives '0034'. After the Integer counter wraps
    ''' to a negative value, Math.Abs keeps the result non-negative: -2147483648 Mod 100 is -48,
    ''' returned as '0048'.
    ''' </summary>
    Private Function GenerateTemporaryID() As String
        Dim lTick As Integer = Threading.Interlocked.Increment(m_Counter)
        Return String.Format("{0:0000}", Math.Abs(lTick Mod 100))
    End Function

    ''' <summary>
    ''' Triggers the transfer and waits as cb_transfer_logs does, but instead of extracting, it only
    ''' confirms the archive can be opened for reading. It then copies the archive to
    ''' log_repository\PlayerID\logfile_&lt;timestamp&gt;.tar. File.Copy does not overwrite, so a
    ''' second run within the same second fails with a copy error.
    ''' </summary>
    Private Sub cb_quick_transfer_logs(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_quick_transfer_logs = CType(callerRo.commandArgs, args_quick_transfer_logs)

        With m_SNMP
            Dim ftp_path As String = args.ftp_address & "/" & args.PlayerID
            Dim ftp_local_path As String = args.ftp_local_path & "\" & args.PlayerID

            If args.ftp_local_path.Length = 0 OrElse args.ftp_address.Length = 0 Then
                DoCommandCompleteErrorCallBack(callerRo, "Invalid ftp server address or path")
                Exit Sub
            End If
            If args.log_repository.Length = 0 Then
                DoCommandCompleteErrorCallBack(callerRo, "Invalid log repository path")
                Exit Sub
            End If

            Try
                Dim createDir As Boolean = False
                If Directory.Exists(ftp_local_path) = False Then
                    Directory.CreateDirectory(ftp_local_path)
                End If
            Catch ex As Exception
                DoCommandCompleteErrorCallBack(callerRo, "Error creating directory: " & vbCrLf & ex.Message)
                Exit Sub
            End Try

            '' delete any existing files in the local directory before getting new ones

            Dim logfiles As List(Of String)

            logfiles = GetLogFiles(ftp_local_path)

            For Each fname In logfiles
                Try
                    If File.Exists(fname) Then
                        File.Delete(fname)
                    End If
                Catch Ex As Exception

                End Try
            Next


            Dim rv As SNMPResult
            rv = .SNMPSet("enterprises.technovare.tnet300.system.transferLog.0", callerRo.ip, callerRo.port, "public", ftp_path, ISNMPCommander.Type.StringValue)
            If rv.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "transferLog failed")
                Exit Sub
            End If
            Dim local_base_name As String = ftp_local_path & "\log_file.tar"

            Dim log_stream As Stream = Nothing

            Dim tc As Integer = 30 '' maximum wait of 30 seconds
            Do
                Try
                    '' Test to see if the file exists yet
                    If Not IO.File.Exists(local_base_name) Then
                        Thread.Sleep(1000)
                        tc = tc - 1
                        If tc = 0 Then
                            DoCommandCompleteErrorCallBack(callerRo, "Log file not found")
                            Exit Sub
                        End If
                    Else
                        'Log_file exists
                        Exit Do
                    End If

                Catch ex As Exception
                    Thread.Sleep(1000)
                    tc = tc - 1
                    If tc = 0 Then
                        DoCommandCompleteErrorCallBack(callerRo, "Log file not found")
                        Exit Sub
                    End If
                End Try
                If TestCanceled(callerRo) Then
                    DoCommandCompleteErrorCallBack(callerRo, "Command canceled")
                    Exit Sub
                End If

            Loop Until tc = 0


            ''Give copying time to complete if any
            Thread.Sleep(1000)

            ' The open succeeds only once the writer has released the file. The stream is closed
            ' at once, because only the copy below uses the file.
            tc = 5
            Do
                Try
                    log_stream = New FileStream(local_base_name, FileMode.Open, FileAccess.Read, FileShare.Read)
                    tc = 0
                Catch ex As Exception
                    Thread.Sleep(1000)
                    tc = tc - 1
                    If tc = 0 Then
                        DoCommandCompleteErrorCallBack(callerRo, "Failed to extract logs: " & ex.Message)
                        Exit Sub
                    End If

                End Try
                If Not IsNothing(log_stream) Then
                    log_stream.Close()
                End If
            Loop Until tc = 0


            Dim tar_dest As String = args.log_repository & "\" & args.PlayerID

            Dim bdir As Boolean
            Try
                bdir = False
                If Directory.Exists(tar_dest) = False Then
                    Directory.CreateDirectory(tar_dest)
                End If
            Catch ex As Exception
                DoCommandCompleteErrorCallBack(callerRo, "Error creating directory in log repository: " & vbCrLf & ex.Message)
                Exit Sub
            End Try


            Dim sourceName As String = local_base_name
            ' The timestamp from GenerateTimeStamp makes each copy name distinct down to the
            ' second.
            Dim destName As String = String.Format("{0}/logfile_{1}.tar", tar_dest, GenerateTimeStamp())

            Try
                File.Copy(sourceName, destName)
            Catch ex As Exception
                DoCommandCompleteErrorCallBack(callerRo, "Failed to copy log file: " & vbCrLf & ex.Message)
                Exit Sub
            End Try

            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    Private Function GenerateUniqueID() As String
        Dim t As Date
        t = Now
        Dim times As Long
        times = t.Ticks
        times = times / 100000

        Dim uid As String
        uid = String.Format("{0:x12}", times)
        Return uid
    End Function

    ''' <summary>
    ''' Switches the library only when no request is active, queued or hard-canceled, and returns
    ''' False otherwise. If Initialize has already run, the new commander is given the stored MIB
    ''' directory.
    ''' </summary>
    Public Function SetSNMPLib(ByVal snmpLibrary As SNMPLib) As Boolean
        Dim ac, qc, cc As Integer
        Call GetRequestCounts(ac, qc, cc)
        If ac = 0 AndAlso qc = 0 AndAlso cc = 0 Then
            Select Case snmpLibrary
                Case SNMPLib.STANDARD
                    m_SNMP = New SNMPCommander
                Case SNMPLib.NTW
                    m_SNMP = New SNMPCommanderNTW
                Case SNMPLib.SIMULATOR
                    m_SNMP = New SNMPCommanderSIMULATOR
            End Select
            m_snmpLibrary = snmpLibrary
            If m_bInitialized Then
                m_SNMP.LoadMIBDirectory(m_MIBDirectory)
            End If
            Return True
        End If
        Return False
    End Function

    Public Function GetSNMPLib() As SNMPLib
        Return m_snmpLibrary
    End Function


    ''' <summary>
    ''' Polls currentItemBeingPlayed up to twice. A first poll that shows something playing
    ''' completes at once. If the first poll shows nothing playing or fails, the handler sleeps
    ''' waitSeconds, polls again and treats the second result as final. Video is taken from the
    ''' second entry, or from the first when only the first reports a video file.
    ''' </summary>
    Private Sub cb_smart_check_current_status(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_smart_check_current_status = CType(callerRo.commandArgs, args_smart_check_current_status)

        With m_SNMP
            Dim cs As New es_smart_check_current_status
            For i = 0 To 1
                Dim res As SNMPResult
                res = .SNMPGet("enterprises.technovare.tnet300.player.currentItemBeingPlayed.0", callerRo.ip, callerRo.port, "public")
                If Not res.snmpError Then
                    Dim cid1 As New CurrentItemData
                    Dim cid2 As New CurrentItemData
                    ParseCurrentItemString(res.resultMessage, cid1, cid2)
                    If CodeToString(cid1.StateCode) = "PlayingBrowserFile" Then
                        cs.BrowserPlaying = True
                        cs.BrowserURL = cid1.ItemName
                    End If

                    If CodeToString(cid2.StateCode) = "PlayingVideoFile" Then
                        cs.VideoPlaying = True
                        cs.VideoFile = cid2.ItemName
                    ElseIf CodeToString(cid1.StateCode) = "PlayingVideoFile" Then
                        cs.VideoPlaying = True
                        cs.VideoFile = cid1.ItemName
                    End If

                    If cs.BrowserPlaying Or cs.VideoPlaying Then
                        cs.player_state = PlayerState.PSVideoOn
                    Else
                        cs.player_state = PlayerState.PSVideoOff
                    End If

                    '' wait before checking for player off result the 1st time
                    If cs.player_state = PlayerState.PSVideoOff AndAlso i = 0 Then
                        ' Only a not-playing first result, or a failed first poll, leads to the
                        ' second poll. The flags in cs are all still False at that point, so
                        ' nothing stale carries over.
                        System.Threading.Thread.Sleep(args.waitSeconds * 1000)
                        Continue For
                    Else
                        DoStatusCallBack(callerRo, StatusCode.sc_smart_check_current_status, cs)
                        DoCommandCompleteSuccessCallBack(callerRo)
                        Exit For
                    End If
                Else
                    If i = 0 Then
                        System.Threading.Thread.Sleep(args.waitSeconds * 1000)
                    Else
                        cs.player_state = PlayerState.PSNoComm
                        DoStatusCallBack(callerRo, StatusCode.sc_smart_check_current_status, cs)
                        DoCommandCompleteErrorCallBack(callerRo, "currentItemBeingPlayed command failed, " & res.resultMessage)
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Frees space only when needed, then downloads FL_download as cb_download_file_list does.
    ''' Example with the defaults: limits of 500,000 and 100,000 and files totalling 250,000,000
    ''' (250,000). A free value of 600,000 triggers cleanup because 250,000 &gt;= 100,000. If
    ''' 400,000 is free afterwards, the download proceeds, since 250,000 is not above 300,000.
    ''' </summary>
    Private Sub cb_cleanup_disk_and_download(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_cleanup_disk_and_download = CType(callerRo.commandArgs, args_cleanup_disk_and_download)
        With m_SNMP
            Dim overall_errors As Integer = 0
            Dim numretries As Integer = 1
            Dim FLdeletedfiles As New SmartFileList

            ''Check to see if we have enough room on the filesystem for the files
            Dim res As SNMPResult = .SNMPGet("enterprises.technovare.tnet300.media.freeSpace.0", callerRo.ip, callerRo.port, "public")
            If res.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to get player free space, " & res.resultMessage)
                Exit Sub
            End If
            Dim player_free_space As Long = CLng(res.resultMessage)

            Dim bytesize As Long
            ' CLng rounds the quotient half to even, so a total of 2,500 becomes 2.
            bytesize = CLng(args.FL_download.TotalFileSize / 1000)
            Dim availableSize As Long
            availableSize = args.MinimumFreeMB * 1000
            Dim absoluteMinSize As Long
            absoluteMinSize = args.AbsoluteMinimumFreeMB * 1000

            '' Are we NOT under the limit...
            If player_free_space <= availableSize OrElse bytesize >= (player_free_space - availableSize) Then

                ' Cleanup runs when free space is already at or below the minimum, or when the
                ' download would leave less than the minimum. Every FL_delete entry is tried, and
                ' each failure is reported individually.
                Dim fname As String
                For Each finfo As SmartFileItem In args.FL_delete.List
                    fname = finfo.Name
                    Dim res2 As SNMPResult
                    res2 = .SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", callerRo.ip, callerRo.port, "public", fname, ISNMPCommander.Type.StringValue)
                    If res2.snmpError Then
                        DoStatusCallBack(callerRo, StatusCode.sc_command_error, New es_command_error(callerRo.cmd_name, "deleteMediaFile failed for " & finfo.Name))
                    Else
                        FLdeletedfiles.Add(finfo.Name, finfo.Size)
                    End If
                Next

                DoStatusCallBack(callerRo, StatusCode.sc_deleted_files, New es_deleted_files(FLdeletedfiles))

                ''Wait for player to delete files
                System.Threading.Thread.Sleep(15000)

                ' Free space is read again only after a 15 s pause that gives the player time to
                ' finish deleting.
                res = .SNMPGet("enterprises.technovare.tnet300.media.freeSpace.0", callerRo.ip, callerRo.port, "public")
                If res.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to get player free space, " & res.resultMessage)
                    Exit Sub
                End If
                player_free_space = CLng(res.resultMessage)

                ' After cleanup the lower absolute minimum applies, and the download is refused
                ' only if it would leave less than that.
                If player_free_space < absoluteMinSize OrElse bytesize > (player_free_space - absoluteMinSize) Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Not enough free space for download, " & res.resultMessage)
                    Exit Sub
                End If
            End If

            Dim targetfilepath As String = ""

            Dim bFirstFile As Boolean = True
            For Each finfo As SmartFileItem In args.FL_download.List

                ''Test for cancel after last download was complete
                If TestCanceledAfterDownloadComplete(callerRo) Then
                    DoCommandCompleteErrorCallBack(callerRo, "command canceled before downloading next file")
                    Exit Sub
                End If

                If Not bFirstFile Then
                    Threading.Thread.Sleep(5000)
                Else
                    bFirstFile = False
                    Thread.Sleep(1000)
                End If

                If args.bIncludePathforDownload Then
                    Dim oid As String
                    oid = finfo.FullName.Replace("\", "/")
                    targetfilepath = args.server_address & "/" & oid
                Else
                    targetfilepath = args.server_address & "/" & finfo.Name
                End If

                Dim setres As SNMPResult
                For i = 0 To numretries
                    setres = .SNMPSet("enterprises.technovare.tnet300.media.storeVideoFile.0", callerRo.ip, callerRo.port, "public", targetfilepath, ISNMPCommander.Type.StringValue)
                    If Not setres.snmpError Then
                        Exit For
                    Else
                        If i = numretries Then
                            DoCommandCompleteErrorCallBack(callerRo, "ERROR: storeVideoFile failed, " & setres.resultMessage)
                            Exit Sub
                        Else
                            Thread.Sleep(5000)
                        End If
                    End If
                Next

                DoStatusCallBack(callerRo, StatusCode.sc_download_started, New es_download_started(finfo.FullName, finfo.Name))
                Dim err As String
                err = ""
                If WaitTransfer(callerRo, err) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_file_downloaded, New es_file_downloaded(finfo.FullName, finfo.Name, finfo.Size))
                Else
                    DoStatusCallBack(callerRo, StatusCode.sc_file_download_error, New es_file_download_error(finfo.FullName, finfo.Name, err))
                    overall_errors += 1
                End If
                If TestCanceled(callerRo) Then
                    DoCommandCompleteErrorCallBack(callerRo, "command canceled")
                    Exit Sub
                End If
            Next
            If overall_errors <> 0 Then
                DoCommandCompleteErrorCallBack(callerRo, "One or more errors occurred during download")
            Else
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Soft cancel is accepted only for cleanup_disk_and_download and download_file_list. The
    ''' method returns False for any other running command, or when the mark is already set.
    ''' </summary>
    Public Function CancelAfterDownloadComplete(ByVal playerIP As String, ByVal PlayerPort As Integer) As Boolean
        Dim bRes As Boolean = False
        If PlayerPort = 0 Then
            PlayerPort = 161
        End If
        SyncLock objLock
            For Each ro As RequestObj In m_ActiveRequests
                If ro.ip = playerIP AndAlso ro.port = PlayerPort Then
                    If ro.cmd_name = [Enum].GetName(GetType(Commands), Commands.cleanup_disk_and_download) OrElse ro.cmd_name = [Enum].GetName(GetType(Commands), Commands.download_file_list) Then
                        If Not m_SoftCanceledRequests.Contains(ro) Then
                            m_SoftCanceledRequests.Add(ro)
                            bRes = True
                        End If
                    End If
                End If
            Next
        End SyncLock
        Return bRes
    End Function

    ''' <summary>
    ''' Checked only before a new file starts, never inside WaitTransfer, so a transfer already in
    ''' progress runs to its end.
    ''' </summary>
    Private Function TestCanceledAfterDownloadComplete(ByVal ro As RequestObj) As Boolean
        Dim bCanceled As Boolean = False
        SyncLock objLock
            If m_SoftCanceledRequests.Contains(ro) Then
                bCanceled = True
            End If
        End SyncLock
        Return bCanceled
    End Function


    ''' <summary>
    ''' Starts a format of the given mediaType. With bWaitForCompletion, it waits for the finished
    ''' state, waits 3 s, reboots and reports 100 % with rebooting set. It then waits about 42 s
    ''' before success, checking for hard cancel every 2 s.
    ''' </summary>
    Private Sub cb_format_media(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_format_media = CType(callerRo.commandArgs, args_format_media)
        With m_SNMP
            Dim sn As SNMPResult
            sn = .SNMPSet("enterprises.technovare.tnet300.system.FormatMedia.0", callerRo.ip, callerRo.port, "public", args.mediaType, ISNMPCommander.Type.IntegerValue)
            If sn.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set system.FormatMedia")
                Exit Sub
            End If

            If args.bWaitForCompletion Then
                Dim err As String = ""
                If WaitFormatMedia(callerRo, err, args.bReportProgress, False) Then
                    Dim x As Integer
                    For x = 1 To 3
                        Thread.Sleep(1000)
                    Next
                    sn = .SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                    If sn.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "failed to reboot")
                        Exit Sub
                    End If
                    DoStatusCallBack(callerRo, StatusCode.sc_format_media_progress, New es_format_media_progress(True, 100, True))

                    ' 21 iterations of 2 s each, with a hard-cancel check on every iteration.
                    For x = 0 To 20  'approximately 40 seconds
                        Thread.Sleep(2000)

                        If TestCanceled(callerRo) Then
                            err = "Firmware upgrade canceled during reboot"
                            DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)

                            Exit Sub
                        End If
                    Next

                    DoCommandCompleteSuccessCallBack(callerRo)
                Else
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                    Exit Sub
                End If
            Else
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Polls mediaStatus after each sleep and reads the state from character 10 of the reply. '7'
    ''' resets the three-poll allowance and may report progress, and 'B' is success. '0', '1' and
    ''' '9' set a message but keep polling, so three such replies in a row fail with that message.
    ''' The reply must be at least 11 characters long. Cancel only stops the waiting; nothing is
    ''' written to the player.
    ''' </summary>
    Private Function WaitFormatMedia(ByVal ro As RequestObj, ByRef err As String, ByVal reportProgress As Boolean, ByVal FastMode As Boolean) As Boolean
        Dim sError As Boolean = False
        Dim maxcount As Integer
        With m_SNMP
            maxcount = 3
            Dim bSuccessfulDownload As Boolean = False

            Dim getErrorCount As Integer = 3

            Do
                Try
                    If FastMode Then
                        Thread.Sleep(5000)
                    Else
                        Thread.Sleep(15000)
                    End If
                Catch ex1 As Threading.ThreadInterruptedException
                Catch ex As Exception

                End Try
                Dim res As SNMPResult = .SNMPGet("enterprises.technovare.tnet300.system.mediaStatus.0", ro.ip, ro.port, "public")
                If Not res.snmpError Then
                    getErrorCount = 3

                    '' character 10 holds the media state, characters 8 and 9 the format progress in hex
                    Select Case (res.resultMessage(10))
                        Case "0"c
                            err = "Format never started"
                        Case "1"c
                            err = "Format never started"

                        Case "2"c
                            err = "Hard drive not present"
                            sError = True
                        Case "3"c
                            err = "Hard drive primary key invalid"
                            sError = True
                        Case "4"c
                            err = "Hard drive off with file system error"
                            sError = True
                        Case "5"c
                            err = "Hard drive secondary key invalid"
                            sError = True
                        Case "6"c
                            err = "Hard drive format failed"
                            sError = True
                        Case "7"c
                            ' In progress: resetting the allowance lets a long format continue as
                            ' long as each poll shows this state. Characters 8 and 9 go to
                            ' ConvertUtil.HexCharArrayToInteger to get the percent.
                            maxcount = 3
                            If reportProgress Then
                                Dim x As Integer
                                Dim x2(1) As Char
                                x2(0) = res.resultMessage(8)
                                x2(1) = res.resultMessage(9)
                                x = CInt(ConvertUtil.HexCharArrayToInteger(x2))
                                DoStatusCallBack(ro, StatusCode.sc_format_media_progress, New es_format_media_progress(True, x, False))
                            End If

                        Case "8"c
                            err = "Hard drive scan in progress while attempting format"
                            sError = True

                        Case "9"c
                            err = "Format never started"

                        Case "A"c
                            err = "Hard drive on with file system error"
                            sError = True

                        ' 'B' is the only state treated as success.
                        Case "B"c
                            sError = True
                            bSuccessfulDownload = True
                        Case "C"c
                            err = "Hard drive setup in progress"
                            sError = True
                        Case Else
                            err = "Download Status: Unknown error: "
                            sError = True
                    End Select

                Else
                    getErrorCount -= 1
                    If getErrorCount = 0 Then
                        err = "SNMP communication error"
                        sError = True
                    End If
                End If
                maxcount -= 1
                If TestCanceled(ro) AndAlso Not sError Then
                    err = "Canceled waiting for format media"
                    sError = True
                    bSuccessfulDownload = False
                End If
            Loop Until (sError OrElse maxcount = 0)

            Return bSuccessfulDownload
        End With
    End Function

    ''' <summary>
    ''' Runs an optional firmware stage, then an optional software stage. Each stage sets its
    ''' address, waits with WaitFirmware, reboots after 3 s and waits out the restart. After the
    ''' firmware reboot it waits 31 sleeps of 2 s (about 62 s) before the software address is sent,
    ''' or 21 sleeps (about 42 s) when no software stage follows.
    ''' </summary>
    Private Sub cb_firmware_upgrade(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_firmware_upgrade = CType(callerRo.commandArgs, args_firmware_upgrade)

        Dim err As String

        With m_SNMP
            Dim fwp As New es_firmware_progress(False, False, False, False, False)
            Dim sn As SNMPResult
            If args.firmware_url.Length <> 0 Then
                '' firmware upgrade
                sn = .SNMPSet("enterprises.technovare.tnet300.system.firmwareUpgradeAddress.0", callerRo.ip, callerRo.port, "public", args.firmware_url, ISNMPCommander.Type.StringValue)
                If sn.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set system.firmwareUpgradeAddress")
                    Exit Sub
                End If
                fwp.bFirmwareInProgress = True
                DoStatusCallBack(callerRo, StatusCode.sc_firmware_progress, fwp)

                err = ""
                If WaitFirmware(callerRo, err) Then
                    '' Firmware upgrade was successful, issue reboot command
                    fwp.bFirmwareInProgress = False
                    fwp.bFirmwareComplete = True
                    fwp.bRebooting = True
                    DoStatusCallBack(callerRo, StatusCode.sc_firmware_progress, fwp)
                    Dim x As Integer
                    For x = 1 To 3
                        Thread.Sleep(1000)
                    Next
                    sn = .SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                    If sn.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "failed to reboot")
                        Exit Sub
                    End If
                    ' For x = 0 To maxc runs maxc + 1 times, so 20 gives 21 sleeps and 30 gives
                    ' 31.
                    Dim maxc As Integer = 20 'approximately 40 seconds
                    If args.software_url.Length <> 0 Then
                        'if software is going to be updated set maxc to 30
                        maxc = 30
                    End If
                    For x = 0 To maxc
                        Thread.Sleep(2000)

                        If TestCanceled(callerRo) Then
                            err = "Firmware upgrade canceled during reboot"
                            DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                            Exit Sub
                        End If
                    Next
                    fwp.bRebooting = False
                    DoStatusCallBack(callerRo, StatusCode.sc_firmware_progress, fwp)
                Else
                    '' Firmware upgrade was aborted
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                    Exit Sub
                End If
            End If

            '' do software upgrade
            If args.software_url.Length <> 0 Then
                sn = .SNMPSet("enterprises.technovare.tnet300.system.softwareUpgradeAddress.0", callerRo.ip, callerRo.port, "public", args.software_url, ISNMPCommander.Type.StringValue)
                If sn.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set system.softwareUpgradeAddress")
                    Exit Sub
                End If
                fwp.bSoftwareInProgress = True
                DoStatusCallBack(callerRo, StatusCode.sc_firmware_progress, fwp)

                err = ""
                If WaitFirmware(callerRo, err) Then
                    '' Software upgrade was successful, issue reboot command
                    fwp.bSoftwareInProgress = False
                    fwp.bSoftwareComplete = True
                    fwp.bRebooting = True
                    DoStatusCallBack(callerRo, StatusCode.sc_firmware_progress, fwp)
                    Dim x As Integer
                    For x = 1 To 3
                        Thread.Sleep(1000)
                    Next
                    sn = .SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                    If sn.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "failed to reboot")
                        Exit Sub
                    End If
                    For x = 0 To 20  'approximately 40 seconds
                        Thread.Sleep(2000)

                        If TestCanceled(callerRo) Then
                            err = "Software upgrade canceled during reboot"
                            DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                            Exit Sub
                        End If
                    Next
                    fwp.bRebooting = False
                    DoStatusCallBack(callerRo, StatusCode.sc_firmware_progress, fwp)

                Else
                    '' Software upgrade was aborted
                    err = err.Replace("firmware", "software")
                    ' WaitFirmware's messages mention firmware, so they are reworded for this
                    ' stage; for example, 'Invalid firmware' becomes 'Invalid software'.
                    err = err.Replace("Firmware", "Software")
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                    Exit Sub
                End If
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub


    ''' <summary>
    ''' Uses the same polling scheme as WaitTransfer on the same transferControl value, with a
    ''' different table. 240 is success, 241 to 244 reset the three-poll allowance, and 245 to 251
    ''' are named failures. 0 or 1 set a message but keep polling. Any other reading, including 255,
    ''' which WaitTransfer treats as progress, ends with 'Unknown error'.
    ''' </summary>
    Private Function WaitFirmware(ByVal ro As RequestObj, ByRef err As String, Optional FastMode As Boolean = False) As Boolean
        Dim sError As Boolean = False
        Dim maxcount As Integer
        With m_SNMP
            maxcount = 3
            Dim bSuccessfulDownload As Boolean = False

            Dim getErrorCount As Integer = 3

            Do
                Try
                    If FastMode Then
                        Thread.Sleep(5000)
                    Else
                        Thread.Sleep(15000)
                    End If
                Catch ex1 As Threading.ThreadInterruptedException
                Catch ex As Exception

                End Try
                '' 240 = upgrade complete
                '' 241 to 244 = upgrade in progress
                '' 245 and above = upgrade error
                Dim res As SNMPResult = .SNMPGet("enterprises.technovare.tnet300.media.transferControl.0", ro.ip, ro.port, "public")
                If Not res.snmpError Then
                    getErrorCount = 3
                    If Char.IsDigit(res.resultMessage) Then
                        Dim transferstatus As Integer
                        transferstatus = Convert.ToInt32(res.resultMessage)
                        Select Case (transferstatus)
                            Case 0
                                err = "download never started"
                            Case 1
                                err = "download never started"
                            Case 241
                                maxcount = 3
                            ' Every in-progress reading resets the allowance, so only three polls
                            ' in a row without one of these values end the wait.
                            Case 242, 243, 244
                                maxcount = 3

                            Case 245
                                err = "Download firmware failed"
                                sError = True
                            Case 240
                                bSuccessfulDownload = True
                                sError = True

                            Case 246
                                err = "Bad address"
                                sError = True
                            Case 247
                                err = "Connection error"
                                sError = True
                            Case 248
                                err = "Invalid firmware"
                                sError = True
                            Case 249
                                err = "Firmware too large"
                                sError = True
                            Case 250
                                err = "Power error"
                                sError = True
                            Case 251
                                err = "Other error"
                                sError = True
                            Case Else
                                err = "Unknown error"
                                sError = True
                        End Select
                    End If
                Else
                    getErrorCount -= 1
                    If getErrorCount = 0 Then
                        err = "SNMP communication error"
                        sError = True
                    End If
                End If
                maxcount -= 1
                ' On cancel this writes the same 135 value to transferControl as WaitTransfer
                ' does.
                If TestCanceled(ro) AndAlso Not sError Then
                    Dim res2 As SNMPResult
                    res2 = .SNMPSet("enterprises.technovare.tnet300.media.transferControl.0", ro.ip, ro.port, "public", "135", ISNMPCommander.Type.IntegerValue)
                    If res2.snmpError Then
                        ''just keep trying because the status is already 135
                    End If
                    err = "Transfer canceled"
                    sError = True
                    bSuccessfulDownload = False
                End If
            Loop Until (sError OrElse maxcount = 0)

            Return bSuccessfulDownload
        End With
    End Function

    ''' <summary>
    ''' Sends 'passcode;downloadxapp;url' as one string; passcode 'p' and URL 'u' give
    ''' 'p;downloadxapp;u'. It then waits for the load with WaitXAPP in fast mode. An empty URL
    ''' completes successfully without contacting the player.
    ''' </summary>
    Private Sub cb_load_xapp(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_load_xapp = CType(callerRo.commandArgs, args_load_xapp)
        Dim err As String

        With m_SNMP
            Dim sn As SNMPResult
            If args.xapp_url.Length <> 0 Then
                Dim cmd As String = args.xapp_passcode & ";downloadxapp;" & args.xapp_url
                sn = .SNMPSet("enterprises.technovare.tnet300.system.80.0", callerRo.ip, callerRo.port, "public", cmd, ISNMPCommander.Type.StringValue)
                If sn.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set load xapp command")
                    Exit Sub
                End If

                DoStatusCallBack(callerRo, StatusCode.sc_xapp_progress, New es_xapp_progress(True, False, False))

                err = ""
                If WaitXAPP(callerRo, err, True) Then
                    '' xapp load was successful

                    If Not args.bReboot Then
                        DoStatusCallBack(callerRo, StatusCode.sc_xapp_progress, New es_xapp_progress(False, True, False))
                        DoCommandCompleteSuccessCallBack(callerRo)
                        Exit Sub
                    End If

                    DoStatusCallBack(callerRo, StatusCode.sc_xapp_progress, New es_xapp_progress(False, True, True))
                    Dim x As Integer
                    For x = 1 To 3
                        Thread.Sleep(1000)
                    Next
                    sn = .SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                    If sn.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "failed to reboot")
                        Exit Sub
                    End If
                    ' With bReboot set, the handler waits about 42 s with cancel checks and then
                    ' falls through to the single success completion at the end.
                    For x = 0 To 20 'approximately 40 seconds
                        Thread.Sleep(2000)
                        If TestCanceled(callerRo) Then
                            err = "Xapp load canceled during reboot"
                            DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                            Exit Sub
                        End If
                    Next

                Else
                    '' xapp load was aborted
                    DoCommandCompleteErrorCallBack(callerRo, "ERROR: " & err)
                    Exit Sub
                End If
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Same scheme with 5 s polls in fast mode. 144 is success, 145 resets the allowance and 146 is
    ''' a transfer error. Any other reading only sets a message and keeps polling, so three such
    ''' readings in a row (about 15 s in fast mode) end in failure.
    ''' </summary>
    Private Function WaitXAPP(ByVal ro As RequestObj, ByRef err As String, Optional FastMode As Boolean = False) As Boolean
        Dim sError As Boolean = False
        Dim maxcount As Integer
        With m_SNMP
            maxcount = 3
            Dim bSuccessfulDownload As Boolean = False

            Dim getErrorCount As Integer = 3

            Do
                Try
                    If FastMode Then
                        Thread.Sleep(5000)
                    Else
                        Thread.Sleep(15000)
                    End If
                Catch ex1 As Threading.ThreadInterruptedException
                Catch ex As Exception

                End Try
                '' 144 = xapp loaded
                '' 145 = xapp load in progress
                '' 146 = transfer error
                Dim res As SNMPResult = .SNMPGet("enterprises.technovare.tnet300.media.transferControl.0", ro.ip, ro.port, "public")
                If Not res.snmpError Then
                    getErrorCount = 3
                    If Char.IsDigit(res.resultMessage) Then
                        Dim transferstatus As Integer
                        transferstatus = Convert.ToInt32(res.resultMessage)
                        Select Case (transferstatus)
                            Case 0
                                err = "xapp load never started"
                            Case 1
                                err = "xapp load never started"
                            Case 145
                                maxcount = 3

                            Case 146
                                err = "Transfer error"
                                sError = True
                            Case 144
                                bSuccessfulDownload = True
                                sError = True
                            ' Unlisted readings do not stop the loop here, unlike in WaitFirmware
                            ' and WaitTransfer.
                            Case Else
                                err = "Unknown error"

                        End Select
                    End If
                Else
                    getErrorCount -= 1
                    If getErrorCount = 0 Then
                        err = "SNMP communication error"
                        sError = True
                    End If
                End If

                maxcount -= 1
                If TestCanceled(ro) AndAlso Not sError Then
                    Dim res2 As SNMPResult
                    res2 = .SNMPSet("enterprises.technovare.tnet300.media.transferControl.0", ro.ip, ro.port, "public", "135", ISNMPCommander.Type.IntegerValue)
                    If res2.snmpError Then
                        ''just keep trying because the status is already 135
                    End If
                    err = "Transfer canceled"
                    sError = True
                    bSuccessfulDownload = False
                End If
            Loop Until (sError OrElse maxcount = 0)

            Return bSuccessfulDownload
        End With
    End Function

    ''' <summary>
    ''' Writes the resolution key, always saves the configuration after 1 s, and reboots after a
    ''' further 2 s when bReboot is set.
    ''' </summary>
    Private Sub cb_set_resolution(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_set_resolution = CType(callerRo.commandArgs, args_set_resolution)
        With m_SNMP
            Dim sn As SNMPResult
            ' The integer is sent as its decimal text, marked with the IntegerValue type.
            sn = .SNMPSet("enterprises.technovare.tnet300.monitor.videoDisplayResolution.0", callerRo.ip, callerRo.port, "public", args.resolution.ToString, ISNMPCommander.Type.IntegerValue)
            If sn.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "Set command failed")
            Else
                Thread.Sleep(1000)
                sn = .SNMPSet("enterprises.technovare.tnet300.system.configSave.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                If sn.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "failed to save configuration")
                    Exit Sub
                End If
                If args.bReboot Then
                    Thread.Sleep(2000)
                    sn = .SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                    If sn.snmpError Then
                        DoCommandCompleteErrorCallBack(callerRo, "failed to reboot")
                        Exit Sub
                    End If
                End If
                DoCommandCompleteSuccessCallBack(callerRo)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Formats local time as month, day and four-digit year, an underscore, then 24-hour hours,
    ''' minutes and seconds. It names copied log archives, so two copies within one second get the
    ''' same name.
    ''' </summary>
    Private Function GenerateTimeStamp() As String
        Dim tstamp As String
        tstamp = Format(Now, "MMddyyyy_HHmmss")
        Return tstamp
    End Function

    ''' <summary>
    ''' Optionally enables DHCP, waits 1 s, writes the commit option to netCommit and, with
    ''' doReboot, reboots about 5 s later.
    ''' </summary>
    Private Sub cb_apply_network_settings(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_apply_network_settings = CType(callerRo.commandArgs, args_apply_network_settings)
        With m_SNMP
            Dim sn As SNMPResult
            If args.enableDHCP Then
                sn = .SNMPSet("enterprises.technovare.tnet300.network.tnetDHCPEnable.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                If sn.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "Failed to set tnetDHCPEnable")
                    Exit Sub
                End If
            End If
            Thread.Sleep(1000)
            Dim op As String
            op = "0"
            ' Example: commitOpts 2 sends '2', while 7 or -1 matches no Case and sends the initial
            ' '0'.
            Select Case args.commitOpts
                Case 0
                    op = "0"
                Case 1
                    op = "1"
                Case 2
                    op = "2"
            End Select
            sn = .SNMPSet("enterprises.technovare.tnet300.network.netCommit.0", callerRo.ip, callerRo.port, "public", op, ISNMPCommander.Type.IntegerValue)
            If sn.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "Failed to set netCommit")
                Exit Sub
            End If
            If args.doReboot Then
                Dim x As Integer
                For x = 1 To 5
                    Thread.Sleep(1000)
                Next
                sn = .SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
                If sn.snmpError Then
                    DoCommandCompleteErrorCallBack(callerRo, "failed to reboot")
                    Exit Sub
                End If
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    Private Sub cb_test_download_and_play_video(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_test_download_and_play_video = CType(callerRo.commandArgs, args_test_download_and_play_video)
        Dim download_error_msg As String
        With m_SNMP
            Dim numretries As Integer = 1
            Dim res2 As SNMPResult
            Dim targetfilepath As String = ""
            ' Soft cancel is checked once, before the only file.
            If TestCanceledAfterDownloadComplete(callerRo) Then
                DoCommandCompleteErrorCallBack(callerRo, "command canceled before downloading next file")
                Exit Sub
            End If
            targetfilepath = args.server_address & "/" & args.filename
            res2 = .SNMPSet("enterprises.technovare.tnet300.media.storeVideoFile.0", callerRo.ip, callerRo.port, "public", targetfilepath, ISNMPCommander.Type.StringValue)
            If res2.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: storeVideoFile failed")
                Exit Sub
            End If

            DoStatusCallBack(callerRo, StatusCode.sc_download_started, New es_download_started(args.filename, args.filename))

            download_error_msg = ""
            If WaitTransfer(callerRo, download_error_msg) Then
                DoStatusCallBack(callerRo, StatusCode.sc_file_downloaded, New es_file_downloaded(args.filename, args.filename, 0))
            Else
                DoStatusCallBack(callerRo, StatusCode.sc_file_download_error, New es_file_download_error(args.filename, args.filename, download_error_msg))
                DoCommandCompleteErrorCallBack(callerRo, download_error_msg)
                Exit Sub
            End If

            res2 = .SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", callerRo.ip, callerRo.port, "public", "1", ISNMPCommander.Type.IntegerValue)
            If res2.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set activeLayer to 1")
                Exit Sub
            End If
            Dim playtarget As String = "ide::video://" & args.filename
            If args.loopVideo Then
                playtarget = playtarget & "?loop=0"
            End If
            res2 = .SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", callerRo.ip, callerRo.port, "public", playtarget, ISNMPCommander.Type.StringValue)
            If res2.snmpError Then
                DoCommandCompleteErrorCallBack(callerRo, "ERROR: Failed to set playLayer")
                Exit Sub
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Interprets a parsed script, where x is the index of cmd, the current command. Most commands
    ''' fall through to doContinue, which moves to x + 1 and ends the loop with doCancel True after
    ''' the last command. A jump sets x and cmd to the LABEL entry found by FindLabel and restarts
    ''' the loop, and that LABEL then continues to the line after it. Each loop pass checks hard
    ''' cancel first, which is how a script that loops through GOTO can be stopped.
    ''' </summary>
    Private Sub cb_run_script(ByVal obj As Object)
        Dim callerRo As RequestObj = CType(obj, RequestObj)
        Dim args As args_run_script = CType(callerRo.commandArgs, args_run_script)
        Dim cmd As TScriptParser.TScriptCommand
        Dim doCancel As Boolean

        With m_SNMP
            Dim maxCount As Integer = 1
            Dim count As Integer = 0
            doCancel = False
            cmd = Nothing

            Dim scl As List(Of TScriptParser.TScriptCommand) = args.script_commands

            ' An empty script completes successfully without any sc_script_exit_result callback.
            If scl.Count = 0 Then
                DoCommandCompleteSuccessCallBack(callerRo)
                Exit Sub
            End If
            Dim x As Integer
            x = 0
            Dim lastIndex As Integer = args.script_commands.Count - 1
            If x <= lastIndex Then
                cmd = scl.Item(x)
            End If

            Do
                count = count + 1
                If TestCanceled(callerRo) Then
                    DoStatusCallBack(callerRo, StatusCode.sc_script_exit_result, New es_script_result(False, "line(" & CStr(cmd.line_count) & ") script canceled"))
                    DoCommandCompleteErrorCallBack(callerRo, "script canceled")
                    Exit Sub
                End If

                ' Command names are matched exactly and case-sensitively. An unrecognised name
                ' matches no Case and falls through to doContinue.
                Select Case cmd.cmd
                    Case "DELAY"
                        ' DELAY n sleeps n + 1 seconds, because the loop runs from 0 to n. Cancel
                        ' is checked when i is a multiple of 5; DELAY 10, for example, checks at
                        ' 0, 5 and 10.
                        Dim pct As Integer = CInt(cmd.parms(0))

                        For i = 0 To pct
                            If i Mod 5 = 0 Then
                                If TestCanceled(callerRo) Then
                                    DoStatusCallBack(callerRo, StatusCode.sc_script_exit_result, New es_script_result(False, "line(" & CStr(cmd.line_count) & ") script canceled"))
                                    DoCommandCompleteErrorCallBack(callerRo, "script canceled")
                                    Exit Sub
                                End If
                            End If
                            System.Threading.Thread.Sleep(1000)
                        Next
                    ' EXIT_SCRIPT_FAIL reports failure in the script result, but the command
                    ' itself completes with success.
                    Case "EXIT_SCRIPT_FAIL"
                        DoStatusCallBack(callerRo, StatusCode.sc_script_exit_result, New es_script_result(False, cmd.parms(0)))
                        DoCommandCompleteSuccessCallBack(callerRo)
                        Exit Sub
                    Case "EXIT_SCRIPT_SUCCESS"
                        DoStatusCallBack(callerRo, StatusCode.sc_script_exit_result, New es_script_result(True, cmd.parms(0)))
                        DoCommandCompleteSuccessCallBack(callerRo)
                        Exit Sub
                    ' GET takes an OID and an error action. The action can be 'exit', which leaves
                    ' the loop and reports 'script exited before end'; 'continue'; or a label name
                    ' to jump to. A label that does not exist also ends the script.
                    Case "GET"
                        Dim oid, onErrorAction As String
                        oid = cmd.parms(0)
                        onErrorAction = cmd.parms(1)
                        Dim snRes As SNMPResult
                        snRes = .SNMPGet(oid, callerRo.ip, callerRo.port, "public")
                        If snRes.snmpError Then
                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") snmp error: " & snRes.ErrorType.ToString & ", GET " & oid))
                            Select Case onErrorAction
                                Case "exit"
                                    Exit Do
                                Case "continue"
                                    GoTo doContinue
                                Case Else 'this is a label name
                                    x = FindLabel(scl, onErrorAction)
                                    If x = -1 Then
                                        DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") bad label name: " & onErrorAction))
                                        Exit Do
                                    End If
                                    cmd = scl(x)
                                    Continue Do

                            End Select
                        Else
                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("GET " & oid & "=" & snRes.resultMessage))
                        End If
                    ' GET_MATCH takes an OID, the expected value, the match action, the no-match
                    ' action and the error action. The reply text is compared exactly with the
                    ' expected value, so any quoting present in the reply must also be written in
                    ' the script value.
                    Case "GET_MATCH"
                        Dim oid, onMatchAction, matchLabel, onNotMatchAction, onErrorAction As String
                        oid = cmd.parms(0)
                        matchLabel = cmd.parms(1)
                        onMatchAction = cmd.parms(2)
                        onNotMatchAction = cmd.parms(3)
                        onErrorAction = cmd.parms(4)
                        Dim snRes As SNMPResult
                        snRes = .SNMPGet(oid, callerRo.ip, callerRo.port, "public")
                        If snRes.snmpError Then
                            DoStatusCallBack(callerRo, StatusCode.sc_script_exit_result, New es_script_result(False, "line(" & CStr(cmd.line_count) & ") snmp error: " & snRes.ErrorType.ToString & ", GET " & cmd.parms(0)))
                            Select Case onErrorAction
                                Case "exit"
                                    Exit Do
                                Case "continue"
                                    GoTo doContinue
                                Case Else 'this is a label name
                                    x = FindLabel(scl, onErrorAction)
                                    If x = -1 Then
                                        DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") bad label name: " & onErrorAction))
                                        Exit Do
                                    End If
                                    cmd = scl(x)
                                    Continue Do
                            End Select

                        Else
                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("GET " & oid & "=" & snRes.resultMessage))
                            ' Compares against cmd.parms(1), the same value read into matchLabel
                            ' above.
                            If snRes.resultMessage = cmd.parms(1) Then
                                DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("MATCH Result: " & matchLabel & "=" & snRes.resultMessage))
                                Select Case onMatchAction
                                    Case "exit"
                                        Exit Do
                                    Case "continue"
                                        GoTo doContinue
                                    Case Else 'this is a label name
                                        x = FindLabel(scl, onMatchAction)
                                        If x = -1 Then
                                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") bad label name: " & onMatchAction))
                                            Exit Do
                                        End If
                                        cmd = scl(x)
                                        Continue Do
                                End Select
                            Else
                                DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("MATCH Result: " & cmd.parms(1) & "not equal" & snRes.resultMessage))
                                Select Case onNotMatchAction
                                    Case "exit"
                                        Exit Do
                                    Case "continue"
                                        GoTo doContinue
                                    Case Else 'this is a label name
                                        x = FindLabel(scl, onNotMatchAction)
                                        If x = -1 Then
                                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") bad label name: " & onNotMatchAction))
                                            Exit Do
                                        End If
                                        cmd = scl(x)
                                        Continue Do
                                End Select
                            End If
                        End If
                    ' LABEL lines only mark jump targets; reaching one in sequence just moves on
                    ' to the next line.
                    Case "LABEL"
                        GoTo doContinue
                    ' SET takes an OID, a value, a type ('string', 'auto', 'int' or 'ip') and an
                    ' error action. An unknown type falls back to AutoDetect.
                    Case "SET"
                        Dim oid, dataType, onErrorAction, data As String
                        oid = cmd.parms(0)
                        data = cmd.parms(1)
                        dataType = cmd.parms(2)
                        onErrorAction = cmd.parms(3)
                        Dim varType As ISNMPCommander.Type
                        varType = ISNMPCommander.Type.AutoDetect
                        Select Case dataType
                            Case "string"
                                varType = ISNMPCommander.Type.StringValue
                            Case "auto"
                                varType = ISNMPCommander.Type.AutoDetect
                            Case "int"
                                varType = ISNMPCommander.Type.IntegerValue
                            Case "ip"
                                varType = ISNMPCommander.Type.IPAddress
                        End Select
                        Dim snRes As SNMPResult
                        ' The raw parameter text is sent, and varType tells the SNMP layer how to
                        ' encode it.
                        snRes = .SNMPSet(oid, callerRo.ip, callerRo.port, "public", cmd.parms(1), varType)
                        If snRes.snmpError Then
                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") snmp error: " & snRes.ErrorType.ToString & ", SET " & cmd.parms(0)))
                            Select Case onErrorAction
                                Case "exit"
                                    Exit Do
                                Case "continue"
                                    GoTo doContinue
                                Case Else 'this is a label name
                                    x = FindLabel(scl, onErrorAction)
                                    If x = -1 Then
                                        DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") bad label name: " & onErrorAction))
                                        Exit Do
                                    End If
                                    cmd = scl(x)
                                    Continue Do
                            End Select
                        Else
                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("SET " & oid & "=" & data))
                        End If
                    Case "TEXT"
                        DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message(cmd.parms(0)))
                    ' GOTO jumps unconditionally. A missing label ends the script as exited early.
                    Case "GOTO"
                        Dim labelName As String
                        labelName = cmd.parms(0)
                        '' get the label line number
                        x = FindLabel(scl, labelName)
                        If x = -1 Then
                            DoStatusCallBack(callerRo, StatusCode.sc_script_message, New es_script_message("line(" & CStr(cmd.line_count) & ") bad label name: " & labelName))
                            Exit Do
                        End If
                        cmd = scl(x)
                        Continue Do
                End Select
' Shared fall-through point: 'continue' actions and LABEL lines land here to move to the next
' index.
doContinue:
                x = x + 1
                If x <= lastIndex Then
                    cmd = scl.Item(x)
                Else
                    doCancel = True
                    Exit Do
                End If

            Loop
            ' doCancel is True only when the last command finished and the index ran past the end.
            ' Every exit action leaves it False.
            If doCancel Then
                DoStatusCallBack(callerRo, StatusCode.sc_script_exit_result, New es_script_result(True, "script ended normally"))
            Else
                DoStatusCallBack(callerRo, StatusCode.sc_script_exit_result, New es_script_result(False, "script exited before end"))
            End If
            DoCommandCompleteSuccessCallBack(callerRo)
        End With
    End Sub

    ''' <summary>
    ''' Returns the index of the first label entry whose first parameter exactly equals label_name,
    ''' or -1 when there is none. With duplicate labels, the earliest one wins.
    ''' </summary>
    Private Function FindLabel(ByVal cmdList As List(Of TScriptParser.TScriptCommand), ByVal label_name As String) As Integer
        Dim i As Integer = 0
        For Each cmd As TScriptParser.TScriptCommand In cmdList
            If cmd.isLabel AndAlso cmd.parms(0) = label_name Then
                Return i
            End If
            i = i + 1
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Playlist slot names written to targetPlaylistFile and used in the playLayer URLs: H2 for
    ''' media and H3 for browser.
    ''' </summary>
    Private Const TNET300PL_MEDIA As String = "H2"
    Private Const TNET300PL_BROWSER As String = "H3"
    Private Const TNET300PL_MEDIA_LAYER As String = "1"
    Private Const TNET300PL_BROWSER_LAYER As String = "0"
    ''' <summary>
    ''' Written to playMode wherever the code stops the browser layer. cb_stop_all_play and the
    ''' media cases use other literal values instead.
    ''' </summary>
    Private Const TNET300PL_BROWSER_STOP_COMMAND As Integer = 17
    ''' <summary>
    ''' Startup strings chosen from the two enable flags: both playlists, H2 only, or H3 only. An
    ''' empty string is used when neither is enabled.
    ''' </summary>
    Private Const TNET300_defaultStartupItem_All As String = "%ide::Playlist://H3%ide::Playlist://H2"
    Private Const TNET300_defaultStartupItem_NoTemplate As String = "%%ide::Playlist://H2"
    Private Const TNET300_defaultStartupItem_NoVideo As String = "%ide::Playlist://H3"

    Private Shared m_instance As MP400ACommander

    End Class
