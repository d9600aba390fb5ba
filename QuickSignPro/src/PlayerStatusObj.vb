''' <summary>
''' Keeps process-wide runtime status for each player in a dictionary keyed by MAC address, created
''' lazily through Instance. The readers (GetStatusItem, the default Template indexer and Video)
''' never add entries and fall back to "?" or a fresh StatusItem for unknown keys. SetCurrent
''' replaces or creates an entry, AddPlayer adds a default entry only when absent, and DeletePlayer
''' removes one. Keys use the default string comparer, so MAC lookups are case-sensitive.
''' </summary>
Public Class PlayerStatusObj
    Private Shared m_instance As PlayerStatusObj
    Private pd As New Dictionary(Of String, StatusItem)

    '   get the singleton object.  Constructor is protected so use this method
    Public Shared Function Instance() As PlayerStatusObj
        If m_instance Is Nothing Then
            m_instance = New PlayerStatusObj
        End If
        Return m_instance
    End Function
    '
    Protected Sub New()

    End Sub

    Public Class StatusItem
        Public template As String = "?"
        Public video As String = "?"
        Public schedule As String = "<none>"
        Public schedule_pl As String = "<none>"
        Public schedule_layout As String = "<none>"
    End Class


    ''' <summary>
    ''' For an unknown MAC the returned item is detached, so changes to it are not stored.
    ''' </summary>
    Public Function GetStatusItem(ByVal macAddr As String) As StatusItem

        If pd.ContainsKey(macAddr) Then
            Return pd(macAddr)
        End If

        Return New StatusItem()
    End Function


    ''' <summary>
    ''' Because this is the default property, statusObj(mac) returns the template text.
    ''' </summary>
    Default Public ReadOnly Property Template(ByVal macAddr As String) As String
        Get
            If pd.ContainsKey(macAddr) Then
                Return pd(macAddr).template
            End If
            Return "?"
        End Get

    End Property

    ReadOnly Property Video(ByVal macaddr As String) As String
        Get
            If pd.ContainsKey(macaddr) Then
                Return pd(macaddr).video
            End If
            Return "?"
        End Get
    End Property

    ''' <summary>
    ''' Stores the caller's StatusItem reference itself; for a new MAC, AddPlayer's placeholder is
    ''' overwritten at once.
    ''' </summary>
    Public Sub SetCurrent(ByVal macAddr As String, ByVal si As StatusItem)
        If pd.ContainsKey(macAddr) Then
            pd(macAddr) = si
        Else
            AddPlayer(macAddr)
            pd(macAddr) = si
        End If
    End Sub

    Public Sub AddPlayer(ByVal macAddr As String)
        If Not pd.ContainsKey(macAddr) Then
            pd.Add(macAddr, New StatusItem())
        End If
    End Sub

    Public Sub DeletePlayer(ByVal macAddr As String)
        If pd.ContainsKey(macAddr) Then
            pd.Remove(macAddr)
        End If
    End Sub

End Class
