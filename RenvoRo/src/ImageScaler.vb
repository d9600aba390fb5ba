' Static helpers stretch images to a new size with GDI+, either from a file to a JPEG file or from
' a bitmap to a new bitmap. Aspect ratio is kept only if the caller's sizes or factors keep it.
' The file variants catch any exception and return False, while the bitmap variants let exceptions
' propagate and return a new bitmap the caller must dispose.
Imports System.Drawing.Drawing2D
Public Class ImageScaler
  
    Public Shared Function ScaleImage(ByVal sourceFile As String, ByVal destFile As String, ByVal newWidth As Integer, ByVal newHeight As Integer) As Boolean
        Dim bRet As Boolean = True
        Try

            Using sourceImage As Drawing.Image = Drawing.Image.FromFile(sourceFile)
            Using bm_dest As New Bitmap(newWidth, newHeight)

            ' Scale the image.
            Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
            gr_dest.DrawImage(sourceImage, 0, 0,
                              bm_dest.Width + 1,
                              bm_dest.Height + 1)
            End Using

            ' Image.FromFile keeps the source file locked until it is disposed, so releasing it
            ' before Save lets destFile be the same path. The later End Using disposes it again
            ' without harm.
            sourceImage.Dispose()
            ' The output is always JPEG, whatever extension destFile has.
            bm_dest.Save(destFile, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            End Using
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    Public Shared Function ScaleImageByFactor(ByVal sourceFile As String, ByVal destFile As String, ByVal widthFactor As Single, ByVal heightFactor As Single) As Boolean
        Dim bRet As Boolean = True
        Try

            Using sourceImage As Drawing.Image = Drawing.Image.FromFile(sourceFile)

            ' Example: a 1000x750 source with factors 0.5 and 0.8 gives 500x600, and Math.Round
            ' rounds halves to even.
            Dim newWidth% = Math.Round(Convert.ToSingle(sourceImage.Width) * widthFactor, 0)
            Dim newHeight% = Math.Round(Convert.ToSingle(sourceImage.Height) * heightFactor, 0)
            Using bm_dest As New Bitmap(newWidth, newHeight)

            ' Scale the image.
            Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
            gr_dest.DrawImage(sourceImage, 0, 0,
                              bm_dest.Width + 1,
                              bm_dest.Height + 1)
            End Using

            sourceImage.Dispose()
            bm_dest.Save(destFile, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            End Using
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function
    Shared Function ScaleImageByFactor(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap
        ' Make a Bitmap to display the result.
        Dim bm_dest As New Bitmap(CInt(bm_source.Width * scale_factor), _
            CInt(bm_source.Height * scale_factor))

        ' Scale the image.
        Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
        gr_dest.DrawImage(bm_source, 0, 0, _
            bm_dest.Width + 1, _
            bm_dest.Height + 1)
        End Using

        Return bm_dest
    End Function
    ''' <summary>
    ''' GraphicsPanel uses this to stretch images to a sub-panel. The source is untouched, and the
    ''' result is always a new bitmap.
    ''' </summary>
    Public Shared Function ResizeImage(ByVal newWidth As Integer, ByVal newHeight As Integer, ByVal bm_source As Bitmap) As Bitmap
        ' Make a Bitmap to display the result.
        Dim bm_dest As New Bitmap(newWidth, newHeight)

        ' Scale the image.
        Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
        gr_dest.DrawImage(bm_source, 0, 0, _
            bm_dest.Width + 1, _
            bm_dest.Height + 1)
        End Using

        Return bm_dest
    End Function
End Class
