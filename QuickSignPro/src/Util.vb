Imports System.Net.Sockets
Imports System.Net

Public Class Util

    Private Shared cachedUserDataPath As String

    Public Shared Function GetUserDataPath() As String

        ' Computed once per process; later calls return the cached string.
        If (cachedUserDataPath IsNot Nothing) Then
            Return cachedUserDataPath
        End If

        ' Dropping the last two segments removes both CamViewer and the version folder, e.g.
        ' ...\Company\Product\Version\CamViewer becomes ...\Company\Product.
        cachedUserDataPath = System.IO.Path.Combine(Application.UserAppDataPath, "CamViewer")

        ' Remove the version from the end of the path
        Dim tokens As String() = cachedUserDataPath.Split(System.IO.Path.DirectorySeparatorChar)
        Dim ds As String = Char.ToString(System.IO.Path.DirectorySeparatorChar)
        ' Paths with three segments or fewer are kept whole, CamViewer included.
        If (tokens.Length > 3) Then
            cachedUserDataPath = String.Join(ds, tokens, 0, tokens.Length - 2)
        End If

        Return cachedUserDataPath
    End Function

    Public Shared Function GetRootDirectory() As String
        Dim curDir As String
        Dim RootDir As String = ""
        Try
            curDir = IO.Directory.GetCurrentDirectory
            RootDir = IO.Directory.GetDirectoryRoot(curDir)
        Catch ex As Exception

        End Try
        ' Returns an empty string when the current directory cannot be read.
        Return RootDir
    End Function
    ' Copy a directory to another Directory

    Public Shared Sub CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String, ByVal Overwrite As Boolean)
        ' Copies files, then recurses into subfolders. Only DestPath itself is created; its parent
        ' must already exist. Recursion always passes that check, since each child's parent was
        ' just created.
        Dim SourceDir As New System.IO.DirectoryInfo(SourcePath)
        Dim DestDir As New System.IO.DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If SourceDir.Exists() Then
            ' if destination SubDir's parent SubDir does not exist throw an exception
            If Not DestDir.Parent.Exists Then
                Throw New System.IO.DirectoryNotFoundException("Destination directory does not exist: " & DestDir.Parent.FullName)
            End If

            If Not DestDir.Exists() Then
                DestDir.Create()
            End If

            '-- copy subfolder/cartela
            ' copy all the files of the current SubDir
            For Each FileSubDir As System.IO.FileInfo In SourceDir.GetFiles()
                If Overwrite Then
                    FileSubDir.CopyTo(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name), True)
                Else
                    ' if Not Overwrite then
                    ' only copy the file if it does not exist
                    ' this Is done to avoid an IOException if a file already exists
                    ' this way the other files can be copied anyway...
                    If Not System.IO.File.Exists(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name)) Then
                        FileSubDir.CopyTo(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name), False)
                    End If
                End If
            Next

            ' copy subdirectories and their contents to new location
            For Each subdir As System.IO.DirectoryInfo In SourceDir.GetDirectories()
                CopyDirectory(subdir.FullName, System.IO.Path.Combine(DestDir.FullName, subdir.Name), Overwrite)
            Next
        Else
            Throw New System.IO.DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If
    End Sub

    'SPECIAL HANDLER FOR COPYING LAYOUTS
    Public Shared Sub CopyDirectorySpecial(ByVal SourcePath As String, ByVal DestPath As String, ByVal Overwrite As Boolean, ByVal skipList As List(Of String))
        ' Same as CopyDirectory, but names in skipList are matched exactly, case included, and
        ' only against files directly in SourcePath.
        Dim SourceDir As New System.IO.DirectoryInfo(SourcePath)
        Dim DestDir As New System.IO.DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If SourceDir.Exists() Then
            ' if destination SubDir's parent SubDir does not exist throw an exception
            If Not DestDir.Parent.Exists Then
                Throw New System.IO.DirectoryNotFoundException("Destination directory does not exist: " & DestDir.Parent.FullName)
            End If

            If Not DestDir.Exists() Then
                DestDir.Create()
            End If

            '-- copy subfolder/cartela
            ' copy all the files of the current SubDir

            For Each FileSubDir As System.IO.FileInfo In SourceDir.GetFiles()
                'loop through skip list
                Dim skip As Boolean = False
                For Each skipFile As String In skipList
                    If FileSubDir.Name = skipFile Then
                        'logical filter

                        skip = True
                        Exit For
                    End If
                Next
                If skip Then Continue For


                'proceed
                If Overwrite Then
                    FileSubDir.CopyTo(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name), True)
                Else
                    ' if Not Overwrite then
                    ' only copy the file if it does not exist
                    ' this Is done to avoid an IOException if a file already exists
                    ' this way the other files can be copied anyway...
                    If Not System.IO.File.Exists(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name)) Then
                        FileSubDir.CopyTo(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name), False)
                    End If
                End If
            Next

            ' copy subdirectories and their contents to new location
            For Each subdir As System.IO.DirectoryInfo In SourceDir.GetDirectories()
                ' Subfolders go through CopyDirectory, so skipList does not reach them.
                CopyDirectory(subdir.FullName, System.IO.Path.Combine(DestDir.FullName, subdir.Name), Overwrite)
            Next
        Else
            Throw New System.IO.DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If
    End Sub

    ''' <summary>
    ''' Returns only IPv4 addresses of this host; an empty array if it has none.
    ''' </summary>
    Public Shared Function GetLocalIPs() As IPAddress()
        Dim strHostName As String
        Dim iphe As IPHostEntry
        strHostName = System.Net.Dns.GetHostName()
        iphe = System.Net.Dns.GetHostEntry(strHostName)
        Dim iplist As New List(Of System.Net.IPAddress)
        For Each ipheal As System.Net.IPAddress In iphe.AddressList
            ' Compares enum names: AddressFamily.InterNetwork and ProtocolFamily.InterNetwork both
            ' print as InterNetwork.
            If ipheal.AddressFamily.ToString() = System.Net.Sockets.ProtocolFamily.InterNetwork.ToString() Then
                iplist.Add(ipheal)
            End If
        Next
        Dim strAddr() As System.Net.IPAddress = iplist.ToArray
        Return strAddr
    End Function

    Public Shared Function GetHostName() As String
        Dim strHostName As String
        strHostName = System.Net.Dns.GetHostName()

        Return strHostName
    End Function


    Public Shared Sub DirTest()
    End Sub

    Public Shared Function GetCommonAppDataPath() As String
        Return Application.CommonAppDataPath.ToString()
    End Function

    Public Shared Sub SmartDirectoryDelete(ByVal SourcePath As String, ByVal DestPath As String, ByVal skipList As List(Of String))
        ' Deletes from DestPath the files whose names also exist in SourcePath, except skipped
        ' names. Files present only in DestPath stay. All delete errors are ignored.
        Dim SourceDir As New System.IO.DirectoryInfo(SourcePath)
        Dim DestDir As New System.IO.DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If SourceDir.Exists() Then
            ' Only the parent is checked; when DestPath itself is missing, File.Exists is false
            ' for every name, so nothing is deleted.
            If Not DestDir.Parent.Exists Then
                Return
            End If

            For Each FileSubDir As System.IO.FileInfo In SourceDir.GetFiles()

                'loop through skip list
                Dim skip As Boolean = False
                For Each skipFile As String In skipList
                    If FileSubDir.Name = skipFile Then
                        'logical filter

                        skip = True
                        Exit For
                    End If
                Next
                If skip Then Continue For

                'delete file

                Try

                        If System.IO.File.Exists(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name)) Then
                            System.IO.File.Delete(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name))
                        End If

                Catch ex As Exception
                End Try
            Next


            ' Recursion passes an empty skip list, so skipList applies only to the top level.
            For Each subdir As System.IO.DirectoryInfo In SourceDir.GetDirectories()
                Dim recursiveDir As String = System.IO.Path.Combine(DestDir.FullName, subdir.Name)

                'RECURSIVE CALL

                SmartDirectoryDelete(subdir.FullName, recursiveDir, New List(Of String))

                'DELETE

                Try
                    ' Non-recursive delete: a subfolder that still holds files kept in DestPath
                    ' fails here and is left in place.
                    System.IO.Directory.Delete(recursiveDir)
                Catch ex As Exception

                End Try


            Next
        Else
            Throw New System.IO.DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If
    End Sub

    ''' <summary>
    ''' Deletes only files in DestPath itself matching the wildcard, e.g. "*.tmp"; subfolders are
    ''' untouched. A missing folder returns silently and undeletable files are skipped.
    ''' </summary>
    Public Shared Sub DirectoryDelete(ByVal DestPath As String, ByVal wildcard As String)
        Dim files() As String
        Try
            files = System.IO.Directory.GetFiles(DestPath, wildcard)
        Catch ex As Exception
            Return
        End Try
        For Each dfile As String In files
            Try
                System.IO.File.Delete(dfile)
            Catch ex As Exception
            End Try
        Next
    End Sub

    'JULY 2010
    Public Shared Function DeleteDirAndSubDirs(ByVal Path As String) As Boolean
        ' Returns True also when the folder does not exist; False for an empty path or a failed
        ' delete.
        Dim bReturn As Boolean = True
        If Path = "" Then Return False
        Dim DestDir As String = Path

        'Clean destination

        Try
            If System.IO.Directory.Exists(DestDir) Then System.IO.Directory.Delete(DestDir, True)

        Catch ex As Exception
            bReturn = False
        End Try

        Return bReturn
    End Function

    'JULY 2010
    'MOVE FOLDER
    Public Shared Sub MoveDirectory(ByVal SourcePath As String, ByVal DestPath As String)
        ' Moves files only; the source folder tree is left behind, empty. A name already in the
        ' destination makes MoveTo throw, leaving earlier files already moved.
        Dim SourceDir As New System.IO.DirectoryInfo(SourcePath)
        Dim DestDir As New System.IO.DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If SourceDir.Exists() Then
            ' if destination SubDir's parent SubDir does not exist throw an exception
            If Not DestDir.Parent.Exists Then
                Throw New System.IO.DirectoryNotFoundException("Destination directory does not exist: " & DestDir.Parent.FullName)
            End If

            If Not DestDir.Exists() Then
                DestDir.Create()
            End If

            ' move all the files of the current SubDir

            For Each FileSubDir As System.IO.FileInfo In SourceDir.GetFiles()

                'proceed

                FileSubDir.MoveTo(System.IO.Path.Combine(DestDir.FullName, FileSubDir.Name))

            Next

            ' move subdirectories and their contents to new location
            For Each subdir As System.IO.DirectoryInfo In SourceDir.GetDirectories()
                MoveDirectory(subdir.FullName, System.IO.Path.Combine(DestDir.FullName, subdir.Name))
            Next
        Else
            Throw New System.IO.DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If
    End Sub

End Class
