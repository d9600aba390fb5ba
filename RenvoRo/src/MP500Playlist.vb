' Models a layered media playlist and serialises it to text with a [CONTROL] header and a numbered
' [LIST] section. Entries are small classes tagged by entryType, and the Add methods append them
' to one ordered list. Each generator walks that list, casts by tag and writes one ENTRYn line per
' handled entry. Entries flagged useDefaultLocation take their position from the playlist-wide
' panel location at generation time, so changing that location after adding entries still affects
' them. The browser generator renders browser, picture and loop entries; the video generator
' renders video, picture, tuner and loop entries.
Imports System.Collections.Generic
Public Class MP500Playlist

    ''' <summary>
    ''' The generators compare this tag, not the runtime class, to pick a branch and cast. A tag
    ''' with no branch in a generator writes nothing there but still consumes an entry number.
    ''' </summary>
    Public Enum PlaylistEntryTypes
        etBrowser
        etLoop
        etPicture
        etPlayerVolume
        etPlayerMute
        etStream
        etTuner
        etVideo
    End Enum

    Public Enum PlaylistLayerTypes
        ltBrowser
        ltVideo
        ltNone
    End Enum


    ''' <summary>
    ''' Each subclass constructor sets entryType to its own tag, and the generators rely on that
    ''' pairing, since CType to the wrong subclass throws InvalidCastException.
    ''' </summary>
    Public MustInherit Class PlaylistEntry
        Public entryType As PlaylistEntryTypes
    End Class

    Public Class PlaylistEntryVideo
        Inherits PlaylistEntry
        Public FileName As String
        ''' <summary>
        ''' True means the generator ignores Location and writes the playlist-wide position read
        ''' through LeftX, TopY, Width and Height at generation time.
        ''' </summary>
        Public useDefaultLocation As Boolean = True
        ''' <summary>
        ''' Each entry starts with its own fresh PanelLocation; the Add overloads taking a
        ''' PanelLocation replace it with the caller's instance, not a copy.
        ''' </summary>
        Public Location As New PanelLocation
        ''' <summary>
        ''' Zero suppresses the duration attribute entirely; any other value, negative included, is
        ''' written as duration=n.
        ''' </summary>
        Public durationSeconds As Integer = 0
        ''' <summary>
        ''' 255 (&amp;HFF) is the default and is left out of the output; any other value is written
        ''' as alpha=n, so 128 gives alpha=128.
        ''' </summary>
        Public alphaNumber As Integer = &HFF

        Public Sub New()
            entryType = PlaylistEntryTypes.etVideo
        End Sub
    End Class

    Public Class PlaylistEntryLoop
        Inherits PlaylistEntry
        ''' <summary>
        ''' Written as-is after LOOP, so AddLoopAlwaysEntry, which leaves it at 0, produces the line
        ''' ENTRYn = LOOP,0.
        ''' </summary>
        Public Count As Integer = 0

        Public Sub New()
            entryType = PlaylistEntryTypes.etLoop
        End Sub
    End Class

    Public Class PlaylistEntryBrowser
        Inherits PlaylistEntry
        Public BrowserItem As String
        Public useDefaultLocation As Boolean = True
        Public Location As New PanelLocation
        Public durationSeconds As Integer = 0
        Public alphaNumber As Integer = &HFF
        Public Sub New()
            entryType = PlaylistEntryTypes.etBrowser
        End Sub
    End Class

    Public Class PlaylistEntryPicture
        Inherits PlaylistEntry
        Public FileName As String
        Public useDefaultLocation As Boolean = True
        Public Location As New PanelLocation
        Public durationSeconds As Integer = 0
        Public alphaNumber As Integer = &HFF

        Public Sub New()
            entryType = PlaylistEntryTypes.etPicture
        End Sub
    End Class

    Public Class PlaylistEntryTuner
        Inherits PlaylistEntry
        ''' <summary>
        ''' Inserted verbatim after TUNER, in the output line; only the video generator renders
        ''' tuner entries.
        ''' </summary>
        Public Channel As String
        Public useDefaultLocation As Boolean = True
        Public Location As New PanelLocation
        Public durationSeconds As Integer = 0
        Public alphaNumber As Integer = &HFF
        Public Sub New()
            entryType = PlaylistEntryTypes.etTuner
        End Sub


    End Class




    Public Sub New()

    End Sub

    ''' <summary>
    ''' List order is output order; the Playlist property can swap this instance for another list.
    ''' </summary>
    Private mPLEntryList As New List(Of PlaylistEntry)

    ''' <summary>
    ''' Playlist-wide position used by every entry whose useDefaultLocation is True. It starts at 0,
    ''' 0, 100, 100, the same values SetFullScreen writes.
    ''' </summary>
    Private mPanelLocation As New PanelLocation

    Private mEnabled As Boolean = False
    Public Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Boolean)
            mEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Byte parameters keep each value in 0 to 255 here. The Integer properties below set the same
    ''' fields, and out-of-range values there fail with OverflowException inside PanelLocation.
    ''' </summary>
    Public Sub SetDefaultLocation(ByVal leftX As Byte, ByVal topY As Byte, ByVal width As Byte, ByVal height As Byte)
        mPanelLocation.SetLocation(leftX, topY, width, height)
    End Sub

    Public Sub SetFullScreen()
        mPanelLocation.SetLocation(0, 0, 100, 100)
    End Sub


    ''' <summary>
    ''' These four properties read and write the default location directly, so a change made after
    ''' entries were added reaches every default-located entry at the next generation.
    ''' </summary>
    Public Property LeftX() As Integer
        Get
            Return mPanelLocation.LeftX
        End Get
        Set(ByVal value As Integer)
            mPanelLocation.LeftX = value
        End Set
    End Property
    Public Property TopY() As Integer
        Get
            Return mPanelLocation.TopY
        End Get
        Set(ByVal value As Integer)
            mPanelLocation.TopY = value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return mPanelLocation.Width
        End Get
        Set(ByVal value As Integer)
            mPanelLocation.Width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return mPanelLocation.Height
        End Get
        Set(ByVal value As Integer)
            mPanelLocation.Height = value
        End Set
    End Property

    Private mLayerType As PlaylistLayerTypes = PlaylistLayerTypes.ltVideo
    Public Property LayerType() As PlaylistLayerTypes
        Get
            Return mLayerType
        End Get
        Set(ByVal value As PlaylistLayerTypes)
            mLayerType = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the live list, so adding or removing items through it changes what the
    ''' generators emit; the setter replaces the list by reference.
    ''' </summary>
    Public Property Playlist() As List(Of PlaylistEntry)
        Get
            Return mPLEntryList
        End Get
        Set(ByVal Value As List(Of PlaylistEntry))
            mPLEntryList = Value
        End Set
    End Property

    Public Sub ClearPlaylistEntries()
        mPLEntryList.Clear()
    End Sub

    Public Sub AddVideoPLEntry(ByVal FileName As String)
        Dim pe As PlaylistEntryVideo = New PlaylistEntryVideo
        pe.FileName = FileName
        mPLEntryList.Add(pe)
    End Sub

    ''' <summary>
    ''' The entry keeps a reference to pl, so later changes to pl alter this entry's output;
    ''' PanelLocation.Copy gives an independent instance when that sharing is unwanted.
    ''' </summary>
    Public Sub AddVideoPLEntry(ByVal FileName As String, ByVal pl As PanelLocation)
        Dim pe As PlaylistEntryVideo = New PlaylistEntryVideo
        pe.FileName = FileName
        pe.useDefaultLocation = False
        pe.Location = pl
        mPLEntryList.Add(pe)
    End Sub

    Public Sub AddBrowserPLEntry(ByVal BrowserItemName As String)
        Dim pe As PlaylistEntryBrowser = New PlaylistEntryBrowser
        pe.BrowserItem = BrowserItemName
        mPLEntryList.Add(pe)
    End Sub

    Public Sub AddBrowserPLEntry(ByVal BrowserItemName As String, ByVal pl As PanelLocation)
        Dim pe As PlaylistEntryBrowser = New PlaylistEntryBrowser
        pe.BrowserItem = BrowserItemName
        pe.useDefaultLocation = False
        pe.Location = pl
        mPLEntryList.Add(pe)
    End Sub

    ''' <summary>
    ''' A durationSeconds of 0 means the line carries no duration attribute.
    ''' </summary>
    Public Sub AddPicturePLEntry(ByVal FileName As String, ByVal durationSeconds As Integer)
        Dim pe As PlaylistEntryPicture = New PlaylistEntryPicture
        pe.FileName = FileName
        pe.durationSeconds = durationSeconds
        mPLEntryList.Add(pe)
    End Sub
    Public Sub AddPicturePLEntry(ByVal FileName As String, ByVal durationSeconds As Integer, ByVal pl As PanelLocation)
        Dim pe As PlaylistEntryPicture = New PlaylistEntryPicture
        pe.FileName = FileName
        pe.durationSeconds = durationSeconds
        pe.useDefaultLocation = False
        pe.Location = pl
        mPLEntryList.Add(pe)
    End Sub


    ''' <summary>
    ''' Accepts any PlaylistEntry subclass as given; its entryType must match its class for the
    ''' generators' casts to succeed.
    ''' </summary>
    Public Sub AddPlaylistEntry(ByVal ple As PlaylistEntry)
        mPLEntryList.Add(ple)
    End Sub

    ''' <summary>
    ''' Equivalent to AddLoopEntry(0): the loop line is written with count 0.
    ''' </summary>
    Public Sub AddLoopAlwaysEntry()
        Dim lp As PlaylistEntryLoop = New PlaylistEntryLoop
        mPLEntryList.Add(lp)
    End Sub

    ''' <summary>
    ''' count is written verbatim after LOOP, so 3 gives ENTRYn = LOOP,3.
    ''' </summary>
    Public Sub AddLoopEntry(ByVal count As Integer)
        Dim lp As PlaylistEntryLoop = New PlaylistEntryLoop
        lp.Count = count
        mPLEntryList.Add(lp)
    End Sub

    ''' <summary>
    ''' Both public generators pass the current entry list to the private overloads, which read the
    ''' default location through Me at generation time.
    ''' </summary>
    Public Function CreateMultiLayerBrowserPlayList() As String
        Return CreateMultiLayerBrowserPlayList(mPLEntryList)
    End Function

    Public Function CreateMultiLayerVideoPlayList() As String
        Return CreateMultiLayerVideoPlayList(mPLEntryList)
    End Function

    ''' <summary>
    ''' The header marks LayerType=Browser. This generator handles browser, picture and loop tags;
    ''' video and tuner entries produce no line here.
    ''' </summary>
    Private Function CreateMultiLayerBrowserPlayList(ByVal PL As List(Of PlaylistEntry)) As String
        Dim resultPlayList As String = ""

        resultPlayList = "[CONTROL]" + vbCrLf
        resultPlayList += "PlaylistVersion=2.0" + vbCrLf
        resultPlayList += "LayerType=Browser" + vbCrLf
        resultPlayList += "[LIST]" + vbCrLf
        ' entryCount follows list position, not the lines written: for a list of Video, Browser,
        ' Loop this generator writes ENTRY2 and ENTRY3 but no ENTRY1.
        Dim entryCount As Integer = 1

        Dim ple As PlaylistEntry
        For Each ple In PL
            If ple.entryType = PlaylistEntryTypes.etBrowser Then
                Dim peBrowser As PlaylistEntryBrowser
                peBrowser = CType(ple, PlaylistEntryBrowser)
                ' Item News at default location 0, 0, 100, 100, with duration 0 and alpha 255,
                ' gives ENTRY1 = Browser, News, xleft=0, yupper=0, xsize=100, ysize=100.
                resultPlayList += "ENTRY" + entryCount.ToString + " = Browser, " + peBrowser.BrowserItem
                If peBrowser.useDefaultLocation = True Then
                    resultPlayList += ", xleft=" + Me.LeftX.ToString
                    resultPlayList += ", yupper=" + Me.TopY.ToString
                    resultPlayList += ", xsize=" + Me.Width.ToString
                    resultPlayList += ", ysize=" + Me.Height.ToString
                Else
                    resultPlayList += ", xleft=" + peBrowser.Location.LeftX.ToString
                    resultPlayList += ", yupper=" + peBrowser.Location.TopY.ToString
                    resultPlayList += ", xsize=" + peBrowser.Location.Width.ToString
                    resultPlayList += ", ysize=" + peBrowser.Location.Height.ToString
                End If
                If peBrowser.durationSeconds <> 0 Then
                    resultPlayList += ", duration=" + peBrowser.durationSeconds.ToString
                End If
                If peBrowser.alphaNumber <> 255 Then
                    resultPlayList += ", alpha=" + peBrowser.alphaNumber.ToString
                End If
                resultPlayList += vbCrLf

            ElseIf ple.entryType = PlaylistEntryTypes.etPicture Then
                Dim pePicture As PlaylistEntryPicture
                pePicture = CType(ple, PlaylistEntryPicture)
                ' Picture lines follow the same attribute order as browser lines: position, then
                ' optional duration, then optional alpha; a.jpg with 10 seconds ends ...,
                ' ysize=100, duration=10.
                resultPlayList += "ENTRY" + entryCount.ToString + " = PICTURE, " + pePicture.FileName
                If pePicture.useDefaultLocation = True Then
                    resultPlayList += ", xleft=" + Me.LeftX.ToString
                    resultPlayList += ", yupper=" + Me.TopY.ToString
                    resultPlayList += ", xsize=" + Me.Width.ToString
                    resultPlayList += ", ysize=" + Me.Height.ToString
                Else
                    resultPlayList += ", xleft=" + pePicture.Location.LeftX.ToString
                    resultPlayList += ", yupper=" + pePicture.Location.TopY.ToString
                    resultPlayList += ", xsize=" + pePicture.Location.Width.ToString
                    resultPlayList += ", ysize=" + pePicture.Location.Height.ToString
                End If
                If pePicture.durationSeconds <> 0 Then
                    resultPlayList += ", duration=" + pePicture.durationSeconds.ToString
                End If
                If pePicture.alphaNumber <> 255 Then
                    resultPlayList += ", alpha=" + pePicture.alphaNumber.ToString
                End If
                resultPlayList += vbCrLf

            ElseIf ple.entryType = PlaylistEntryTypes.etLoop Then
                Dim peLoop As PlaylistEntryLoop
                peLoop = CType(ple, PlaylistEntryLoop)
                ' Loop lines carry no position, duration or alpha and have no space after the
                ' comma, unlike the media lines.
                resultPlayList += "ENTRY" + entryCount.ToString + " = LOOP," + peLoop.Count.ToString + vbCrLf
            End If
            ' Incremented for every entry, including ones no branch matched.
            entryCount += 1
        Next
        Return resultPlayList
    End Function

    ''' <summary>
    ''' The header marks LayerType=Video. This generator handles video, picture, tuner and loop
    ''' tags; browser entries are skipped but still take a number.
    ''' </summary>
    Private Function CreateMultiLayerVideoPlayList(ByVal PL As List(Of PlaylistEntry)) As String
        Dim resultPlayList As String = ""

        resultPlayList = "[CONTROL]" + vbCrLf
        resultPlayList += "PlaylistVersion=2.0" + vbCrLf
        resultPlayList += "LayerType=Video" + vbCrLf
        resultPlayList += "[LIST]" + vbCrLf
        Dim entryCount As Integer = 1

        Dim ple As PlaylistEntry
        For Each ple In PL
            If ple.entryType = PlaylistEntryTypes.etVideo Then
                Dim peVideo As PlaylistEntryVideo
                peVideo = CType(ple, PlaylistEntryVideo)
                resultPlayList += "ENTRY" + entryCount.ToString + " = VIDEO, " + peVideo.FileName
                ' Same location choice as the browser generator: the shared default when
                ' useDefaultLocation is True, otherwise the entry's own Location.
                If peVideo.useDefaultLocation = True Then
                    resultPlayList += ", xleft=" + Me.LeftX.ToString
                    resultPlayList += ", yupper=" + Me.TopY.ToString
                    resultPlayList += ", xsize=" + Me.Width.ToString
                    resultPlayList += ", ysize=" + Me.Height.ToString
                Else
                    resultPlayList += ", xleft=" + peVideo.Location.LeftX.ToString
                    resultPlayList += ", yupper=" + peVideo.Location.TopY.ToString
                    resultPlayList += ", xsize=" + peVideo.Location.Width.ToString
                    resultPlayList += ", ysize=" + peVideo.Location.Height.ToString
                End If
                If peVideo.durationSeconds <> 0 Then
                    resultPlayList += ", duration=" + peVideo.durationSeconds.ToString
                End If
                If peVideo.alphaNumber <> 255 Then
                    resultPlayList += ", alpha=" + peVideo.alphaNumber.ToString
                End If
                resultPlayList += vbCrLf

            ElseIf ple.entryType = PlaylistEntryTypes.etPicture Then
                Dim pePicture As PlaylistEntryPicture
                pePicture = CType(ple, PlaylistEntryPicture)
                resultPlayList += "ENTRY" + entryCount.ToString + " = PICTURE, " + pePicture.FileName
                If pePicture.useDefaultLocation = True Then
                    resultPlayList += ", xleft=" + Me.LeftX.ToString
                    resultPlayList += ", yupper=" + Me.TopY.ToString
                    resultPlayList += ", xsize=" + Me.Width.ToString
                    resultPlayList += ", ysize=" + Me.Height.ToString
                Else
                    resultPlayList += ", xleft=" + pePicture.Location.LeftX.ToString
                    resultPlayList += ", yupper=" + pePicture.Location.TopY.ToString
                    resultPlayList += ", xsize=" + pePicture.Location.Width.ToString
                    resultPlayList += ", ysize=" + pePicture.Location.Height.ToString
                End If
                If pePicture.durationSeconds <> 0 Then
                    resultPlayList += ", duration=" + pePicture.durationSeconds.ToString
                End If
                If pePicture.alphaNumber <> 255 Then
                    resultPlayList += ", alpha=" + pePicture.alphaNumber.ToString
                End If
                resultPlayList += vbCrLf

            ElseIf ple.entryType = PlaylistEntryTypes.etTuner Then
                Dim peTuner As PlaylistEntryTuner
                peTuner = CType(ple, PlaylistEntryTuner)
                ' Tuner lines put Channel where the others put a file or item name, followed by
                ' the same attribute sequence.
                resultPlayList += "ENTRY" + entryCount.ToString + " = TUNER, " + peTuner.Channel
                If peTuner.useDefaultLocation = True Then
                    resultPlayList += ", xleft=" + Me.LeftX.ToString
                    resultPlayList += ", yupper=" + Me.TopY.ToString
                    resultPlayList += ", xsize=" + Me.Width.ToString
                    resultPlayList += ", ysize=" + Me.Height.ToString
                Else
                    resultPlayList += ", xleft=" + peTuner.Location.LeftX.ToString
                    resultPlayList += ", yupper=" + peTuner.Location.TopY.ToString
                    resultPlayList += ", xsize=" + peTuner.Location.Width.ToString
                    resultPlayList += ", ysize=" + peTuner.Location.Height.ToString
                End If
                If peTuner.durationSeconds <> 0 Then
                    resultPlayList += ", duration=" + peTuner.durationSeconds.ToString
                End If
                If peTuner.alphaNumber <> 255 Then
                    resultPlayList += ", alpha=" + peTuner.alphaNumber.ToString
                End If
                resultPlayList += vbCrLf

            ElseIf ple.entryType = PlaylistEntryTypes.etLoop Then
                Dim peLoop As PlaylistEntryLoop
                peLoop = CType(ple, PlaylistEntryLoop)
                resultPlayList += "ENTRY" + entryCount.ToString + " = LOOP," + peLoop.Count.ToString + vbCrLf
            End If
            ' Numbering counts skipped entries here too, so the two generators can give different
            ' numbers: in a list of Browser, Video, the video line is ENTRY2.
            entryCount += 1
        Next
        Return resultPlayList
    End Function

End Class
