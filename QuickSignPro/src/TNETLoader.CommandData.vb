' Declares the data carriers that TNETLoader's commands work with. These are per-command argument
' classes (button layout, app and splash loading, file deletion, resolution, modulator, idle
' polling), the Commands and event-type enums, and delegate signatures for status, SNMP-result and
' close notifications. CommandObj pairs a command name string with an untyped argument object, so
' whoever builds one and whoever reads it must agree on the argument's actual class.
Partial Class TNETLoader

    Partial Public Class Set6ButtonCfgTag
        ''' <summary>
        ''' Every per-button array has six slots, indexes 0 to 5. In Visual Basic an array declared
        ''' as (5) also has six elements, so all arrays line up by button index.
        ''' </summary>
        Public isEnabled() As Boolean = {False, False, False, False, False, False}
        Public SourceType(5) As MP500ButtonConfiguration.MP500SourceTypes
        Public playlist(5) As PlayListObj
        Public targetPLname(5) As String
        Public videoFile(5) As String

        Public templateEnabled(5) As Boolean
        ''' <summary>
        ''' Elements start as Nothing until a layout is assigned for that button.
        ''' </summary>
        Public templateZCL(5) As EvlaLia.LayoutCanvas
        Public templatePLname(5) As String
        ''' <summary>
        ''' Every button's template duration defaults to 60.
        ''' </summary>
        Public templateDuration() As Integer = {60, 60, 60, 60, 60, 60}
        Public playModeLoop() As Boolean = {False, False, False, False, False, False}

        ''' <summary>
        ''' The idle fields are single values rather than arrays, describing one idle setting kept
        ''' apart from the six button slots.
        ''' </summary>
        Public idleIsEnabled As Boolean = False
        Public idleTargetPLname As String = ""
        Public idleVideoFile As String = ""

        Public idleTemplateEnabled As Boolean = False
        Public idleTemplatePLname As String = ""

        ''' <summary>
        ''' Idle playback loops by default, unlike the buttons, whose playModeLoop entries all
        ''' default to False.
        ''' </summary>
        Public idlePlayModeLoop As Boolean = True

    End Class

    Public Class loadXAPP
        Public player As PlayerObj
        Public serverPort As Integer
        Public XappFile As String
        Public xapp_passcode As String
        ''' <summary>
        ''' Auto-detect defaults to True, while serverIP has no default and stays Nothing until
        ''' assigned.
        ''' </summary>
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
    End Class

    Public Class eraseXAPP
        Public player As PlayerObj
        Public xapp_passcode As String
    End Class

    Public Class IdleLoopData
        Public players As List(Of PlayerObj)
        Public hotPlayerIP As String
    End Class
    ''' <summary>
    ''' Private, so only TNETLoader code can create it. Its players list starts empty rather than
    ''' Nothing, unlike the players fields of the public argument classes.
    ''' </summary>
    Private Class IdleStateData
        ' input data from caller
        Public players As New List(Of PlayerObj)
        Public currentPlayerIndex As Integer
        Public pingTimeCounter As Integer
        Public pingTime As Integer
        ' output data from here
        Public HotPlayerIndex As Integer
        Public bCheckHotPlayer As Boolean

    End Class

    Public Class DeleteFileData
        Public players As List(Of PlayerObj)
    End Class

    Public Class ResolutionData
        Public players As List(Of PlayerObj)
        Public NewResolution As Integer
        ''' <summary>
        ''' Reboot is requested by default unless the caller clears it.
        ''' </summary>
        Public bReboot As Boolean = True
    End Class

    Public Class loadSPLASH
        Public player As PlayerObj
        Public serverPort As Integer
        Public splashFile As String
        Public splash_passcode As String
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
    End Class

    Public Class args_get_modulator
        Public player As PlayerObj
    End Class

    Public Class args_set_modulator
        Public players As List(Of PlayerObj)
        Public bModulatorEnable As Boolean = True
        Public modulatorChannel As Integer = 14
    End Class

    Private Class CommandObj
        Public cmd As String
        Public arg As Object
    End Class

    Private Class SNMPCommandParms
        Public OIDstr As String
        Public IPAddress As String
        Public Port As Integer
        Public callerHandler As SNMPResultEventHandler
        Public SetValue As String
        Public snmptype As PlayerMP400Av2.ISNMPCommander.Type
    End Class

    ''' <summary>
    ''' Members take the values 0 to 14 in declaration order, so inserting one in the middle
    ''' renumbers every member after it and shifts any stored numeric value.
    ''' </summary>
    Public Enum Commands As Integer
        smart_get_files
        quick_delete_files
        load_play
        stop_play
        set_6button_configuration
        load_xapp
        erase_xapp
        show_identify_screen
        set_time
        get_time
        upload_files
        get_modulator
        set_modulator
        stop_scheduler
        load_scheduler
    End Enum

    Public Enum FTPUploadStates As Integer
        FTPWaiting
        FTPUploadInProgress
        FTPUploadComplete
        FTPUploadCompleteWithError
    End Enum

    Public Delegate Sub IdleLoopStatusHandler(ByVal eo As TLEventObj)
    Public Delegate Sub LoaderClosed()
    Public Delegate Sub SNMPResultEventHandler(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Public Delegate Sub TLEventHandler(ByVal eo As TLEventObj)

    Public Enum TLEventType As Integer
        ETPlayerStatus
        ETState
        ETMessage
        ETError
        ETFilesOnPlayer
        ETIdleStatus
        ETResolutionSet
        ETPlayListLoaded
        ETOperationComplete
        ETProgressCounter
        ET_smart_get_files
        ET_quick_delete_files
        ET_layout_loaded
        ET_run_load_progress
        ET_player_loaded
        ET_command_progress
        ET_get_time
        ET_get_modulator
    End Enum

    Public Enum TLPlayerState As Integer
        ''' <summary>
        ''' Numbering starts at 2, so PSNoComm is 3, PSVideoOn 4 and PSVideoOff 5. A TLPlayerState
        ''' variable that was never assigned holds 0, which matches no member.
        ''' </summary>
        PSUnknown = 2
        PSNoComm
        PSVideoOn
        PSVideoOff
    End Enum

End Class
