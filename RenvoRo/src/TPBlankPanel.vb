' Describes a solid rectangular panel whose default colors, black background and white foreground,
' are set in the constructor so they land in the inherited option list. Every AddTo method first
' converts the stored location and size through the CoordConvert, taking the margin into account.
' AddToControl then places a plain WinForms Panel of that box on the given control.
' AddToGraphicsPanel adds a blank panel of the same box in the background color.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization

Public Class TPBlankPanel
    Inherits TemplatePanel

    Public Sub New()
        Dim tPanelType As Type
        tPanelType = GetType(TPBlankPanel)
        ' Storing the assembly-qualified name makes TPanelType distinct per subclass, and
        ' TemplatePanel.Equals compares it, so a blank panel never equals a panel of another
        ' subclass.
        Me.mTPanelType = tPanelType.AssemblyQualifiedName

        ' The color setters go through SetOption, so these defaults become entries in the option
        ' list and take part in Equals and Copy like any other option.
        Me.BackgroundColor = Color.Black
        Me.ForegroundColor = Color.White
    End Sub

    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)

        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)


    End Sub

    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        ' A plain Panel is used here, not a PictureBox, and its location and size come straight
        ' from the converted values.
        Dim pbox As New Panel()
        pbox.Location = pt
        pbox.Size = szf
        pbox.Name = Me.mName
        ' TabStop False keeps the panel out of keyboard tab navigation.
        pbox.TabIndex = 1
        pbox.TabStop = False
        pbox.BackColor = Me.BackgroundColor
        ctrl.Controls.Add(pbox)

    End Sub

    Public Overrides Sub Activate()
        
    End Sub

    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        ' we do not show a blank panel for the web page

        
    End Sub

    Public Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)
        ' Only a rectangle in the background color is drawn; the foreground color plays no part in
        ' the graphics panel output.
        gp.AddBlankPanel(pt.X, pt.Y, szf.Width, szf.Height, Me.BackgroundColor)

    End Sub


End Class
