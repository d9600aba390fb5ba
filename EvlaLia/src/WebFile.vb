' Describes one file to go with a generated page: where its bytes come from (an existing file, a
' string or a Bitmap), the name to write it under, and an optional target size. The shared
' factories set only the fields their kind uses. The site generator reads FileDataType to choose
' which fields matter and keeps only the file-name part of OutputFileName.
Imports System.Drawing

Public Class WebFile
    Public Enum fileDataTypes
        existing_file
        string_data
        bitmap_object
    End Enum
    Public FileDataType As WebFile.fileDataTypes = fileDataTypes.existing_file
    Public ExistingFileName As String = ""
    Public StringData As String = ""
    Public BitmapObj As Bitmap = Nothing
    Public OutputFileName As String = ""
    ''' <summary>
    ''' The resize sizes default to zero. For existing files, a zero in either dimension is rejected
    ''' when the file is written.
    ''' </summary>
    Public ResizeableImage As Boolean = False
    Public ResizeHeight As Integer = 0
    Public ResizeWidth As Integer = 0
    Public Shared Function CreateStringDataWebFile(ByVal outputName As String, ByVal fileContents As String) As WebFile
        Dim ret As New WebFile
        ret.FileDataType = fileDataTypes.string_data
        ret.OutputFileName = outputName
        ret.StringData = fileContents
        Return ret
    End Function
    Public Shared Function CreateBitmapWebFile(ByVal outputName As String, ByVal bmap As Bitmap) As WebFile
        Dim ret As New WebFile
        ret.FileDataType = fileDataTypes.bitmap_object
        ret.OutputFileName = outputName
        ret.BitmapObj = bmap
        Return ret
    End Function
    ''' <summary>
    ''' Height comes before width, matching the fields it fills. Swapping the arguments swaps the
    ''' output dimensions.
    ''' </summary>
    Public Shared Function CreateResizableBitmapWebFile(ByVal outputName As String, ByVal bmap As Bitmap, ByVal outputHeight As Integer, ByVal OutputWidth As Integer) As WebFile
        Dim ret As New WebFile
        ret.FileDataType = fileDataTypes.bitmap_object
        ret.OutputFileName = outputName
        ret.BitmapObj = bmap
        ret.ResizeableImage = True
        ret.ResizeHeight = outputHeight
        ret.ResizeWidth = OutputWidth
        Return ret
    End Function
    Public Shared Function CreateWebFile(ByVal existingFileName As String, ByVal outputName As String) As WebFile
        Dim ret As New WebFile
        ret.FileDataType = fileDataTypes.existing_file
        ret.ExistingFileName = existingFileName
        ret.OutputFileName = outputName
        Return ret
    End Function
    Public Shared Function CreateResizableImageWebFile(ByVal existingFileName As String, ByVal outputName As String, ByVal outputHeight As Integer, ByVal OutputWidth As Integer) As WebFile
        Dim ret As New WebFile
        ret.FileDataType = fileDataTypes.existing_file
        ret.ExistingFileName = existingFileName
        ret.OutputFileName = outputName
        ret.ResizeableImage = True
        ret.ResizeHeight = outputHeight
        ret.ResizeWidth = OutputWidth
        Return ret
    End Function
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets only the kind, so the caller fills the matching data fields.
    ''' </summary>
    Public Sub New(ByVal dataType As WebFile.fileDataTypes)
        Me.FileDataType = dataType
    End Sub
End Class
