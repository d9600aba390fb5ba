' Connects layout canvases and zones to a property-grid editor. Shared builders turn a
' LayoutCanvas or LayoutZone into a CustomClass of CustomProperty entries, converting layout types
' into types the grid can edit. LayoutColor becomes Color, LayoutPadding becomes Padding, and
' LayoutImage, alignment enums and lists become strings or list wrappers. The matching Update
' methods read the edited entries back and write converted values onto the same canvas or zone.
' Each Create call must be paired with its own Update call on the object it produced, because the
' Update methods depend on the entry names and Tag values the Create methods set. The
' StringConverter subclasses at the end supply the drop-down value lists attached to some string
' entries.
#Region "Imports"

Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Drawing

Imports EvlaLia
Imports CCMServerLib
Imports DialogBox
Imports RenvoRo
Imports EvlaLia.LayoutTextProperties

#End Region

Public Class ZoneProperties


#Region "Zone Types"

    ''' <summary>
    ''' Returns a fresh list on each call, so a caller may add, remove or reorder entries without
    ''' changing what later calls return.
    ''' </summary>
    Public Shared Function PanelTypes() As List(Of String)

        Dim sPanels() As String = {"Video", _
                                   "Text", _
                                   "Text Ticker", _
                                   "Image", _
                                   "Image Slide Show", _
                                   "Current Weather", _
                                   "Weather Forecast (Horizontal)", _
                                   "Weather Forecast (Vertical)", _
                                   "Clock", _
                                   "RSS Ticker", _
                                   "Menu Board"}
        Return New List(Of String)(sPanels)

    End Function

    ''' <summary>
    ''' Entries keep their PropertyTypes order, so an index here equals the PanelTypes index minus
    ''' one; for example, "Clock" is 8 there and 7 here.
    ''' </summary>
    Public Shared Function AssignablePanelTypes() As List(Of String)

        ' Same as PanelTypes minus video
        Dim sPanels() As String = {"Text", _
                                  "Text Ticker", _
                                  "Image", _
                                  "Image Slide Show", _
                                  "Current Weather", _
                                  "Weather Forecast (Horizontal)", _
                                  "Weather Forecast (Vertical)", _
                                  "Clock", _
                                  "RSS Ticker", _
                                  "Menu Board"}
        Return New List(Of String)(sPanels)

    End Function

    ''' <summary>
    ''' Delegates to the imported HorizontalAlignmentFromString, so the string-to-enum mapping lives
    ''' there, not in this class.
    ''' </summary>
    Public Shared Function ConvertHorizontalAlignment(ByVal align As String) As LayoutTextProperties.HorizontalAlignments
        Return HorizontalAlignmentFromString(align)
    End Function

    ''' <summary>
    ''' Only Left and Right are mapped explicitly; every other value, Center included, yields
    ''' "Center". For example, HorizontalAlignments.Right gives "Right".
    ''' </summary>
    Public Shared Function ConvertHorizontalAlignment(ByVal ha As LayoutTextProperties.HorizontalAlignments) As String
        Dim ret As String = "Center"
        Select Case ha
            Case LayoutTextProperties.HorizontalAlignments.Left
                ret = "Left"

            Case LayoutTextProperties.HorizontalAlignments.Right
                ret = "Right"

        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Delegates to the imported VerticalAlignmentFromString, so the string-to-enum mapping lives
    ''' there.
    ''' </summary>
    Public Shared Function ConvertVerticalAlignment(ByVal align As String) As LayoutTextProperties.VerticalAlignments
        Return VerticalAlignmentFromString(align)
    End Function

    ''' <summary>
    ''' Only Top and Bottom are mapped explicitly; every other value, Middle included, yields
    ''' "Middle".
    ''' </summary>
    Public Shared Function ConvertVerticalAlignment(ByVal va As LayoutTextProperties.VerticalAlignments) As String
        Dim ret As String = "Middle"
        Select Case va
            Case LayoutTextProperties.VerticalAlignments.Bottom
                ret = "Bottom"

            Case LayoutTextProperties.VerticalAlignments.Top
                ret = "Top"

        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Nothing or an empty string is returned unchanged, so arr(0) below is only reached with at
    ''' least one character. For example, "italic" becomes "Italic", and the rest of the string
    ''' keeps its case.
    ''' </summary>
    Public Shared Function ConvertFirstCharToUpper(ByVal val As String) As String
        If String.IsNullOrEmpty(val) Then
            Return val
        End If

        Dim arr() As Char = val.ToCharArray()

        ' uppercase the first character
        arr(0) = Char.ToUpper(arr(0))

        Return New String(arr)
    End Function

    ''' <summary>
    ''' Copies each side by name into the Padding constructor's left, top, right, bottom order.
    ''' UpdateExtendedZonePropertyObject builds a LayoutPadding back from a Padding.
    ''' </summary>
    Public Shared Function ConvertLayoutPadding(ByVal lp As LayoutPadding) As Padding
        Return New Padding(lp.Left, lp.Top, lp.Right, lp.Bottom)
    End Function

#End Region

#Region "Property Objects for Zones"

    ''' <summary>
    ''' Returns an untyped Object. Zones that support extended properties get a CustomClass, the
    ''' listed older zone classes get their own properties wrapper, and any other zone type gets
    ''' Nothing. The TypeOf checks run in order, so the first matching class wins.
    ''' </summary>
    Public Shared Function CreateZonePropertiesObject(ByRef zone As LayoutZone)

        Dim po As Object = Nothing

        ' Extended support is checked before any TypeOf test, so a zone reporting support never
        ' reaches the per-class wrappers.
        If zone.SupportsExtendedProperties() Then
            po = CreateExtendedZonePropertyObject(zone)

        Else
            ' Older classes. Should be phased out eventually. 
            If TypeOf zone Is LZCurrentWeather Then
                Dim SL As LZCurrentWeather = CType(zone, LZCurrentWeather)
                po = New PropertiesLZCurrentWeather(SL)

            ElseIf TypeOf zone Is LZForecastHorizontal Then
                Dim SL As LZForecastHorizontal = CType(zone, LZForecastHorizontal)
                po = New PropertiesLZForecastHorizontal(SL)

            ElseIf TypeOf zone Is LZForecastVertical Then
                Dim SL As LZForecastVertical = CType(zone, LZForecastVertical)
                po = New PropertiesLZForecastVertical(SL)

            ElseIf TypeOf zone Is LZRssFeed Then
                Dim SL As LZRssFeed = CType(zone, LZRssFeed)
                po = New PropertiesLZRSSFeed(SL)

            ElseIf TypeOf zone Is LZMenuBoard Then
                Dim z As LZMenuBoard = CType(zone, LZMenuBoard)
                po = New PropertiesLZMenuBoard(z)

            ElseIf TypeOf zone Is LZVideoMP500 Then
                Dim z As LZVideoMP500 = CType(zone, LZVideoMP500)
                po = New PropertiesLZVideoMP500(z)

            End If

        End If

        Return po
    End Function

    ''' <summary>
    ''' Builds the grid entries for a whole canvas. It adds four canvas-wide entries in "Overall
    ''' Properties", each tagged -1, then four geometry entries per zone. UpdateBaseLayoutProperties
    ''' finds these by name and Tag, so renaming an entry here needs the matching Case there.
    ''' </summary>
    Public Shared Function CreateBaseLayoutProperties(ByVal baseLC As LayoutCanvas)

        Dim categoryName As String
        Dim n As Integer
        Dim zones As CustomClass = New CustomClass()
        Dim prop As CustomProperty

        ' base layout properties
        prop = New CustomProperty("Background Color", baseLC.BackgroundColor.ToSystemColor(), GetType(Color), False, True)
        prop.Category = "Overall Properties"
        prop.Description = "Layout overall background color."
        prop.Tag = -1 ' no zone associated
        zones.Add(prop)

        prop = New CustomProperty("Name", baseLC.CanvasName, GetType(String), True, False)
        prop.Category = "Overall Properties"
        prop.Description = "Name of panel."
        prop.Tag = -1 ' no zone associated
        zones.Add(prop)

        prop = New CustomProperty("Background Image", baseLC.BackgroundImage.FileName, GetType(String), False, True)
        prop.Category = "Overall Properties"
        prop.Description = "Optional background image."
        prop.Editor = New SingleImageFileEditor
        prop.Tag = -1 ' no zone associated
        zones.Add(prop)

        ' The stored value is a WinForms Padding, and the Padding type converter lets the grid
        ' edit it as one expandable field. UpdateBaseLayoutProperties casts the edited value back
        ' to Padding.
        prop = New CustomProperty("Background Image Padding", ConvertLayoutPadding(baseLC.BackgroundImagePadding), GetType(LayoutPadding), False, True)
        prop.Category = "Overall Properties"
        prop.Description = "Padding (margins) around background image."
        prop.Converter = TypeDescriptor.GetConverter(GetType(Padding))
        prop.Tag = -1 ' no zone associated
        zones.Add(prop)

        For Each zone As LayoutZone In baseLC.LayoutZones

            ' Reset for each zone, so a zone that is not LZAssignable is numbered 0. A zone whose
            ' Text does not parse also gets 0, because TryParse writes 0 on failure. For example,
            ' Text "3" gives the category "Zone 3: <name> Properties" and Tag 3 on its four
            ' entries.
            n = 0
            If TypeOf zone Is LZAssignable Then
                With CType(zone, LZAssignable)
                    Integer.TryParse(.Text, n)
                End With
            End If

            ' The category combines the zone number and name, so two zones with the same number
            ' and name would share one category.
            categoryName = String.Format("Zone {0}: {1} Properties", n, zone.Name)

            prop = New CustomProperty("Width", zone.Width, GetType(Integer), False, True)
            ' The Tag holds the zone number, which is the only link UpdateBaseLayoutProperties has
            ' back to the zone. Zones that share a number cannot be told apart there.
            prop.Tag = n
            prop.Category = categoryName
            prop.Description = "Width of zone. Generally, this should not be changed."
            zones.Add(prop)

            prop = New CustomProperty("Height", zone.Height, GetType(Integer), False, True)
            prop.Tag = n
            prop.Category = categoryName
            prop.Description = "Height of zone. Generally, this should not be changed."
            zones.Add(prop)

            prop = New CustomProperty("X Offset", zone.LeftX, GetType(Integer), False, True)
            prop.Tag = n
            prop.Category = categoryName
            prop.Description = "Left X offset. Generally, this should not be changed."
            zones.Add(prop)

            prop = New CustomProperty("Y Offset", zone.TopY, GetType(Integer), False, True)
            prop.Tag = n
            prop.Category = categoryName
            prop.Description = "Top Y offset. Generally, this should not be changed."
            zones.Add(prop)

        Next

        Return zones

    End Function

    ''' <summary>
    ''' Walks every entry and writes canvas-level values directly. Geometry entries are routed to a
    ''' zone by matching the entry's Tag against the number parsed from each LZAssignable zone's
    ''' Text. No Case handles "Name", so an edited name is not copied back. Entries are applied in
    ''' collection order.
    ''' </summary>
    Public Shared Sub UpdateBaseLayoutProperties(ByVal propObj As Object, ByRef baseLC As LayoutCanvas)

        Dim zones As CustomClass = CType(propObj, CustomClass)

        For Each p As CustomProperty In zones
            ' Declared inside the loop but set to 0 before each parse below, so no number carries
            ' over from one zone to the next.
            Dim n As Integer
            Select Case p.Name

                Case "Background Color"
                    baseLC.BackgroundColor = New LayoutColor(DirectCast(p.Value, Color))

                Case "Background Image Padding"
                    With DirectCast(p.Value, Padding)
                        ' Passes the edited Padding's sides in the order Top, Left, Bottom, Right,
                        ' the same order UpdateExtendedZonePropertyObject uses.
                        baseLC.BackgroundImagePadding = New LayoutPadding(.Top, .Left, .Bottom, .Right)
                    End With

                Case "Background Image"
                    baseLC.BackgroundImage = New LayoutImage(CStr(p.Value))

                ' Scans zones in list order and updates only the first LZAssignable zone whose
                ' parsed number equals the entry's Tag; Exit For leaves the zone loop, not the
                ' entry loop. Non-assignable zones are never matched. Their entries, tagged 0,
                ' reach only an assignable zone whose Text parses to 0 or fails to parse.
                Case "Width"
                    For Each zone As LayoutZone In baseLC.LayoutZones
                        n = 0
                        If TypeOf zone Is LZAssignable Then
                            With CType(zone, LZAssignable)
                                Integer.TryParse(.Text, n)
                                ' p.Tag is an Object holding the Integer set in
                                ' CreateBaseLayoutProperties, compared here late-bound with n.
                                If n = p.Tag Then
                                    zone.Width = CInt(p.Value)
                                    Exit For
                                End If
                            End With
                        End If

                    Next

                ' Same first-match zone lookup as the Width case, writing Height instead.
                Case "Height"
                    For Each zone As LayoutZone In baseLC.LayoutZones
                        n = 0
                        If TypeOf zone Is LZAssignable Then
                            With CType(zone, LZAssignable)
                                Integer.TryParse(.Text, n)
                                If n = p.Tag Then
                                    zone.Height = CInt(p.Value)
                                    Exit For
                                End If
                            End With
                        End If
                    Next

                ' Same first-match zone lookup as the Width case, writing LeftX.
                Case "X Offset"
                    For Each zone As LayoutZone In baseLC.LayoutZones
                        n = 0
                        If TypeOf zone Is LZAssignable Then
                            With CType(zone, LZAssignable)
                                Integer.TryParse(.Text, n)
                                If n = p.Tag Then
                                    zone.LeftX = CInt(p.Value)
                                    Exit For
                                End If
                            End With
                        End If
                    Next

                ' Same first-match zone lookup as the Width case, writing TopY.
                Case "Y Offset"
                    For Each zone As LayoutZone In baseLC.LayoutZones
                        n = 0
                        If TypeOf zone Is LZAssignable Then
                            With CType(zone, LZAssignable)
                                Integer.TryParse(.Text, n)
                                If n = p.Tag Then
                                    zone.TopY = CInt(p.Value)
                                    Exit For
                                End If
                            End With
                        End If
                    Next

            End Select
        Next

    End Sub

    ''' <summary>Zone properties for the LayoutZones in the new layout format</summary>
    Public Shared Function CreateExtendedZonePropertyObject(ByVal LZ As LayoutZone)

        ' Builds one grid entry for each descriptor that passes the name filters, choosing the
        ' editor representation from the descriptor's PropertyType. Values are looked up by
        ' descriptor name, so a descriptor without a matching key makes the Dictionary indexer
        ' throw.
        Dim zones As CustomClass = New CustomClass()
        Dim prop As CustomProperty = Nothing

        ' get the layout zone properties and their values
        Dim zoneProps As List(Of LayoutZoneProperty) = LZ.GetExtendedPropertyDescriptors()
        Dim zonePropVals As Dictionary(Of String, Object) = LZ.GetExtendedPropertyValues()

        For Each zoneProp As LayoutZoneProperty In zoneProps
            prop = Nothing

            ' The filters use Contains, so any descriptor whose name merely includes these words
            ' is dropped. Dropped properties get no entry and therefore keep their current zone
            ' values.
            If zoneProp.Name.Contains("Opacity") Then
                ' skip the opacity settings (user doesn't want to change these).
                Continue For
            ElseIf zoneProp.Name.Contains("Radius") Then
                ' skip the corner radius setting - MP500 does not support rounded corners
                Continue For
            ElseIf zoneProp.Name.Contains("Gradient") Then
                ' gradient property not supported on MP500
                Continue For
            End If

            ' Custom RSS Data?
            If zoneProp.Name.Contains("Custom RSS Data") Then
                ' the custom RSS data field is interpreted as a string
                Dim origpd As String = CType(zonePropVals(zoneProp.Name), String)
                ' The string is wrapped in RSS_XMLString so that RSSDataEditor can edit it. This
                ' name check runs before the type checks, so it wins even when the descriptor's
                ' type is String.
                Dim paramDesc As New RSS_XMLString(origpd)
                prop = New CustomProperty(zoneProp.Name, paramDesc, GetType(RSS_XMLString), False, True)
                prop.Editor = New RSSDataEditor

            ElseIf zoneProp.PropertyType.Equals(GetType(String)) Then
                prop = New CustomProperty(zoneProp.Name, zonePropVals(zoneProp.Name), GetType(String), False, True)
                ' Font names are matched by substring, so a name such as "Title Font Weight" would
                ' also get the weight list.
                If zoneProp.Name.Contains("Font Weight") Then
                    ' constant list of valid font weights
                    prop.Converter = New MP500FontWeight()
                ElseIf zoneProp.Name.Contains("Font Style") Then
                    ' constant list of valid font styles
                    prop.Converter = New MP500FontStyle()
                ElseIf zoneProp.Name.Contains("Font Family") Then
                    ' list of ccm font families
                    prop.Converter = New MP500FontFamilyList()
                End If

            ElseIf zoneProp.PropertyType.Equals(GetType(Integer)) Then
                prop = New CustomProperty(zoneProp.Name, zonePropVals(zoneProp.Name), GetType(Integer), False, True)

            ElseIf zoneProp.PropertyType.Equals(GetType(LayoutPadding)) Then
                ' Shown as a WinForms Padding; UpdateExtendedZonePropertyObject converts it back
                ' to a LayoutPadding.
                Dim p As Padding = ConvertLayoutPadding(CType(zonePropVals(zoneProp.Name), LayoutPadding))
                prop = New CustomProperty(zoneProp.Name, p, GetType(Padding), False, True)

            ElseIf zoneProp.PropertyType.Equals(GetType(LayoutImage)) Then
                Dim img As LayoutImage = CType(zonePropVals(zoneProp.Name), LayoutImage)
                ' Only the file name is edited. The update side builds a new LayoutImage from that
                ' string, so no other state of the original LayoutImage is carried through.
                prop = New CustomProperty(zoneProp.Name, img.FileName, GetType(String), False, True)
                prop.Editor = New SingleImageFileEditor

            ElseIf zoneProp.PropertyType.Equals(GetType(EvlaLia.LayoutTextProperties.HorizontalAlignments)) Then
                ' Converted to text with HorizontalAlignmentToString here and back with
                ' HorizontalAlignmentFromString in the update. MP500TextHorizontalAlign limits the
                ' choices to its three names.
                Dim alignStr As String = LayoutTextProperties.HorizontalAlignmentToString(CType(zonePropVals(zoneProp.Name), EvlaLia.LayoutTextProperties.HorizontalAlignments))
                prop = New CustomProperty(zoneProp.Name, alignStr, GetType(String), False, True)
                prop.Converter = New MP500TextHorizontalAlign()

            ElseIf zoneProp.PropertyType.Equals(GetType(EvlaLia.LayoutTextProperties.VerticalAlignments)) Then
                ' Same round trip as horizontal alignment, using the vertical conversion functions
                ' and MP500TextVerticalAlign.
                Dim valignStr As String = LayoutTextProperties.VerticalAlignmentToString(CType(zonePropVals(zoneProp.Name), EvlaLia.LayoutTextProperties.VerticalAlignments))
                prop = New CustomProperty(zoneProp.Name, valignStr, GetType(String), False, True)
                prop.Converter = New MP500TextVerticalAlign()

            ElseIf zoneProp.PropertyType.Equals(GetType(List(Of LayoutImage))) Then
                ' turn the list of files into an ImageListFiles object
                Dim strList As List(Of String) = New List(Of String)
                ' Each LayoutImage is reduced to its file name. The update rebuilds the list from
                ' these names in the same order.
                For Each file As LayoutImage In CType(zonePropVals(zoneProp.Name), List(Of LayoutImage))
                    strList.Add(file.FileName)
                Next
                Dim ilf As New ImageListFiles(strList)
                prop = New CustomProperty(zoneProp.Name, ilf, GetType(ImageListFiles), False, True)
                prop.Editor = New ImageListEditor()

            ElseIf zoneProp.PropertyType.Equals(GetType(LayoutColor)) Then
                Dim c As LayoutColor = DirectCast(zonePropVals(zoneProp.Name), LayoutColor)
                ' Edited as a System Color; the update wraps the edited Color in a new
                ' LayoutColor.
                prop = New CustomProperty(zoneProp.Name, c.ToSystemColor(), GetType(Color), False, True)

            ElseIf zoneProp.PropertyType.Equals(GetType(List(Of String))) Then
                Dim strlist As List(Of String) = CType(zonePropVals(zoneProp.Name), List(Of String))
                ' TextList wraps the strings for TextListEditor; the update writes back
                ' TextList.Value.
                Dim tlp As New TextList(strlist)
                prop = New CustomProperty(zoneProp.Name, tlp, GetType(TextList), False, True)
                prop.Editor = New TextListEditor

            ElseIf zoneProp.PropertyType.Equals(GetType(Boolean)) Then
                prop = New CustomProperty(zoneProp.Name, zonePropVals(zoneProp.Name), GetType(Boolean), False, True)

            ElseIf zoneProp.PropertyType.Equals(GetType(Double)) Then
                prop = New CustomProperty(zoneProp.Name, zonePropVals(zoneProp.Name), GetType(Double), False, True)

            ElseIf zoneProp.PropertyType.Equals(GetType(LayoutGradient.LayoutGradientMode)) Then

                ' Any mode other than Horizontal is shown as "Vertical". These two strings match
                ' LayoutGradientModeConverter's list and the Select Case in the update.
                Dim lgm As LayoutGradient.LayoutGradientMode = CType(zonePropVals(zoneProp.Name), LayoutGradient.LayoutGradientMode)
                Dim gradMode As String = "Vertical"
                If lgm = LayoutGradient.LayoutGradientMode.Horizontal Then
                    gradMode = "Horizontal"
                End If
                prop = New CustomProperty(zoneProp.Name, gradMode, GetType(String), False, True)
                prop.Converter = New LayoutGradientModeConverter

            Else
                ' For an unsupported type the method only shows a message. prop stays Nothing, so
                ' the property is left out of the grid and keeps its value.
                CodeProject.Dialog.MsgBox.Show("Type not supported: " & zoneProp.PropertyType.ToString())

            End If

            ' Each added entry gets its descriptor as Tag. UpdateExtendedZonePropertyObject casts
            ' Tag straight to LayoutZoneProperty, so entries from this method cannot be mixed with
            ' CreateBaseLayoutProperties entries, whose Tags are integers.
            If Not IsNothing(prop) Then
                prop.Category = zoneProp.Category
                prop.Description = zoneProp.Description
                prop.Tag = zoneProp
                zones.Add(prop)
            End If

        Next

        Return zones
    End Function

    ''' <summary>
    ''' Writes every entry back through SetExtendedProperty, converting editor types to layout types
    ''' by the PropertyType of the descriptor stored in Tag. Only the fallback branch catches
    ''' exceptions. A failing cast in any typed branch propagates and stops the remaining entries.
    ''' </summary>
    Public Shared Sub UpdateExtendedZonePropertyObject(ByVal propObj As Object, ByVal LZ As LayoutZone)

        Dim zones As CustomClass = CType(propObj, CustomClass)

        For Each p As CustomProperty In zones

            ' save some typing
            Dim prop As LayoutZoneProperty = CType(p.Tag, LayoutZoneProperty)
            ' Matched by exact name and handled first. p.Value is the RSS_XMLString wrapper, and
            ' its Value member is read late-bound.
            If p.Name = "Custom RSS Data" Then
                LZ.SetExtendedProperty(p.Name, p.Value.Value)
                Continue For
            ElseIf prop.PropertyType.Equals(GetType(LayoutPadding)) Then
                Dim pad As Padding = CType(p.Value, Padding)
                Dim lp As LayoutPadding = New LayoutPadding(pad.Top, pad.Left, pad.Bottom, pad.Right)
                LZ.SetExtendedProperty(p.Name, lp)
            ElseIf prop.PropertyType.Equals(GetType(LayoutImage)) Then
                Dim li As LayoutImage = New LayoutImage(CStr(p.Value))
                LZ.SetExtendedProperty(p.Name, li)
            ElseIf prop.PropertyType.Equals(GetType(EvlaLia.LayoutTextProperties.HorizontalAlignments)) Then
                Dim alignEnum As EvlaLia.LayoutTextProperties.HorizontalAlignments = HorizontalAlignmentFromString(CStr(p.Value))
                LZ.SetExtendedProperty(p.Name, alignEnum)
            ElseIf prop.PropertyType.Equals(GetType(EvlaLia.LayoutTextProperties.VerticalAlignments)) Then
                Dim valignEnum As EvlaLia.LayoutTextProperties.VerticalAlignments = VerticalAlignmentFromString(CStr(p.Value))
                LZ.SetExtendedProperty(p.Name, valignEnum)
            ElseIf prop.PropertyType.Equals(GetType(List(Of LayoutImage))) Then
                ' take a list of strings and turn it into a list of LayoutImage objects
                Dim ilf As ImageListFiles = CType(p.Value, ImageListFiles)
                Dim imlist As List(Of LayoutImage) = New List(Of LayoutImage)
                For Each s As String In ilf.Value
                    imlist.Add(New LayoutImage(s))
                Next
                LZ.SetExtendedProperty(p.Name, imlist)
            ElseIf prop.PropertyType.Equals(GetType(LayoutColor)) Then
                Dim c As LayoutColor = New LayoutColor(DirectCast(p.Value, Color))
                LZ.SetExtendedProperty(p.Name, c)
            ElseIf prop.PropertyType.Equals(GetType(List(Of String))) Then
                Dim strList As TextList = DirectCast(p.Value, TextList)
                LZ.SetExtendedProperty(p.Name, strList.Value)
            ElseIf prop.PropertyType.Equals(GetType(LayoutGradient.LayoutGradientMode)) Then
                ' Any string other than the two converter values writes nothing, leaving the
                ' zone's mode unchanged.
                Select Case p.Value
                    Case "Horizontal"
                        LZ.SetExtendedProperty(p.Name, LayoutGradient.LayoutGradientMode.Horizontal)
                    Case "Vertical"
                        LZ.SetExtendedProperty(p.Name, LayoutGradient.LayoutGradientMode.Vertical)
                End Select
            Else
                ' most other types can be handled automatically.
                Try
                    ' Strings, integers, doubles, booleans and font choices arrive here already in
                    ' their layout type. A value that SetExtendedProperty rejects is dropped, so
                    ' the remaining entries are still written.
                    LZ.SetExtendedProperty(p.Name, p.Value)
                Catch ex As Exception
                    ' ignore errors
                End Try
            End If

        Next

    End Sub

#End Region

End Class

''' <summary>
''' Supplies the font family drop-down. GetStandardValuesExclusive returns False, so the grid also
''' accepts family names typed outside this list.
''' </summary>
Public Class MP500FontFamilyList
    Inherits StringConverter

    Private FontFamilies() As String = {"Verdana", "Times New Roman", "Courier"}

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(FontFamilies)
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

End Class

''' <summary>
''' Offers the font style choices. The exclusive flag is True, so edits are limited to the listed
''' values.
''' </summary>
Public Class MP500FontStyle
    Inherits StringConverter

    Private FontStyles() As String = {"normal", "italic"}

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(FontStyles)
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class

''' <summary>
''' Offers the font weight choices. The exclusive flag is True, so only the listed values can be
''' chosen.
''' </summary>
Public Class MP500FontWeight
    Inherits StringConverter

    Private FontWeights() As String = {"normal", "bold"}

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(FontWeights)
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class

''' <summary>
''' Supplies the choices for entries built from HorizontalAlignmentToString. The exclusive flag
''' limits edits to these three lowercase names.
''' </summary>
Public Class MP500TextHorizontalAlign
    Inherits StringConverter

    Private FontStyles() As String = {"left", "center", "right"}

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(FontStyles)
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class

''' <summary>
''' Vertical counterpart of MP500TextHorizontalAlign, limited to its three lowercase names.
''' </summary>
Public Class MP500TextVerticalAlign
    Inherits StringConverter

    Private FontStyles() As String = {"top", "middle", "bottom"}

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(FontStyles)
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class

' Layout Gradient Mode
Public Class LayoutGradientModeConverter
    Inherits StringConverter

    ''' <summary>
    ''' Must match the two strings in the gradient Select Case in UpdateExtendedZonePropertyObject
    ''' and the names produced in CreateExtendedZonePropertyObject. A different spelling would be
    ''' accepted by the grid but not written back.
    ''' </summary>
    Private GradientModes() As String = {"Horizontal", "Vertical"}


    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(GradientModes)
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class
