' Resizes images, either from file to file or from bitmap to a new bitmap, stretching them to the
' requested size without keeping the aspect ratio. The file methods return True on success and
' False on any exception, and dispose images and graphics through Using blocks. The bitmap methods
' return a new bitmap that the caller must dispose.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Public Class ImageScaler
  Public Shared Function ScaleImageMaintainFormat(ByVal OriginalImagePath As String, ByVal NewImagePath As String, ByVal Width As Integer, ByVal Height As Integer) As Boolean
    Dim newSize As New Size(Width, Height)
    Dim result As Boolean = True
    Try
      Using origImage As Image = Image.FromFile(OriginalImagePath)
      'strip format so a new bitmap can be added the graph lib
      Dim fmt As PixelFormat = origImage.PixelFormat
      ' Graphics.FromImage cannot draw on an indexed-palette bitmap, so such formats are swapped
      ' for 24-bit RGB. The file is still saved in the source's RawFormat.
      If (fmt.ToString.Contains("Indexed")) Then
        fmt = PixelFormat.Format24bppRgb
      End If
      Using target As New Bitmap(newSize.Width, newSize.Height, fmt)

      Using graphic As Graphics = Graphics.FromImage(target)
      graphic.SmoothingMode = SmoothingMode.AntiAlias
      graphic.InterpolationMode = InterpolationMode.HighQualityBicubic
      graphic.PixelOffsetMode = PixelOffsetMode.HighQuality

      graphic.DrawImage(origImage, New Rectangle(New Point(0, 0), newSize))
      target.Save(NewImagePath, origImage.RawFormat)
      End Using
      End Using
      End Using
    Catch ex As Exception
      result = False
    End Try
    Return result
  End Function
  Public Shared Function ScaleImage(ByVal sourceFile As String, ByVal destFile As String, ByVal newWidth As Int32, ByVal newHeight As Int32) As Boolean
    Dim bSuccess As Boolean = True
    Try
      Using fullSizeImage As Image = Image.FromFile(sourceFile)
      Using resizedImage As Bitmap = New Bitmap(newWidth, newHeight)
      Using graphicImage As Graphics = Graphics.FromImage(resizedImage)

      ' Drawing one pixel past each far edge keeps the last row and column covered, instead of
      ' blended with the empty background.
      graphicImage.DrawImage(fullSizeImage, 0, 0, resizedImage.Width + 1, resizedImage.Height + 1)
      Dim ext As String = Path.GetExtension(sourceFile)
      ' The output format follows the source extension, ignoring case: .png and .gif keep their
      ' formats, and anything else is written as JPEG whatever destFile is named.
      If String.Compare(ext, ".png", True) = 0 Then
        resizedImage.Save(destFile, Imaging.ImageFormat.Png)
      ElseIf String.Compare(ext, ".gif", True) = 0 Then
        resizedImage.Save(destFile, Imaging.ImageFormat.Gif)
      Else
        resizedImage.Save(destFile, Imaging.ImageFormat.Jpeg)
      End If
      End Using
      End Using
      End Using
    Catch
      bSuccess = False
    End Try
    Return bSuccess
  End Function
  Public Shared Function ScaleImageByFactor(ByVal sourceFile As String, ByVal destFile As String, ByVal widthFactor As Single, ByVal heightFactor As Single) As Boolean
    Dim bSuccess As Boolean = True
    Try
      Using fullSizeImage As Image = Image.FromFile(sourceFile)

      ' Example: 640x480 with factors 0.5 and 0.25 gives 320x120. A factor that rounds a side to 0
      ' makes the Bitmap constructor throw, so the method returns False.
      Dim newWidth As Integer = CInt(Math.Round(Convert.ToSingle(fullSizeImage.Width) * widthFactor, 0))
      Dim newHeight As Integer = CInt(Math.Round(Convert.ToSingle(fullSizeImage.Height) * heightFactor, 0))

      Using resizedImage As Bitmap = New Bitmap(newWidth, newHeight)
      Using graphicImage As Graphics = Graphics.FromImage(resizedImage)

      graphicImage.DrawImage(fullSizeImage, 0, 0, resizedImage.Width + 1, resizedImage.Height + 1)

      ' The output is always JPEG here, whatever the extension of either file.
      resizedImage.Save(destFile, Imaging.ImageFormat.Jpeg)
      End Using
      End Using
      End Using
    Catch
      bSuccess = False
    End Try
    Return bSuccess
  End Function
  Public Shared Function ScaleImageByFactor(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap
		' CInt rounds halves to even, so a width of 5 at 0.5 gives 2, and both sides use the same
		' factor. A size that becomes 0 throws from the Bitmap constructor, and nothing here
		' catches it.
		Dim bm_dest As New Bitmap(CInt(bm_source.Width * scale_factor), CInt(bm_source.Height * scale_factor))
		Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
		gr_dest.DrawImage(bm_source, _
	   0, 0, bm_dest.Width + 1, bm_dest.Height + 1)
		End Using
		Return bm_dest
	End Function

  Public Shared Function ResizeImage(ByVal newWidth As Integer, ByVal newHeight As Integer, ByVal bm_source As Bitmap) As Bitmap
    ' Sizes of zero or less are raised to 1, since Bitmap rejects them.
    newWidth = If(newWidth <= 0, 1, newWidth)
    newHeight = If(newHeight <= 0, 1, newHeight)
    Dim bm_dest As New Bitmap(newWidth, newHeight)
    Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
    gr_dest.DrawImage(bm_source, 0, 0, bm_dest.Width + 1, bm_dest.Height + 1)
    End Using
    Return bm_dest
  End Function
  
End Class
