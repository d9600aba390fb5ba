' Describes a clock panel whose font, alignment, padding and optional background image are all
' kept as named string options in the inherited option list, with defaults written by the
' constructor. On forms and controls it only places an empty PictureBox, remembered in mPB. On a
' web page it hands converted geometry and the styling options to a WPCClock component. In a
' graphics panel it draws fixed three-line sample text over the optional background image.
' ExternalFileList and SubsituteExternalReferences let callers collect the background image path
' and then rename it.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization

Public Class TPClock
    Inherits TemplatePanel

    ''' <summary>
    ''' Set by both AddToForm and AddToControl to the PictureBox they create; each call overwrites
    ''' it, and Activate checks it for Nothing.
    ''' </summary>
    Private mPB As PictureBox = Nothing

    ''' <summary>
    ''' Each member's ToString name is the key its option is stored under, so renaming a member
    ''' changes the key GetOption looks up, and options stored under the old name are no longer
    ''' found.
    ''' </summary>
    Private Enum Opts As Integer
        font_family = 0
        font_size = 1
        font_weight = 2
        font_style = 3
        text_align = 4
        vert_align = 5
        bg_image_file = 6
        text_padding = 7
    End Enum

    'Properties
    Public Property FontFamily() As String
        Get
            Return Convert.ToString(Me.GetOption(Opts.font_family.ToString()))
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.font_family.ToString(), Value)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            ' The stored string becomes an Integer through Visual Basic's implicit conversion, so
            ' a non-numeric option value throws when this property is read.
            Return Convert.ToString(Me.GetOption(Opts.font_size.ToString()))
        End Get
        Set(ByVal Value As Integer)
            ' The Integer is stored in its string form, so 20 is kept as "20".
            Me.SetOption(Opts.font_size.ToString(), Value)
        End Set
    End Property

    Public Property FontWeight() As String
        Get
            Return Convert.ToString(Me.GetOption(Opts.font_weight.ToString()))
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.font_weight.ToString(), Value)
        End Set
    End Property

    Public Property FontStyle() As String
        Get
            Return Convert.ToString(Me.GetOption(Opts.font_style.ToString()))
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.font_style.ToString(), Value)
        End Set
    End Property

    Public Property TextAlign() As String
        Get
            Return Me.GetOption(Opts.text_align.ToString())
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.text_align.ToString(), Value)
        End Set
    End Property

    Public Property VerticalAlign() As String
        Get
            Return Me.GetOption(Opts.vert_align.ToString())
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.vert_align.ToString(), Value)
        End Set
    End Property


    Public Property BackgroundImageFile() As String
        Get
            Return Me.GetOption(Opts.bg_image_file.ToString())
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.bg_image_file.ToString(), Value)
        End Set
    End Property

    '* Converts Padding structure to string for storage as an option
    Public Property TextPadding() As System.Windows.Forms.Padding
        Get
            Dim PaddingConvert As New System.Windows.Forms.PaddingConverter()
            Dim sPad As String = Me.GetOption(Opts.text_padding.ToString())
            ' Parsing is left to PanelUtils; the stored text is whatever ConvertPaddingToString
            ' produced in the setter or the constructor.
            Return PanelUtils.ConvertPaddingFromString(sPad)
        End Get
        Set(ByVal value As System.Windows.Forms.Padding)
            Dim sPad As String = PanelUtils.ConvertPaddingToString(value)
            Me.SetOption(Opts.text_padding.ToString(), sPad)
        End Set
    End Property

    Public Sub New()
        Dim tPanelType As Type
        tPanelType = GetType(TPClock)
        Me.mTPanelType = tPanelType.AssemblyQualifiedName
        Me.SetOption(Opts.font_family.ToString(), "sans-serif")
        ' The Integer 20 is turned into the string "20" when passed to SetOption, and FontSize
        ' parses it back.
        Me.SetOption(Opts.font_size.ToString(), 20)
        Me.SetOption(Opts.font_weight.ToString(), "normal")
        Me.SetOption(Opts.font_style.ToString(), "normal")
        Me.SetOption(Opts.text_align.ToString(), "center")
        Me.SetOption(Opts.vert_align.ToString(), "middle")
        ' An empty path means no background image; ExternalFileList, AddToGraphicsPanel and
        ' SubsituteExternalReferences all test its Length to detect this.
        Me.SetOption(Opts.bg_image_file.ToString(), "")

        ' Padding(0) sets all four sides to zero.
        Dim paddingSetting As New System.Windows.Forms.Padding(0)
        Me.SetOption(Opts.text_padding.ToString(), PanelUtils.ConvertPaddingToString(paddingSetting))
    End Sub

    '*********************************************************
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        '* We no longer draw the time - just establish placeholder for canvas to update
        Dim pbox As New PictureBox()
        pbox.Location = pt
        pbox.Size = szf
        ' ControlSafeName only replaces spaces, so "Main Clock" becomes "Main_Clock".
        pbox.Name = Me.ControlSafeName(Me.mName)
        pbox.TabIndex = 1
        pbox.TabStop = False
        ' The form placeholder is always black, whereas AddToControl uses the panel's configured
        ' background color.
        pbox.BackColor = Color.Black
        mPB = pbox
        form.Controls.Add(pbox)


    End Sub


    Public Overrides Sub Activate()
        ' mPB is Nothing until AddToForm or AddToControl has run, since only those two methods
        ' assign it.
        If IsNothing(Me.mPB) Then
            Exit Sub
        End If

    End Sub


    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)

        'convert coordinates to display values
        Dim pt As Point
        Dim szf As Size
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        Dim wpClock As New WPCClock
        ' WebSafeName trims, drops parentheses and turns spaces into underscores, so " Clock (1) "
        ' becomes "Clock_1".
        wpClock.Name = Me.WebSafeName(Me.mName)
        wpClock.Width = szf.Width
        wpClock.Height = szf.Height
        wpClock.TopY = pt.Y
        wpClock.LeftX = pt.X

        '* background and foreground colors
        wpClock.BackgroundColor = Me.BackgroundColor
        wpClock.ForegroundColor = Me.ForegroundColor

        '* Font attributes
        wpClock.FontFamily = Me.FontFamily
        wpClock.FontSize = cc.ConvertHeight(Me.FontSize) '* converted to device dependent value from device independent value

        wpClock.FontStyle = Me.FontStyle
        wpClock.FontWeight = Me.FontWeight

        '* margin and padding in display values
        wpClock.Margin = Me.Margin
        wpClock.Padding = Me.TextPadding

        '* now we want to specify the text alignment
        wpClock.TextAlign = Me.TextAlign
        wpClock.VerticalAlign = Me.VerticalAlign

        ' The path is passed on as currently stored, so it reflects any renaming done earlier by
        ' SubsituteExternalReferences.
        wpClock.BackgroundImageFile = Me.BackgroundImageFile

        wPage.AddComponent(wpClock)

    End Sub

    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        Dim pbox As New PictureBox()
        pbox.Location = pt
        pbox.Size = szf
        pbox.Name = Me.ControlSafeName(Me.mName)
        pbox.TabIndex = 1
        pbox.TabStop = False
        ' Unlike the form placeholder, this one takes the configured background color.
        pbox.BackColor = Me.BackgroundColor
        mPB = pbox
        ctrl.Controls.Add(pbox)

    End Sub


    '*************************************************************
    'Check the external file list - empty list unless specifying a background file image
    Public Overrides Function ExternalFileList() As List(Of String)
        Dim FileList As New List(Of String)
        'Add background file name
        If Me.BackgroundImageFile.Length <> 0 Then
            ' The list holds at most one entry, because the background image is the only file path
            ' this panel keeps.
            FileList.Add(Me.BackgroundImageFile)
        End If

        Return FileList

    End Function

    '******************************************************************
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
        'Compute the locations and bounds of the graphics panel containing clock
        Dim pt As Point
        Dim sizef As Size
        ' Holds the font size after conversion by the single-argument ConvertHeight, which is
        ' given no margin, unlike the box dimensions.
        Dim pixelHeight As Integer

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        sizef.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        sizef.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        'font size display is device dependent pixel value
        pixelHeight = cc.ConvertHeight(Me.FontSize)

        'Note that clock does not add a blank panel to the graphics panel - it only adds 
        '* text and image panels that are drawn with the background color
        Dim bm As Bitmap = Nothing
        Dim resize As GraphicsPanel.imageResizeMode = GraphicsPanel.imageResizeMode.none
        ' Only a non-empty path is loaded; with an empty path bm stays Nothing and resize stays
        ' none.
        If (Me.BackgroundImageFile.Length <> 0) Then
            Try
                ' Any load failure, such as a missing or unreadable file, is swallowed and bm
                ' remains Nothing, and AddTextPanel is still called below.
                bm = New Bitmap(Me.BackgroundImageFile)
            Catch ex As Exception
                'error could not load background image file - may be file not found
                'bm will be null
            End Try

            '* set the image resize mode for the background image
            resize = GraphicsPanel.imageResizeMode.width_and_height

        End If


        'Add a Clock panel to the graphics panel
        Dim textProperties As GraphicsPanel.TextProperties
        textProperties = New GraphicsPanel.TextProperties()
        ' Fixed sample text of three lines joined by vbCrLf; it is not derived from the current
        ' time.
        textProperties.text = "Wednesday" + vbCrLf + "31 Jan 2010" + vbCrLf + "10:00 AM"
        ' Family and style are fixed here; the FontFamily, FontStyle and FontWeight options are
        ' read only by AddToWebPage.
        textProperties.fontFamily = GraphicsPanel.FontFamilies.SansSerif
        textProperties.fontStyle = GraphicsPanel.FontStyles.Normal
        textProperties.pixelHeight = pixelHeight
        ' Center is the default, and the Select below overrides it only for "left" or "right", so
        ' any other TextAlign value stays centered.
        textProperties.textHAlign = GraphicsPanel.textHorizontalAlign.center

        Select Case (Me.TextAlign)
            Case "left"
                textProperties.textHAlign = GraphicsPanel.textHorizontalAlign.left
            Case "right"
                textProperties.textHAlign = GraphicsPanel.textHorizontalAlign.right
        End Select
        ' Vertical alignment is always middle here; the VerticalAlign option is not consulted.
        textProperties.textVAlign = GraphicsPanel.textVerticalAlign.middle
        gp.AddTextPanel(pt.X, pt.Y, sizef.Width, sizef.Height, bm, resize, _
                        GraphicsPanel.imageAlign.center, Me.ForegroundColor, Me.BackgroundColor, _
                        textProperties)

    End Sub

    '*******************************************************************
    'substitute the external key table - to encapsulate reference inside
    'template library
    Public Overrides Sub SubsituteExternalReferences(ByVal KeyTable As System.Collections.Generic.Dictionary(Of String, String))

        Dim FileList As New List(Of String)
        'Substitute background file name
        If Me.BackgroundImageFile.Length <> 0 Then
            ' Only a path that appears as a key is replaced, and an unmatched path is left
            ' unchanged, so a missing key never causes a lookup exception.
            If KeyTable.ContainsKey(Me.BackgroundImageFile) Then
                Me.BackgroundImageFile = KeyTable(Me.BackgroundImageFile)
            End If
        End If

    End Sub
End Class
