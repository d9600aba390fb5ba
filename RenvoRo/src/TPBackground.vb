Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization

''' <summary>
''' Fills the screen background with a colour and an optional image file.
''' </summary>
Public Class TPBackground
    Inherits TemplatePanel

    Private Enum Opts As Integer
        bg_image_file = 0
    End Enum

    Public Sub New()
        Dim tPanelType As Type
        tPanelType = GetType(TPBackground)
        ' TPanelType holds the assembly-qualified name, which Type.GetType can resolve back to
        ' this class.
        Me.mTPanelType = tPanelType.AssemblyQualifiedName
        ' Created empty so the option always exists. An empty name means no image.
        Me.SetOption(Opts.bg_image_file.ToString(), "")

    End Sub

    Public Property BackgroundImageFile() As String
        Get
            Return Me.GetOption(Opts.bg_image_file.ToString())
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.bg_image_file.ToString(), Value)
        End Set
    End Property

    ''' <summary>
    ''' On a form or control only the colour is applied. The image appears only on the web page and
    ''' in the preview.
    ''' </summary>
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        form.BackColor = Me.BackgroundColor
        

    End Sub

    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)

        ctrl.BackColor = Me.BackgroundColor

    End Sub

    Public Overrides Sub Activate()

    End Sub


    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim wpBackground As New WPCBackground
        wpBackground.BackgroundColor = Me.BackgroundColor
        wpBackground.LeftX = cc.ConvertLeftX(Me.mXloc, Me.mMargin)
        wpBackground.TopY = cc.ConvertTopY(Me.mYloc, Me.mMargin)
        wpBackground.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        wpBackground.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)
        wpBackground.BackgroundImageFile = Me.BackgroundImageFile
        wPage.AddComponent(wpBackground)

    End Sub

    Public Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
        gp.BackgroundColor = Me.BackgroundColor

        'If background image file is not blank then add image to graphics panel
        If (Me.BackgroundImageFile.Length = 0) Then
            Exit Sub 'done
        End If
       
        'if reached here then background image file is specified
        'Compute the locations and bounds for the panel containing the image
        Dim pt As Point
        Dim sizef As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        sizef.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        sizef.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        'Background image uses device independent values for size and image
        gp.AddBlankPanel(pt.X, pt.Y, sizef.Width, sizef.Height, Me.BackgroundColor)
        Dim bm As Bitmap = Nothing
        Dim resize As GraphicsPanel.imageResizeMode = GraphicsPanel.imageResizeMode.none
        ' A missing or unreadable file is ignored. bm stays Nothing and is still passed to
        ' AddImagePanel.
        Try
            bm = New Bitmap(Me.BackgroundImageFile)
        Catch ex As Exception
            'error could not load image file - may be file not found error
            'bm will be null
        End Try

        '* set image resize to width and height for background image
        resize = GraphicsPanel.imageResizeMode.width_and_height
        gp.AddImagePanel(pt.X, pt.Y, sizef.Width, sizef.Height, bm, resize, _
                        GraphicsPanel.imageAlign.center, Me.BackgroundColor)
    End Sub

    Public Overrides Function ExternalFileList() As System.Collections.Generic.List(Of String)
        Dim FileList As New List(Of String)
        ' Only a non-empty file name is reported.
        If Me.BackgroundImageFile.Length <> 0 Then
            FileList.Add(Me.BackgroundImageFile)
        End If

        Return FileList
    End Function

    Public Overrides Sub SubsituteExternalReferences(ByVal KeyTable As System.Collections.Generic.Dictionary(Of String, String))

        Dim FileList As New List(Of String)
        'Substitute background file name
        If Me.BackgroundImageFile.Length <> 0 Then
            ' KeyTable maps an old file reference to its replacement. Names not in the table are
            ' left as they are.
            If KeyTable.ContainsKey(Me.BackgroundImageFile) Then
                Me.BackgroundImageFile = KeyTable(Me.BackgroundImageFile)
            End If
        End If

    End Sub

End Class
