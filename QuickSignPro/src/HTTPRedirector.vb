''' <summary>
''' Resolves a requested name either to a registered file path or inline string, or to a path under
''' a root directory. Unregistered names are confined to that root: if a name resolves outside it,
''' the result is Nothing. IsString tells the caller whether GetFileAndPath returned content or a
''' path. Clear drops all registrations but keeps the root.
''' </summary>
Public Class HTTPRedirector
    Private Class RedirectedItem
        Private bIsString As Boolean
        Private m_FilePathorData As String
        Public Sub New(ByVal FilePathorStringData As String, ByVal IsString As Boolean)
            Me.bIsString = IsString
            Me.m_FilePathorData = FilePathorStringData
        End Sub
        ''' <summary>
        ''' It is declared without a type, so callers receive Object.
        ''' </summary>
        Public ReadOnly Property FilePathOrData()
            Get
                Return (m_FilePathorData)
            End Get
        End Property

        Public ReadOnly Property IsString()
            Get
                Return (bIsString)
            End Get
        End Property
    End Class

    Private m_DefaultRootDir As String = ""
    Public ReadOnly Property RootDirectory()
        Get
            Return (m_DefaultRootDir)
        End Get
    End Property

    Private rlist As Dictionary(Of String, RedirectedItem)

    Public Sub New(ByVal DefaultRootDir As String)
        m_DefaultRootDir = DefaultRootDir
        rlist = New System.Collections.Generic.Dictionary(Of String, RedirectedItem)
    End Sub
    Public Sub Add(ByVal filename_key As String, ByVal filepathOrData As String, ByVal IsString As Boolean)
        ' The first registration for a key wins, and later Adds with the same key are ignored
        ' silently.
        If rlist.ContainsKey(filename_key) = False Then
            Dim ri As RedirectedItem
            ri = New RedirectedItem(filepathOrData, IsString)
            rlist.Add(filename_key, ri)
        End If
    End Sub
    Public Function GetFileAndPath(ByVal request_file As String) As String
        If rlist.ContainsKey(request_file) Then
            Dim ri As RedirectedItem = rlist(request_file)
            Return (ri.FilePathOrData)
        Else
            Dim basePath As String = Me.m_DefaultRootDir & "/"
            Dim candidate As String = basePath & request_file
            Try
                ' GetFullPath collapses "..". With root "C:\site", the request "../x.txt" becomes
                ' "C:\x.txt", which does not start with "C:\site\", so the result is Nothing.
                Dim fullBase As String = System.IO.Path.GetFullPath(basePath)
                Dim fullCandidate As String = System.IO.Path.GetFullPath(candidate)
                ' The trailing separator stops a sibling such as "C:\site2\a" from passing the
                ' prefix test for "C:\site".
                If Not fullBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                    fullBase &= System.IO.Path.DirectorySeparatorChar
                End If
                If Not fullCandidate.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase) Then
                    Return (Nothing)
                End If
            Catch ex As Exception
                ' Paths that GetFullPath cannot resolve, such as ones with invalid characters,
                ' also yield Nothing.
                Return (Nothing)
            End Try
            ' It returns the joined path as built, not the normalized one.
            Return (candidate)
        End If
    End Function

    Public Function IsString(ByVal request_file As String) As Boolean
        If rlist.ContainsKey(request_file) Then
            Dim ri As RedirectedItem = rlist(request_file)
            Return (ri.IsString)
        Else
            Return (False)
        End If
    End Function

    Public Sub Clear()
        rlist.Clear()
    End Sub
End Class
