Imports System.Drawing

''' <summary>Layout zone for displaying webpage text</summary>
Public Class LZAssignable
    Inherits LayoutZone
    Implements IMP500Website, IExternalReferences, IMP700Website, IWebsiteCreator

#Region "Variables"
    ''' <summary>Text to be displayed in zone.</summary>
    Public Text As String = ""
    ''' <summary>Padding around text.</summary>
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    ''' <summary>Text properties.</summary>
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties
    ''' <summary>Optional background image.</summary>
    Public BackgroundImage As LayoutImage = New LayoutImage
    ''' <summary>Padding around background image.</summary>
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    ''' <summary>List of allowed types to assign to</summary>
    Public AllowedTypes As List(Of String) = New List(Of String)
    ''' <summary>The index of the type within AllowedTypes that has been selected. 
    ''' Negative index if neither has been selected.</summary>
    Public SelectedTypeIndex As Integer = -1


#End Region

    ''' <summary>Add zone image to layout graphics panel</summary>
    ''' <param name="gp">Layout graphics panel where image is to be placed.</param>
    ''' <param name="cc">Coordinate converter for stretching zone to match
    ''' supplied graphics panel dimensions</param>
    Public Overloads Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        ' create a text witht the appropriate properties
        ' use it to display the text
        Dim lz As New LZText
        ' Drawing is delegated to a temporary LZText so this zone looks exactly like a text
        ' zone. Only the fields set here reach it, and it is discarded once drawn.
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.BackgroundImagePadding = Me.BackgroundImagePadding
        lz.ForegroundColor = Me.ForegroundColor
        lz.TopY = Me.TopY
        lz.LeftX = Me.LeftX
        lz.Height = Me.Height
        lz.Width = Me.Width
        lz.Name = Me.Name
        lz.Text = Me.Text
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.AddToGraphicsPanel(gp, cc)
    End Sub

    ''' <summary>Create JavaScript code for MP500 websites</summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        ' create a text with the appropriate properties
        ' get the javascript commands for writing the text is returned
        Dim lz As New LZText
        ' This is the same delegation as for the graphics panel. The returned components come
        ' straight from LZText with nothing added.
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.BackgroundImagePadding = Me.BackgroundImagePadding
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        lz.Text = Me.Text
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width
        Return lz.GetWebsiteComponents(website, cc, outputFilePrefix)
    End Function

    ''' <summary>Get all external file references.</summary>
    ''' <returns>List of external file references.</returns>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim b As New List(Of ExternalFileRef)
        ' An empty FileName means there is no background image, so nothing is reported.
        ' FileName must not be Nothing, or reading Length throws.
        If Me.BackgroundImage.FileName.Length <> 0 Then
            ' The name "BackgroundImage" is the key SetExternalRef matches on, so both strings
            ' must stay identical for a reference to round-trip.
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            b.Add(efr)
        End If
        Return b
    End Function

    ''' <summary>Given a name and value for an external file reference, assign the filename to the appropriate variable within layout zone.</summary>
    ''' <param name="efr">Name of external file reference and it's value.</param>
    ''' <remarks></remarks>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' Names other than "BackgroundImage" are ignored without error.
        If efr.Name = "BackgroundImage" Then
            ' This writes into the existing BackgroundImage rather than replacing it, so its
            ' other settings are kept.
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>Create JavaScript code for MP700 websites</summary>
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        ' create a text with the appropriate properties
        ' get the javascript commands for writing the text is returned
        Dim lz As New LZText
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.BackgroundImagePadding = Me.BackgroundImagePadding
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        lz.Text = Me.Text
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width
        Return lz.GetWebsiteComponents(website, cc, outputFilePrefix)
    End Function

    ''' <summary>
    ''' Adjust the coordinates of the zone, and the variables contained in the zone.
    ''' </summary>
    ''' <param name="cc">Coordinate conversion object that dictates how the coordinates
    ''' are adjusted.</param>
    ''' <remarks></remarks>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The base call moves and sizes the zone itself. The paddings and text properties are
        ' then converted with the same cc. ConvertCoordinates returns its result, so each one
        ' has to be assigned back.
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
        Me.TextProperties = Me.TextProperties.ConvertCoordinates(cc)
    End Sub

    ''' <summary>
    ''' Builds page parts for any supported website type by handing this zone's placement,
    ''' colors and text to a temporary LZText, as the other output methods do.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim lz As New LZText
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.BackgroundImagePadding = Me.BackgroundImagePadding
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        lz.Text = Me.Text
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width
        ' The caller's EditMode is not passed on; the delegate is always given False.
        Return lz.CreateWebsiteComponents(websiteType, boptsMask, cc, outputFilePrefix, False)
    End Function

End Class
