' Holds one saved button setup (a name, a list of per-button source settings and one idle-loop
' setting) and turns it into other forms. Source types are kept as plain strings such as
' "playlist+layout" and mapped to the enum on request. MakeConfigFile turns the first six buttons
' and the idle loop into "key=value" lines. Serialize and DeSerialize round-trip the whole object
' through XML. The shared helpers split and rebuild the display strings for tuner and
' playlist+layout sources that are stored in SourceValue, so each parser reads the format its
' matching Make method writes.
Imports System.Xml.Serialization
Imports System.IO

Public Class MP500ButtonConfiguration
    Public Enum MP500SourceTypes
        video
        playlist
        tuner
        unknown
        playlist_layout
    End Enum

    Private m_Name As String = ""
    ''' <summary>
    ''' Starts empty, but MakeConfigFile reads indexes 0 to 5, so six entries must be present before
    ''' it is called.
    ''' </summary>
    Private m_ButtonList As New List(Of MP500SingleButtonConfig)
    ''' <summary>
    ''' A default idle-loop setting exists from construction, so the idle-loop methods can read it
    ''' before any setter runs.
    ''' </summary>
    Private m_IdleLoop As New MP500IdleLoopConfig

    Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    Property ButtonConfigurationList As List(Of MP500SingleButtonConfig)
        Get
            Return m_ButtonList
        End Get
        Set(value As List(Of MP500SingleButtonConfig))
            m_ButtonList = value
        End Set
    End Property

    Property IdleLoopConfiguration As MP500IdleLoopConfig
        Get
            Return m_IdleLoop
        End Get
        Set(value As MP500IdleLoopConfig)
            m_IdleLoop = value
        End Set
    End Property

    Public Function ButtonSourceType(ByVal ButtonIndex As Integer) As MP500SourceTypes
        ' An index at or past Count skips the lookup and falls through to unknown. A stored source
        ' type that matches none of the four strings is reported as unknown too.
        If m_ButtonList.Count > ButtonIndex Then
            If m_ButtonList(ButtonIndex).SourceType = "playlist" Then
                Return MP500SourceTypes.playlist
            ElseIf m_ButtonList(ButtonIndex).SourceType = "video" Then
                Return MP500SourceTypes.video
            ElseIf m_ButtonList(ButtonIndex).SourceType = "tuner" Then
                Return MP500SourceTypes.tuner
            ElseIf m_ButtonList(ButtonIndex).SourceType = "playlist+layout" Then
                Return MP500SourceTypes.playlist_layout
            End If
        End If

        Return MP500SourceTypes.unknown
    End Function

    Public Function IdleLoopSourceType() As MP500SourceTypes
        If m_IdleLoop.SourceType = "playlist" Then
            Return MP500SourceTypes.playlist
        ElseIf m_IdleLoop.SourceType = "video" Then
            Return MP500SourceTypes.video
        ElseIf m_IdleLoop.SourceType = "tuner" Then
            Return MP500SourceTypes.tuner
        ElseIf m_IdleLoop.SourceType = "playlist+layout" Then
            Return MP500SourceTypes.playlist_layout
        Else
            Return MP500SourceTypes.unknown
        End If
    End Function

    ''' <summary>
    ''' Writes one "videoN=" line per button, with N running from 1 to 6, then one "loopVideo="
    ''' line. For example, button index 2 set to video "a.mp4" with play mode "loop" gives
    ''' "video3=a.mp4", then "mode3=1", each ending in CRLF. A disabled button still writes its key
    ''' with an empty value.
    ''' </summary>
    Public Function MakeConfigFile() As String
        Dim ini As String = ""
        Dim enabled As Boolean
        Dim sourceType, sourceValue, playMode As String
        For i As Integer = 0 To 5
            ini &= "video" & i + 1 & "="
            enabled = m_ButtonList(i).Enabled
            sourceType = m_ButtonList(i).SourceType
            sourceValue = m_ButtonList(i).SourceValue
            playMode = m_ButtonList(i).PlayMode

            If enabled = False Then
                'end the string if button not set
                ini &= vbCrLf
            Else
                'add button value
                If sourceType = "video" Then
                    ' An empty value or the "<not set>" placeholder leaves the key with no value,
                    ' but a "loop" mode line can still follow.
                    If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then
                        ini &= sourceValue
                    End If
                ElseIf sourceType = "playlist" Then
                    If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then
                        ' Playlists use a code built from the button index rather than the
                        ' playlist name: index 0 gives H3 and index 5 gives H8.
                        ini &= "H" & i + 3
                    End If
                ElseIf sourceType = "playlist+layout" Then
                    If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then
                        ' Index 0 gives H10 and index 5 gives H15, so neither range reaches the H9
                        ' and H16 codes kept for the idle loop.
                        ini &= "H" & i + 10
                    End If
                ElseIf sourceType = "tuner" Then
                    Dim channel As String = ""
                    Dim duration As String = ""
                    Dim forever As Boolean
                    ' If the value does not hold exactly one comma, channel and duration stay
                    ' empty and the line becomes "tuner,,". The empty duration then also skips the
                    ' mode check below.
                    ParseTunerString(sourceValue, channel, duration, forever)
                    ini &= "tuner," & channel & "," & duration

                    ' "play always" is parsed to duration "0", so "5, play always" writes
                    ' "tuner,5,0" followed by "mode1=1". When the mode is already "loop", the
                    ' block below writes that line instead, so it does not appear twice.
                    If duration.Length <> 0 AndAlso duration = 0 AndAlso playMode <> "loop" Then 'dont add mode=1 if already loop
                        ini &= vbCrLf
                        ini &= "mode" & i + 1 & "=1"
                    End If
                End If

                'add play mode value
                If playMode = "loop" AndAlso sourceType <> "playlist+layout" Then   'dont need to set mode=1 if playlist/layout mode, else the mode=1 will be processed after the playlist+layout string and the playlist will not advance to the next playlist entry
                    ini &= vbCrLf
                    ini &= "mode" & i + 1 & "=1"
                End If

                'add CRLF at end of value
                ini &= vbCrLf
            End If

        Next


        'handle last loop value
        enabled = m_IdleLoop.Enabled
        sourceType = m_IdleLoop.SourceType
        sourceValue = m_IdleLoop.SourceValue

        'first parameter is always "loopVideo"
        ini &= "loopVideo="

        If enabled = True Then
            If sourceType = "video" Then
                If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then
                    ini &= sourceValue
                End If
            ElseIf sourceType = "playlist" Then
                If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then
                    ' The idle loop uses H9 for a playlist and H16 for a playlist with layout.
                    ini &= "H9"
                End If
            ElseIf sourceType = "playlist+layout" Then
                If sourceValue.Length <> 0 AndAlso sourceValue <> "<not set>" Then
                    ini &= "H16"
                End If
            ElseIf sourceType = "tuner" Then
                Dim channel As String = ""
                Dim duration As String = ""
                Dim forever As Boolean
                ' Only the channel is written for the idle loop. The parsed duration and
                ' play-always flag are not used here.
                ParseTunerString(sourceValue, channel, duration, forever)
                ini &= "tuner," & channel
            End If

        End If

        ini &= vbCrLf


        Return ini
    End Function

    Public Function Serialize() As String
        ' XmlSerializer writes the public read/write properties (Name, ButtonConfigurationList and
        ' IdleLoopConfiguration). The functions add nothing to the XML.
        Dim xmlFormatter As XmlSerializer = New XmlSerializer(GetType(MP500ButtonConfiguration))
        Dim sw As New StringWriter

        xmlFormatter.Serialize(sw, Me)

        Return sw.ToString
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As MP500ButtonConfiguration
        Dim xmlFormatter As XmlSerializer = New XmlSerializer(GetType(MP500ButtonConfiguration))
        Dim sr As New StringReader(xmlString)
        Dim pl As MP500ButtonConfiguration

        Try
            pl = xmlFormatter.Deserialize(sr)
        Catch ex As Exception
            pl = New MP500ButtonConfiguration
        End Try

        sr.Close()

        Return pl
    End Function

    'returns False if there is a parse error
    Public Shared Function ParseTunerString(ByVal tunerStr As String, ByRef Channel As String, ByRef duration As String, ByRef playAlways As Boolean) As Boolean
        'format is "channel, time"
        Dim str As String = tunerStr
        Dim parts() As String
        ' Exactly one comma is needed. On failure the ByRef outputs are left as the caller passed
        ' them.
        parts = str.Split(",")

        If parts.Length = 2 Then
            Channel = parts(0).Trim
            If parts(1).Contains("play always") = True Then
                playAlways = True
                duration = "0"
            Else
                Dim time As String = parts(1).Trim
                ' For example, "12, 30 seconds" gives channel "12", duration "30" and playAlways
                ' False.
                duration = time.Replace(" seconds", "")
                playAlways = False
            End If
            Return True

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the strings that ParseTunerString reads back: "12, 30 seconds" or "12, play always".
    ''' </summary>
    Public Shared Function MakeFriendlyTunerString(ByVal Channel As String, ByVal duration As String, ByVal playAlways As Boolean) As String
        If playAlways = False Then
            Return String.Format("{0}, {1} seconds", Channel, duration)
        Else
            Return String.Format("{0}, play always", Channel)
        End If
    End Function


    Public Shared Function ParsePlaylistLayoutString(ByVal inputString As String, ByRef plName As String, ByRef layoutName As String, ByRef timeout As Integer) As Boolean
        ' The outputs are cleared first, so every failure path returns empty names and a zero
        ' timeout.
        layoutName = ""
        plName = ""
        timeout = 0

        'format can be either 'playlist+layout, timeout' or 'playlist+layout' (no timeout)
        'split the playlist vs timeout
        'split the playlist + layout
        Dim parts() As String
        parts = inputString.Split(",")

        If parts.Length = 2 Then
            If parts(0).Length <> 0 Then
                Dim plParts() As String
                ' Only the parts before and after the first "+" are kept, and the names are not
                ' trimmed.
                plParts = parts(0).Split("+")
                If plParts.Length > 0 Then
                    plName = plParts(0)
                End If
                If plParts.Length > 1 Then
                    layoutName = plParts(1)
                End If
            End If

            Dim timeoutString As String = parts(1).Trim
            ' The number is cut at the first "s". For "30s timeout", sIndex is 2, which leaves
            ' "30" and a timeout of 30. A missing "s", or one at position 0, leaves the timeout at
            ' 0.
            Dim sIndex As Integer = timeoutString.IndexOf("s"c)
            If sIndex > 0 Then
                timeoutString = timeoutString.Remove(sIndex)
                Integer.TryParse(timeoutString, timeout)
            End If

            Return True

        ElseIf parts.Length = 1 Then
            If parts(0).Length <> 0 Then
                Dim plParts() As String
                plParts = parts(0).Split("+")
                If plParts.Length > 0 Then
                    plName = plParts(0)
                End If
                If plParts.Length > 1 Then
                    layoutName = plParts(1)
                End If
            End If

            ' The names are still filled in here, but False marks that the string had no timeout
            ' part.
            Return False

        Else
            Return False
        End If
    End Function

    Public Shared Function MakeFriendlyPlaylistLayoutString(ByVal playlistName As String, ByVal layoutName As String, ByVal timeout As Integer) As String
        ' A zero timeout omits the suffix, so parsing the result takes the single-part branch and
        ' gets timeout 0 back.
        If timeout <> 0 Then
            Return String.Format("{0}+{1}, {2}s timeout", playlistName, layoutName, timeout.ToString)
        Else
            Return String.Format("{0}+{1}", playlistName, layoutName)
        End If
    End Function

End Class
