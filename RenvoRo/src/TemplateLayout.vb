' Defines LayoutType, the nine frame arrangements from a single frame to four T-frame
' orientations. Also holds a private helper that returns an 800 by 600 white bitmap with
' anti-aliasing set on its graphics.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization

Public Class TemplateLayout

    '***********************************************************
    '* Creaes mini images for display as examples of the different
    '* template layouts
    Private Function CreateMiniImage(ByVal layout_type As LayoutType) As Bitmap
        Dim bm As Bitmap
        Dim X, Y As Integer
        Dim g As Graphics
        Dim myFont As Font


        ' create blank bitmap and get g for it
        bm = New Bitmap(1, 1)
        X = 0
        Y = 0
        myFont = New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Pixel)
        g = Graphics.FromImage(bm)

        g.Dispose()
        Dim starter As Bitmap = bm
        ' This Bitmap constructor scales the source into a new 800x600 bitmap, after which the
        ' seed is no longer needed and is disposed.
        bm = New Bitmap(starter, 800, 600)
        starter.Dispose()
        g = Graphics.FromImage(bm)
        g.Clear(Color.White)

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        g.Flush()
        g.Dispose()
        myFont.Dispose()


        Return bm

    End Function

    Public Enum LayoutType As Integer
        one_frame = 0
        two_horzizontal_frames = 1
        two_vertical_frames = 2
        three_horzontal_frames = 3
        three_vertical_frames = 4
        t_frame_upright = 5
        t_frame_invert = 6
        t_frame_tilt_left = 7
        t_frame_tilt_right = 8
    End Enum

End Class
