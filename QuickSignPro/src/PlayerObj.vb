' Holds one player's details in memory (name, IP, MAC, description, type, deserialized playlist
' and existing-file list) so callers avoid repeated table lookups. The DataRow constructor reads
' columns by index through GetData with "" fallbacks, deserializes the playlist and existing list,
' and keeps the row reference. Property setters change only these fields and never write back to
' the row. The two ToString overloads render the fields according to the FORMAT_ constants.
Imports System.Data
Imports EvlaLia

' to keep player stuff out of database hit in a loop
'   we are going to keep a dictionary indexed by mac address
'       each dictionary entry will consist of
'               IP, port, template_id

Public Class PlayerObj
    ''' <summary>
    ''' Selects what the parameterless ToString returns; it starts at 0, which means name and IP.
    ''' </summary>
    Private m_ToStringFormat As Integer
    Private m_IpAddress As String = ""
    Private m_PlayerName As String = ""
    Private m_Port As Integer
    Private m_PLObj As PlayListObj
    Private m_ExistingObj As ExistingListObj
    Private m_MACAddress As String = ""
    Private m_Tag As Object
    Private m_TemplateEnabled As Boolean = False
    Private m_LayoutCanvas As LayoutCanvas
    Private m_InSync As Boolean = False
    Private m_Description As String = ""
    Private m_PlayerType As String = ""
    ''' <summary>
    ''' Reference to the source row; it stays Nothing for objects built with the parameterless
    ''' constructor.
    ''' </summary>
    Private mRow As DataRow = Nothing

    ''' <summary>
    ''' FORMAT_NAME_AND_IP and FORMAT_DEFAULT share the value 0, so both select the same Case
    ''' branch.
    ''' </summary>
    Public Const FORMAT_NAME_AND_IP = 0
    Public Const FORMAT_DEFAULT = 0
    Public Const FORMAT_NAME_ONLY = 1
    Public Const FORMAT_IP_ONLY = 2
    Public Const FORMAT_MAC_ONLY = 3
    Public Const FORMAT_MAC_NAME_ONLY = 4
    Public Const FORMAT_IP_MAC_NAME = 5

    ''' <summary>
    ''' Gives an empty playlist and existing list so the PlayList and ExistingList properties are
    ''' not Nothing on a blank player.
    ''' </summary>
    Public Sub New()
        m_PlayerName = ""
        m_IpAddress = ""
        ToStringFormat = 0
        m_PLObj = New PlayListObj
        m_ExistingObj = New ExistingListObj
        mRow = Nothing
    End Sub
    '
    Public Sub New(ByVal row As DataRow)

        Dim dtPlayerInfo As DTPlayerInfo
        Dim ss, ss2 As String

        ' GetData is called on a fresh DTPlayerInfo rather than on the data manager's shared
        ' table.
        dtPlayerInfo = New DTPlayerInfo

        m_PlayerName = CType(dtPlayerInfo.GetData(row, 3, ""), String)
        ' The IP is read through GetData, like the other columns.
        m_IpAddress = CType(dtPlayerInfo.GetData(row, 1, ""), String)

        ' Column 11 holds the serialized playlist; column 10, read below, holds the serialized
        ' existing-file list.
        ss = CType(dtPlayerInfo.GetData(row, 11, ""), String) ' playlist xml
        m_PLObj = PlayListObj.DeSerialize(ss)

        m_MACAddress = CType(dtPlayerInfo.GetData(row, 0, ""), String) ' mac address
        ss2 = CType(dtPlayerInfo.GetData(row, 10, ""), String)
        m_ExistingObj = ExistingListObj.DeSerialize(ss2)

        ' Later edits through the setters leave this row unchanged.
        mRow = row
        m_Description = CType(dtPlayerInfo.GetData(row, 4, ""), String)

        m_PlayerType = CType(dtPlayerInfo.GetData(row, 9, ""), String)

    End Sub

    Public Property IPAddress() As String
        Get
            Return m_IpAddress
        End Get
        Set(ByVal value As String)
            m_IpAddress = value
        End Set
    End Property
    '
    Public Property PlayerName() As String
        Get
            Return m_PlayerName
        End Get
        Set(ByVal value As String)
            m_PlayerName = value
        End Set
    End Property
    '
    Public Property PlayList() As PlayListObj
        Get
            Return m_PLObj
        End Get
        Set(ByVal value As PlayListObj)
            m_PLObj = value
        End Set
    End Property
    '
    Public Property ExistingList() As ExistingListObj
        Get
            Return m_ExistingObj
        End Get
        Set(ByVal value As ExistingListObj)
            m_ExistingObj = value
        End Set
    End Property
    '
    Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal value As Object)
            m_Tag = value
        End Set
    End Property
    '
    Public Property [MACAddress]() As String
        Get
            Return m_MACAddress
        End Get
        Set(ByVal Value As String)
            m_MACAddress = Value
        End Set
    End Property
    '
    Public Property ToStringFormat() As Integer
        Get
            Return m_ToStringFormat
        End Get
        Set(ByVal Value As Integer)
            m_ToStringFormat = Value
        End Set
    End Property
    '
    Public Overrides Function ToString() As String
        ' Format code or name can force the IP-only result; because Or evaluates both sides,
        ' PlayerName must not be Nothing. Example: an empty name with FORMAT_IP_MAC_NAME still
        ' returns only the IP.
        If ToStringFormat = FORMAT_IP_ONLY Or m_PlayerName.Length = 0 Then
            Return IPAddress
        End If
        Select Case ToStringFormat
            Case FORMAT_NAME_AND_IP
                Return PlayerName & ", " & IPAddress
            Case FORMAT_NAME_ONLY
                Return PlayerName
            Case FORMAT_MAC_ONLY
                Return [MACAddress]
            Case FORMAT_MAC_NAME_ONLY
                Return [MACAddress] & ", " & PlayerName
            Case FORMAT_IP_MAC_NAME
                Return IPAddress & ", " & [MACAddress] & ", " & PlayerName
            ' Unrecognized codes fall back to the "name, IP" layout.
            Case Else
                Return PlayerName & ", " & IPAddress
        End Select
    End Function
    '
    Public Overloads Function ToString(ByVal formatCode As Integer) As String

        ' This overload applies the same IP-only rule but takes the format from the argument
        ' instead of ToStringFormat.
        If formatCode = FORMAT_IP_ONLY Or m_PlayerName.Length = 0 Then
            Return IPAddress
        End If

        Select Case formatCode
            Case FORMAT_NAME_AND_IP
                Return [String].Format("{0,-18}", IPAddress) & PlayerName
            Case FORMAT_NAME_ONLY
                Return PlayerName
            Case FORMAT_MAC_ONLY
                Return [MACAddress]
            Case FORMAT_MAC_NAME_ONLY
                Return [String].Format("{0,-18}", MACAddress) & PlayerName
            Case FORMAT_IP_MAC_NAME
                ' IP and MAC each occupy an 18-character left-aligned column before the name.
                Return [String].Format("{0,-18}", IPAddress) & [String].Format("{0,-18}", [MACAddress]) & PlayerName
            Case Else
                Return PlayerName & ", " & IPAddress
        End Select
    End Function
    '
    Public Property Template() As LayoutCanvas
        Get
            Return Me.m_LayoutCanvas
        End Get
        Set(ByVal value As LayoutCanvas)
            Me.m_LayoutCanvas = value
        End Set
    End Property

    Public Property TemplateEnabled() As Boolean
        Get
            Return Me.m_TemplateEnabled
        End Get
        Set(ByVal value As Boolean)
            Me.m_TemplateEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' This flag lives only in memory; the DataRow constructor does not fill it, so it starts
    ''' False.
    ''' </summary>
    Public Property InSync() As Boolean
        Get
            Return m_InSync
        End Get
        Set(ByVal value As Boolean)
            m_InSync = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    Public Property PlayerType() As String
        Get
            Return m_PlayerType
        End Get
        Set(ByVal value As String)
            m_PlayerType = value
        End Set
    End Property

End Class
