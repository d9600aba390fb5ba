' Builds a web page component that shows a media area on the page and drives a player through
' generated script. The constructor copies placement, playlist and media settings from the
' TPWebMediaPlayer, while the background image is read from it each time output is generated.
' GeneratedHTML emits a positioned div, GetJSComponents emits shared variables, a play function
' run on page load and a stop function run on unload, and GetAdditionalFileList lists the files
' the page needs. The play command and the playlist file follow the same rules, so a playlist the
' script names is also shipped whenever it is built here.
Imports System.IO

Public Class WPCMediaPlayer
    Inherits WebPageComponent

    Private mBaseTP As TPWebMediaPlayer
    Private mCC As CoordConvert

    Private mWidthPercent As Integer
    Private mHeightPercent As Integer
    Private mTopYPercent As Integer
    Private mLeftXPercent As Integer

    Private mPlaylistName As String
    Private mUseExistingPlaylist As Boolean
    ''' <summary>
    ''' Holds full paths; only the file name part is written into script and playlist entries.
    ''' </summary>
    Private mMediaList As List(Of String) '=videos and +images and +audio files

    Private mAbsoluteCoordMode As Boolean
    Private mAbsoluteX As Integer
    Private mAbsoluteY As Integer
    Private mAbsoluteWidth As Integer
    Private mAbsoluteHeight As Integer

    ''' <summary>
    ''' Tokens such as $WIDTH$, $TOPY$ and $BGCOLOR$ are not replaced in this class.
    ''' </summary>
    Private Const baseHTMLText = "<div id=""$WPC_NAME$"" style=""width:$WIDTH$px; height:$HEIGHT$px; $BACKGROUND_STYLE$ top: $TOPY$px; left: $LEFTX$px; position: absolute; vertical-align: middle;"" align=""center"">" & vbCrLf & _
                                "</div>" & vbCrLf

    ''' <summary>
    ''' Scalar settings are copied here, so later changes to them on tp do not reach this component.
    ''' </summary>
    Public Sub New(ByVal tp As TPWebMediaPlayer, ByVal cc As CoordConvert)
        mBaseTP = tp
        mCC = cc

        mWidthPercent = mBaseTP.WidthPercent
        mHeightPercent = mBaseTP.HeightPercent
        mTopYPercent = mBaseTP.TopYPercent
        mLeftXPercent = mBaseTP.LeftXPercent

        mPlaylistName = mBaseTP.PlaylistName
        mUseExistingPlaylist = mBaseTP.UseExistingPlaylist
        mMediaList = mBaseTP.Media_List

        mAbsoluteCoordMode = mBaseTP.AbsoluteCoordMode
        mAbsoluteX = mBaseTP.AbsoluteX
        mAbsoluteY = mBaseTP.AbsoluteY
        mAbsoluteWidth = mBaseTP.AbsoluteWidth
        mAbsoluteHeight = mBaseTP.AbsoluteHeight

        mHTMLText = baseHTMLText

    End Sub

    ''' <summary>
    ''' Being private, this constructor cannot be called from outside the class.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' For a component named "wpc1" this returns "imgwpc1".
    ''' </summary>
    Private Function GetImageID() As String
        Return "img" & mName
    End Function

    Public Overrides Function GeneratedHTML() As String
        Dim resultHTML As String = mHTMLText

        Dim bgImageFile As String = ""
        Dim backgroundStyle As String = ""

        ' Only the file name goes into the CSS url, because the full file is listed separately in
        ' GetAdditionalFileList.
        If mBaseTP.BackgroundImageFile.Length <> 0 Then
            bgImageFile = Path.GetFileName(mBaseTP.BackgroundImageFile)
            backgroundStyle = "background-image:url(" & bgImageFile & "); background-repeat:no-repeat;"
        Else
            backgroundStyle = "background:$BGCOLOR$;"
        End If

        ' This runs before HTMLSimpleSubstitution so that the $BGCOLOR$ token it may insert is
        ' present when that call runs.
        resultHTML = resultHTML.Replace("$BACKGROUND_STYLE$", backgroundStyle)

        resultHTML = HTMLSimpleSubstitution(resultHTML)

        resultHTML = resultHTML.Replace("$WPC_NAME$", mName)

        Return resultHTML
    End Function

    Public Overrides Function GeneratedStyles() As String
        Return ""
    End Function

    Public Overrides Function GetJSComponents() As List(Of JSComponent)
        Dim jsList As New List(Of JSComponent)

        Dim jsc_sharedVars As New JSCSharedVars
        ' Each variable is prefixed with the component name, so several players on one page get
        ' separate script variables.
        jsc_sharedVars.AddVar(Name & "_coordMode", """.1.3.6.1.4.1.27276.3.3.23.0 i """)
        jsc_sharedVars.AddVar(Name & "_activeLayer", """.1.3.6.1.4.1.27276.3.3.30.0 i """)
        jsc_sharedVars.AddVar(Name & "_xPosition", """.1.3.6.1.4.1.27276.3.3.24.0 i """)
        jsc_sharedVars.AddVar(Name & "_yPosition", """.1.3.6.1.4.1.27276.3.3.25.0 i """)
        jsc_sharedVars.AddVar(Name & "_xSize", """.1.3.6.1.4.1.27276.3.3.26.0 i """)
        jsc_sharedVars.AddVar(Name & "_ySize", """.1.3.6.1.4.1.27276.3.3.27.0 i """)
        jsc_sharedVars.AddVar(Name & "_playLayer", """.1.3.6.1.4.1.27276.3.3.32.0 s """)
        jsc_sharedVars.AddVar(Name & "_playMode", """.1.3.6.1.4.1.27276.3.3.9.0 i """)
        jsList.Add(jsc_sharedVars)


        Dim jsc_functions As New JSCFunctions


        '--------------------------------------
        'Make the functions.
        '--------------------------------------

        jsc_functions.AddLine("function " & Name & "_playPlaylist()")
        jsc_functions.AddLine("{")

        ' Absolute mode sends the raw absolute values; otherwise the percent values are sent
        ' unchanged, with coordMode "0" instead of "1".
        If mAbsoluteCoordMode Then


            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_coordMode + ""1"");")

            'Taking out the conversion. People can just set it up as absolute if they desire.
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_xPosition + """ & mAbsoluteX & """);")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_yPosition + """ & mAbsoluteY & """);")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_xSize + """ & mAbsoluteWidth & """);")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_ySize + """ & mAbsoluteHeight & """);")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_activeLayer + ""1"");")

        Else
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_coordMode + ""0"");")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_activeLayer + ""1"");")

            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_xPosition + """ & mLeftXPercent & """);")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_yPosition + """ & mTopYPercent & """);")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_xSize + """ & mWidthPercent & """);")
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_ySize + """ & mHeightPercent & """);")

        End If

        If (mUseExistingPlaylist) OrElse (mMediaList.Count > 1) Then
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_playLayer + ""ide::playlist://" & mPlaylistName & "?internal=1"" );")
        ElseIf mMediaList.Count <> 0 Then
            Dim mediaFile As String
            mediaFile = mMediaList(0)
            mediaFile = Path.GetFileName(mediaFile)
            jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_playLayer + ""ide::video://" & mediaFile & "?loop=0?internal=1"" );")
        End If

        jsc_functions.AddLine("}")
        jsc_functions.AddLine("")
        jsc_functions.AddLine("function " & Name & "_stopMovie()")
        jsc_functions.AddLine("{")
        ' Stopping sends the value 33 to the play mode variable.
        jsc_functions.AddLine(vbTab & "TSIComm( 0x0301, " & Name & "_playMode + """ & "33"" );")
        jsc_functions.AddLine("}")
        jsc_functions.AddLine("")

        jsList.Add(jsc_functions)


        '--------------------------------------
        'Make the init and unload Code
        '--------------------------------------
        Dim template As String
        Dim JSCInitCode As New JSCInitCode

        template = ""

        ' The init code only calls the play function defined above, so it must use the same
        ' generated name.
        template = vbTab & Name & "_playPlaylist();" & vbCrLf

        JSCInitCode.SetCode(template)
        jsList.Add(JSCInitCode)

        Dim jscUnload As New JSCUnloadCode
        Dim unloadTemplate As String

        unloadTemplate = ""

        ' The unload code likewise depends on the stop function name generated above.
        unloadTemplate = " " & Name & "_stopMovie();" & vbCrLf

        jscUnload.SetCode(unloadTemplate)
        jsList.Add(jscUnload)

        Return jsList
    End Function

    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim fileList As New List(Of WebComponentFile)

        ' Every media entry is marked with the video file type, including images and audio files.
        For Each fileToAdd As String In mMediaList
            Dim wcf As New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.video
            wcf.FullName = fileToAdd
            fileList.Add(wcf)
        Next

        ' The background image is shipped with resizing enabled, matching the url written by
        ' GeneratedHTML.
        If mBaseTP.BackgroundImageFile.Length <> 0 Then
            Dim wcfBG As New WebComponentFile
            wcfBG.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcfBG.FullName = mBaseTP.BackgroundImageFile
            wcfBG.ResizeToFit = True
            wcfBG.IsResizeableImage = True
            fileList.Add(wcfBG)
        End If

        'Create the playlist XML
        If (Not mUseExistingPlaylist) AndAlso (mMediaList.Count > 1) Then

            Dim myPL As New MP500Playlist
            For Each pic As String In mMediaList
                myPL.AddVideoPLEntry(Path.GetFileName(pic))
            Next
            ' A loop-always entry follows the media entries, so the list repeats.
            myPL.AddLoopAlwaysEntry()

            Dim plWCF As New WebComponentFile
            plWCF.MP500FileType = WebComponentFile.MP500FileTypes.playlist
            plWCF.IsString = True
            plWCF.StringData = myPL.CreateMultiLayerVideoPlayList()

            ' The ".pl" name pairs with the playlist URL in the script; "lobby" gives the file
            ' lobby.pl.
            plWCF.FullName = mPlaylistName & ".pl"

            fileList.Add(plWCF)
        End If

        Return fileList
    End Function

End Class
