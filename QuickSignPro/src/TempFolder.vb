Option Strict Off
Imports System
Imports System.IO

''' <summary>
''' Returns a folder under the system temp path, or "" with errmsg set when it cannot be made or
''' emptied.
''' </summary>
Public Class TempFolder

   ''' <summary>
   ''' Create an empty temp directory
   ''' </summary>
   ''' <param name="name">The directory name (without path)</param>
   ''' <param name="errmsg">The error message</param>
   Public Shared Function CreateEmptyTempFolder(ByVal name As String, ByRef errmsg As String) As String

      ' Get the name and path for the temp folder
      Dim tfn As String = name
      ' GetTempPath ends with a separator, so the name is appended directly by String.Format
      ' below.
      Dim tempPath As String = IO.Path.GetTempPath()

      ' Check for bad path name
      If name.Length = 0 Then
         errmsg = "Invalid name for folder"
         Return ""
      End If

      ' Create the folder if it does not exist
      Dim tempFolder As String = String.Format("{0}{1}", tempPath, tfn)
      If (Not System.IO.Directory.Exists(tempFolder)) Then
         Try
            System.IO.Directory.CreateDirectory(tempFolder)
         Catch ex As Exception
            errmsg = "Failed to create temp directory"
            tempFolder = ""
         End Try
         ' A newly created folder is already empty, so the delete pass is not needed.
         Return tempFolder
      End If

      ' Delete any subdirectories currently in the folder
      If (Not DeleteAllSubDirsAndFiles(tempFolder)) Then
         errmsg = "Could not delete files from temp directory"
         tempFolder = ""
      End If

      ' Callers test the result's Length for failure rather than catching exceptions.
      Return tempFolder

   End Function

   ''' <summary>
   ''' Create an empty random temp directory
   ''' </summary>
   ''' <param name="errmsg">The error message</param>
   Public Shared Function CreateEmptyRandomTempFolder(ByRef errmsg As String) As String

      ' Get a random name and path for the temp folder
      Dim tfn As String = IO.Path.GetRandomFileName()
      Dim tempPath As String = IO.Path.GetTempPath()

      ' Create the folder if it does not exist
      Dim tempFolder As String = String.Format("{0}{1}", tempPath, tfn)
      If (Not System.IO.Directory.Exists(tempFolder)) Then
         Try
            System.IO.Directory.CreateDirectory(tempFolder)
         Catch ex As Exception
               errmsg = "Failed to create temp directory"
               tempFolder = ""
         End Try
         Return tempFolder
      End If

      ' Delete any subdirectories currently in the folder
      If (Not DeleteAllSubDirsAndFiles(tempFolder)) Then
         errmsg = "Could not delete files from temp directory"
         tempFolder = ""
      End If

      Return tempFolder
   End Function

   ''' <summary>
   ''' Delete all subdirectories (and their files) in passed topDir
   ''' </summary>
   Private Shared Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean

      ' Delete with True removes each subtree recursively; the first failure stops the loop and
      ' returns False.
      Dim ret As Boolean = True

      Try
         For Each subdir As String In System.IO.Directory.GetDirectories(topDir)
            System.IO.Directory.Delete(subdir, True)
         Next
         For Each topFile As String In System.IO.Directory.GetFiles(topDir)
            System.IO.File.Delete(topFile)
         Next
      Catch ex As Exception
         ret = False
      End Try

      Return ret

   End Function

End Class
