' Builds one wrapper object for each application table over a single database interface and hands
' them out through read-only properties, so all callers share the same wrapper instances.
' Construction only creates the wrappers. FillDataTables must run before their contents are read,
' and it loads eight of them in a fixed order. The last-update and player-state wrappers are built
' with the interface but are not filled here, while the MP400A state and the control log are built
' without it. The parameterless constructor leaves every field Nothing.
Imports CCMServerLib 'clsDBI

Public Class DataManagerQS
    Private objLock As New Object
    Private m_DTPlayerInfo As DTPlayerInfo
    Private m_DTPlaylistInfo As DTPlaylistInfo
    Private m_DTLastUpdate As DTLastUpdate
    Private m_DTPlayerState As DTPlayerState
    Private m_DTMedia As DTMedia
    Private m_DTImages As DTImages
    Private m_DTControlLog As DTControlLog
    Private m_MP400AState As MP400AState
    Private m_DTTemplateInfo As DTTemplateInfo

    Private m_DTChannelInfo As DTChannelInfo
    Private m_DTButtonConfig As DTButtonConfig
    Private m_DTScheduleInfo As DTScheduleInfo

    Private PlayerInfoCols() As String
    Private PlaylistInfoCols() As String
    Private ScheduleInfoCols() As String
    Private mSiteDBI As CCMServerLib.IDBI

    ''' <summary>
    ''' This constructor builds nothing. A manager made this way returns Nothing from each property,
    ''' and FillDataTables fails with a null reference.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Sub New(ByVal siteDBI As CCMServerLib.IDBI)
        mSiteDBI = siteDBI
        ' The interface is kept in mSiteDBI for the DBI property and is also handed to each
        ' wrapper that Initialize creates.
        Initialize(siteDBI)
    End Sub

    Private Sub Initialize(ByVal siteDBI As CCMServerLib.IDBI)
        m_DTPlayerInfo = New DTPlayerInfo(siteDBI)
        m_DTPlaylistInfo = New DTPlaylistInfo(siteDBI)
        m_DTTemplateInfo = New DTTemplateInfo(siteDBI)

        m_DTLastUpdate = New DTLastUpdate(siteDBI)
        m_DTPlayerState = New DTPlayerState(siteDBI)
        m_DTMedia = New DTMedia(siteDBI)
        m_MP400AState = New MP400AState
        m_DTControlLog = New DTControlLog
        m_DTImages = New DTImages(siteDBI)

        m_DTChannelInfo = New DTChannelInfo(siteDBI)
        m_DTButtonConfig = New DTButtonConfig(siteDBI)
        m_DTScheduleInfo = New DTScheduleInfo(siteDBI)
    End Sub

    Public ReadOnly Property DataTablePlayerInfo() As DTPlayerInfo
        Get
            Return m_DTPlayerInfo
        End Get
    End Property

    Public ReadOnly Property DataTablePlaylistInfo() As DTPlaylistInfo
        Get
            Return m_DTPlaylistInfo
        End Get
    End Property

    Public ReadOnly Property DataTableLastUpdate() As DTLastUpdate
        Get
            Return m_DTLastUpdate
        End Get
    End Property

    Public ReadOnly Property DataTablePlayerState() As DTPlayerState
        Get
            Return m_DTPlayerState
        End Get
    End Property

    Public ReadOnly Property DataTableControlLog() As DTControlLog
        Get
            Return m_DTControlLog
        End Get
    End Property

    Public ReadOnly Property GetMP400AState() As MP400AState
        Get
            Return m_MP400AState
        End Get
    End Property

    ' Keep track of media here, so we only need one instance of each if something is assigned multiple times
    Public ReadOnly Property DataTableMedia() As DTMedia
        Get
            Return m_DTMedia
        End Get
    End Property

    Public ReadOnly Property DataTableTemplateInfo() As DTTemplateInfo
        Get
            Return m_DTTemplateInfo
        End Get
    End Property

    Public ReadOnly Property DataTableImages() As DTImages
        Get
            Return m_DTImages
        End Get
    End Property

    Public ReadOnly Property DataTableChannelInfo() As DTChannelInfo
        Get
            Return m_DTChannelInfo
        End Get
    End Property

    Public ReadOnly Property DataTableButtonConfig() As DTButtonConfig
        Get
            Return m_DTButtonConfig
        End Get
    End Property

    Public ReadOnly Property DataTableScheduleInfo() As DTScheduleInfo
        Get
            Return m_DTScheduleInfo
        End Get
    End Property


    ''' <summary>
    ''' Carries an error flag and a message as a pair, both set through its constructor.
    ''' </summary>
    Public Class DataManagerInitResult
        Public gotError As Boolean
        Public resultMessage As String
        Public Sub New(ByVal gotErr As Boolean, ByVal result As String)
            gotError = gotErr
            resultMessage = result
        End Sub
    End Class

    ''' <summary>
    ''' Every table is attempted even after a failure, and each failure adds one "Database error:"
    ''' line, so two failing tables give a two-line message. errMessage is assigned only when
    ''' something failed and is left untouched on success.
    ''' </summary>
    Public Function FillDataTables(ByRef errMessage As String) As Boolean
        ' All eight Fill calls share strErr, and it is not cleared between them.
        Dim strErr As String = ""
        Dim errRes As String = ""
        If Not DataTablePlayerInfo.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf
        If Not DataTablePlaylistInfo.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf
        If Not DataTableMedia.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf
        If Not DataTableTemplateInfo.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf
        If Not DataTableImages.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf
        If Not DataTableChannelInfo.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf
        If Not DataTableButtonConfig.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf
        If Not DataTableScheduleInfo.Fill(strErr) Then errRes += "Database error: " + strErr + vbCrLf

        ' An empty collected message is the only sign of success, and the return value mirrors it.
        If errRes.Length <> 0 Then
            errMessage = errRes
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the same interface the wrappers were built with.
    ''' </summary>
    Public ReadOnly Property DBI() As CCMServerLib.IDBI
        Get
            Return mSiteDBI
        End Get
    End Property

End Class
