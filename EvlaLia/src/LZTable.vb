Imports System.Drawing
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Lays out a table zone two ways. AddToGraphicsPanel draws it as positioned panels for the editor
''' canvas. CreateWebsiteComponents and the two GetWebsiteComponents overloads build HTML, CSS,
''' script and extra files from the same fields. The extended-property methods expose those fields
''' by display name through GetOrSetExtendedProperty.
''' </summary>
Public Class LZTable
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator

    ''' <summary>
    ''' Applied through NumberOfRows and NumberOfCols in the constructor, so TableText and
    ''' TableCellProperties both start with an 8 by 4 grid.
    ''' </summary>
    Private Const DEFAULT_NUM_ROWS As Integer = 8
    Private Const DEFAULT_NUM_COLS As Integer = 4

    ''' <summary>
    ''' Used only as the delay of the one-shot timer in GetJSComponents; the refresh period reaches
    ''' the script separately through $UPDATE_MINUTES$.
    ''' </summary>
    Private Const INITIAL_LOAD_MS As Integer = 3000  '' Wait 3 sec before initial fetch of AutoText

    ''' <summary>
    ''' When True, every column gets the same rounded share of the table width on the canvas. When
    ''' False, ColumnWidths decides each column, and the HTML puts explicit widths on the first row.
    ''' </summary>
    Public AutoWidth As Boolean = True
    Public AutoTextHeight As Boolean = True
    ''' <summary>
    ''' Indexed by column number. On the canvas, a column with no entry here is treated as a
    ''' default-constructed LayoutTableColumnWidth. In the HTML, such a column gets no width style.
    ''' </summary>
    Public ColumnWidths As New List(Of LayoutTableColumnWidth)

    ''' <summary>
    ''' Turns on script-driven text loading. GetJSComponents emits the fetch code,
    ''' GetAdditionalFileList publishes or copies the data file, and GeneratedHTML writes &amp;nbsp;
    ''' placeholders instead of stored text, except in HTML preview.
    ''' </summary>
    Public AutoLoad As Boolean = False
    Public AutoLoadUpdateMinutes As Integer = 60
    ''' <summary>
    ''' Read in three cases. Empty means the table's own text is serialized to
    ''' &lt;prefix&gt;&lt;web-safe name&gt;.xml. A value not starting with "http" is a local file
    ''' copied under the prefix. Anything else is fetched exactly as given.
    ''' </summary>
    Public AutoLoadURL As String = ""

    Public BackgroundImage As New LayoutImage
    ''' <summary>
    ''' On the canvas, applies to the background panel and to every text block. In CSS, it becomes
    ''' an opacity rule only when below 1.0.
    ''' </summary>
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' In the CSS this becomes a border drawn in BackgroundColor, so it reads as extra background
    ''' around the table. GeneratedHTML also subtracts it from the table offset.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public TextOpacity As Double = 1.0
    ''' <summary>
    ''' When False, GeneratedStyles splits the zone into two divs: a background div named with a
    ''' trailing "1", and a text div inset by BorderSize that carries TextOpacity.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True

    Public TableBorderSize As Integer = 0
    ''' <summary>
    ''' Written into the HTML template's $CELL_BORDERS$ placeholder as 1 or 0.
    ''' </summary>
    Public EnableCellBorders As Boolean = False
    ''' <summary>
    ''' TablePadding is in layout units and shrinks the table area inside the background.
    ''' TextPadding is the default padding of each cell, and a cell can override it.
    ''' </summary>
    Public TablePadding As New LayoutPadding(0, 0, 0, 0)
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)

    Public TextProperties As New LayoutTextProperties
    Public TableText As New LayoutTableText
    ''' <summary>
    ''' Holds the row and column counts that NumberOfRows and NumberOfCols read, plus per-cell
    ''' overrides. Those overrides take precedence over TextProperties and ForegroundColor whenever
    ''' a cell's UseDefault flag is cleared.
    ''' </summary>
    Public TableCellProperties As New LayoutTableCellProperties
    Public BorderRadius As Integer = 0
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False

    ''' <summary>
    ''' Not serialized, because the count is already held inside TableCellProperties. The setter
    ''' writes both TableCellProperties and TableText so their grids stay the same size, which the
    ''' rendering loops rely on when they index both by the same row and column.
    ''' </summary>
    <XmlIgnore()> _
    Public Property NumberOfRows() As Integer
        Get
            Return TableCellProperties.NumOfRows
        End Get
        Set(ByVal value As Integer)
            TableCellProperties.NumOfRows = value
            TableText.NumOfRows = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as NumberOfRows, for the column count: read from TableCellProperties, written
    ''' to both grids.
    ''' </summary>
    <XmlIgnore()> _
    Public Property NumberOfCols() As Integer
        Get
            Return TableCellProperties.NumOfCols
        End Get
        Set(ByVal value As Integer)
            TableCellProperties.NumOfCols = value
            TableText.NumOfCols = value
        End Set
    End Property

    ''' <summary>
    ''' Descriptor list returned by GetExtendedPropertyDescriptors; each descriptor's name must
    ''' match a Case in GetOrSetExtendedProperty.
    ''' </summary>
    Private PropList As List(Of LayoutZoneProperty)

    ''' <summary>
    ''' Sets the grid size before building descriptors, so the Row Count and Column Count entries
    ''' see 8 and 4. Descriptors are added in display order.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        NumberOfRows = DEFAULT_NUM_ROWS
        NumberOfCols = DEFAULT_NUM_COLS

        PropList = New List(Of LayoutZoneProperty)
        ' These display names are the keys GetOrSetExtendedProperty switches on. "Font Size",
        ' "Text Opacity" and "Ignore Text Opacity" are handled there but have no descriptor, so
        ' they are reachable only by name.
        PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), BackgroundImage, "Optional background image."))
        PropList.Add(New LayoutZoneProperty("Row Count", "Table Structure", GetType(Integer), NumberOfRows, "Number of rows in the table."))
        PropList.Add(New LayoutZoneProperty("Column Count", "Table Structure", GetType(Integer), NumberOfCols, "Number of columns in the table."))
        PropList.Add(New LayoutZoneProperty("Table Padding", "Table Properties", GetType(LayoutPadding), TablePadding, "Padding for table area. Background not affected."))
        PropList.Add(New LayoutZoneProperty("Text Padding", "Table Properties", GetType(LayoutPadding), TextPadding, "Padding of text in each cell."))
        PropList.Add(New LayoutZoneProperty("Font Family", "Table Properties", GetType(String), TextProperties.FontFamily, "Default font to use for text."))
        PropList.Add(New LayoutZoneProperty("Font Style", "Table Properties", GetType(String), TextProperties.FontStyle, "Default font style either Normal or Italic."))
        PropList.Add(New LayoutZoneProperty("Font Weight", "Table Properties", GetType(String), TextProperties.FontWeight, "Default font weight either Normal or Bold."))
        PropList.Add(New LayoutZoneProperty("Horizontal Alignment", "Table Properties", GetType(LayoutTextProperties.HorizontalAlignments), TextProperties.AlignHoriz, "Default horizontal text alignment either Center, Left, or Right."))
        PropList.Add(New LayoutZoneProperty("Vertical Alignment", "Table Properties", GetType(LayoutTextProperties.VerticalAlignments), TextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
        PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), BackgroundColor, "Background color."))
        PropList.Add(New LayoutZoneProperty("Text Color", "Table Properties", GetType(LayoutColor), ForegroundColor, "Text color."))
        PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Opacity, "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
        PropList.Add(New LayoutZoneProperty("Border Size", "Background Options", GetType(Integer), BorderSize, "Border size of background image in pixels."))
        PropList.Add(New LayoutZoneProperty("Table Border Size", "Style Options", GetType(Integer), TableBorderSize, "Outer border size of table. Set to zero for no border."))
        PropList.Add(New LayoutZoneProperty("Cell Borders", "Style Options", GetType(Boolean), EnableCellBorders, "Set true to show single line cell borders."))
        PropList.Add(New LayoutZoneProperty("Table Text", "Table Data", GetType(LayoutTableText), TableText, "Text data for all rows and columns."))
        PropList.Add(New LayoutZoneProperty("Table Cell Properties", "Table Properties", GetType(LayoutTableCellProperties), TableCellProperties, "Cell property data for individual cells in all rows and columns. These override the overall table properties."))
        PropList.Add(New LayoutZoneProperty("Auto Load Text", "Table Data", GetType(Boolean), AutoLoad, "Set true to load text data from URL on a periodic basis."))
        PropList.Add(New LayoutZoneProperty("Auto Load Update Period", "Table Data", GetType(Integer), AutoLoadUpdateMinutes, "How often to update table text from server in minutes. Typically set to 60 minutes."))
        PropList.Add(New LayoutZoneProperty("Auto Load URL", "Table Data", GetType(String), AutoLoadURL, "The URL to the file that contains the table text data."))
        PropList.Add(New LayoutZoneProperty("Auto Column Width", "Table Structure", GetType(Boolean), AutoWidth, "True if column widths are to be the same. Set False to use widths as specified by Column Widths property."))
        PropList.Add(New LayoutZoneProperty("Column Widths", "Table Structure", GetType(List(Of LayoutTableColumnWidth)), ColumnWidths, "Width of each column. Applies only if Auto Column Width is set to false."))
        PropList.Add(New LayoutZoneProperty("Border Radius", "Background Options", GetType(Integer), BorderRadius, "Radius of corners in pixels. (round corners) "))
        PropList.Add(New LayoutZoneProperty("Gradient First Color", "Background Options", GetType(LayoutColor), GradientFirstColor, "Top color for vertical gradient, Left color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Last Color", "Background Options", GetType(LayoutColor), GradientLastColor, "Bottom color for vertical gradient, Right color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Enabled", "Background Options", GetType(Boolean), GradientEnable, "Set true if gradient is to be applied to background."))
        PropList.Add(New LayoutZoneProperty("Gradient Mode", "Background Options", GetType(LayoutGradient.LayoutGradientMode), GradientMode, "Options for displaying the gradient."))

        '' Test
        For Each lzp As LayoutZoneProperty In PropList
            ' Self-check. A descriptor name with no matching Case, or whose field is Nothing,
            ' makes the lookup return Nothing, so construction fails with an ApplicationException
            ' naming that property.
            Dim lz As Object = GetOrSetExtendedProperty(lzp.Name)
            If IsNothing(lz) Then
                Throw New ApplicationException("Property error: " & lzp.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws the zone on the editor panel in converted coordinates. The background (image, gradient
    ''' or plain colour) comes first, then one text block per cell, laid out left to right and top
    ''' to bottom inside the area left by TablePadding.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)

        Dim x As Integer = cc.ConvertX(LeftX)
        Dim y As Integer = cc.ConvertY(TopY)
        Dim h As Integer = cc.ConvertHeight(Height)
        Dim w As Integer = cc.ConvertWidth(Width)
        Dim bsize As Integer = cc.ConvertWidth(BorderSize)
        Dim rsize As Integer = cc.ConvertWidth(BorderRadius)
        ' Zone-wide cell padding, converted once; cells that keep the default reuse this value.
        Dim padding As LayoutPadding = cc.ConvertPadding(TextPadding)    '' Cell text padding


        '' Draw the background image or color
        If BackgroundImage.FileName.Length <> 0 Then
            gp.AddImagePanelWithBorder(x, y, w, h, BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, _
                                              LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), rsize, bsize, Opacity)
        Else
            If GradientEnable Then
                Dim lg As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
                gp.AddPanelWithBorder(x, y, w, h, BackgroundColor.ToSystemColor(), rsize, bsize, Opacity, lg)
            Else

                '' Draw background color with rounded corners, and maybe transparency
                gp.AddPanelWithBorder(x, y, w, h, BackgroundColor.ToSystemColor(), rsize, bsize, Opacity)
            End If
        End If

        ' Table area is the zone rectangle shrunk by TablePadding in layout units, then converted.
        Dim table_x As Integer = cc.ConvertX(LeftX + TablePadding.Left)
        Dim table_y As Integer = cc.ConvertY(TopY + TablePadding.Top)
        Dim table_h As Integer = cc.ConvertHeight(Height - (TablePadding.Top + TablePadding.Bottom))
        Dim table_w As Integer = cc.ConvertWidth(Width - (TablePadding.Left + TablePadding.Right))
        Dim barx As Integer = 0
        Dim bary As Integer = 0
        Dim barh As Integer = 0
        Dim barw As Integer = 0
        Dim barhrem As Integer = 0

        ' Rows get an equal rounded height, and the rounding error goes to the first row. With
        ' table_h 100 and 8 rows, Math.Round(12.5) gives 12 (rounds to even) and barhrem is 4, so
        ' row 0 is 16 high. With table_h 110, barh is 14 and barhrem is -2, so row 0 is 12 high.
        barh = Math.Round(table_h / NumberOfRows)
        ' With AutoWidth this is every column's width; the last column is later stretched or
        ' shrunk to absorb the rounding error.
        barw = Math.Round(table_w / NumberOfCols)
        barhrem = table_h - (barh * NumberOfRows)

        '' Column width in pixels for autoWidth=false
        '' If the width was not specified then autosize it for even width
        '' Add up cell widths specified in ColumnWidths to determine remainder
        Dim columns As New List(Of Integer)
        ' Fixed columns are resolved first, in order, and each subtracts its width from totalw.
        ' AutoSize columns get -1 placeholders and later share what remains equally. With table_w
        ' 400 and columns 25%, auto, auto: 100 first, then (400-100)/2 = 150 for each auto column.
        If Not AutoWidth Then
            Dim inherit_columns As New List(Of Integer)
            Dim totalw As Integer = table_w
            For c As Integer = 0 To NumberOfCols - 1
                Dim cw As Integer = 0
                Dim lc As LayoutTableColumnWidth
                If c < ColumnWidths.Count Then
                    lc = ColumnWidths(c)
                Else
                    lc = New LayoutTableColumnWidth '' Column is inheriting so create dummy
                End If
                If lc.AutoSize Then
                    columns.Add(-1)
                    inherit_columns.Add(c)
                Else
                    If lc.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.percent Then
                        ' Percent is taken of the padded table width, which is already in pixels,
                        ' so no further conversion is needed; the result is rounded to Integer on
                        ' assignment.
                        cw = lc.Width * table_w / 100
                    Else
                        cw = cc.ConvertWidth(lc.Width)
                    End If
                    ' Once earlier columns have used up the width, later fixed columns get 0.
                    ' Their width is still subtracted, so totalw can go negative.
                    If totalw > 0 Then
                        columns.Add(cw)
                    Else
                        columns.Add(0)
                    End If
                    totalw = totalw - cw
                End If
            Next
            If inherit_columns.Count Then
                Dim iw As Integer = Math.Round(totalw / inherit_columns.Count)
                ' A negative remainder would give auto columns negative widths, so the shared
                ' width is clamped to zero.
                If iw < 0 Then iw = 0
                For Each c As Integer In inherit_columns
                    columns(c) = iw
                Next
            End If
        End If


        '' Add the text panels
        For row As Integer = 0 To NumberOfRows - 1
            ' The x offset restarts at each row, while bary keeps accumulating down the table.
            barx = 0
            For col As Integer = 0 To NumberOfCols - 1

                '' Resolve the cell properties
                Dim lc As LayoutTableCell = TableCellProperties.GetTableCellProperties(row, col)
                Dim align_horiz As LayoutTextProperties.HorizontalAlignments = IIf(lc.UseDefaultAlignHoriz, TextProperties.AlignHoriz, lc.AlignHoriz)
                Dim align_vert As LayoutTextProperties.VerticalAlignments = IIf(lc.UseDefaultAlignVert, TextProperties.AlignVert, lc.AlignVert)

                Dim font_style As String = IIf(lc.UseDefaultFontStyle, TextProperties.FontStyle, lc.FontStyle)
                Dim font_weight As String = IIf(lc.UseDefaultFontWeight, TextProperties.FontWeight, lc.FontWeight)
                Dim font_family As String = IIf(lc.UseDefaultFontFamily, TextProperties.FontFamily, lc.FontFamily)

                Dim fg As LayoutColor = IIf(lc.UseDefaultForegroundColor, Me.ForegroundColor, lc.ForegroundColor)

                ' Cells without their own colour are transparent, so the zone background drawn
                ' earlier shows through.
                Dim bg As LayoutColor = IIf(lc.UseDefaultBackgroundColor, LayoutColor.TransparentColor(), lc.BackgroundColor)
                Dim padd As LayoutPadding = IIf(lc.UseDefaultTextPadding, padding, cc.ConvertPadding(lc.TextPadding))

                ' Auto text height uses two thirds of the base row height, so barh 12 gives 8; row
                ' 0's extra barhrem is not counted. With AutoTextHeight off, the cell's or the
                ' default FontSize is used as is, without conversion.
                Dim font_size As Integer = barh * 2 / 3
                If AutoTextHeight = False Then
                    font_size = IIf(lc.UseDefaultFontSize, TextProperties.FontSize, lc.FontSize)
                End If
                Dim ltp As New LayoutTextProperties(font_family, font_size, font_weight, _
                                                   font_style, align_horiz, align_vert)
                Dim s As String = TableText.GetTableText(row, col)

                '' Stretch the last column to fit
                If Not AutoWidth Then
                    barw = columns(col)
                End If
                ' The last column's right edge is forced onto table_w. It shrinks (not below 0) if
                ' earlier columns overran, and widens if they fell short. With table_w 400 and
                ' three auto columns, barw is 133: barx 266 + 133 = 399, so the last column
                ' becomes 134.
                If col = NumberOfCols - 1 Then
                    Dim neww As Integer = barx + barw
                    If neww > table_w Then
                        barw = barw - (neww - table_w)
                        If barw < 0 Then barw = 0
                    ElseIf neww < table_w Then
                        barw = barw + (table_w - neww)
                    End If

                End If
                ' Row 0 is drawn barhrem taller, and the zone Opacity is applied to each text
                ' block as well as to the background.
                gp.AddTextBlockWithOpacity(table_x + barx, table_y + bary, barw, barh + barhrem, fg, bg, s, _
                                           ltp, padd, False, Opacity)
                barx = barx + barw
            Next
            bary = bary + barh + barhrem
            ' Only the first row carries the leftover height; later rows use the base height.
            barhrem = 0 ''only add to first row
        Next
    End Sub

    ''' <summary>
    ''' Return list of non-image files to add to the website. 
    ''' Note that the target website creator adds the image files
    ''' Based on getexternalRefs() file list
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim fileList As New List(Of WebFile)

        Dim imageHeight As Integer = 0  '' height only used for descriptions
        Dim imageWidth As Integer = 0

        Dim wf As WebFile

        '' AutoText XML file
        If AutoLoad AndAlso AutoLoadURL.Length = 0 Then
            ' The serialized file is named the same way GetJSComponents builds strXMLFile, so the
            ' script fetches the text currently held in the editor.
            Dim data As String = TableText.Serialize
            Dim s_filename As String = outputFilePrefix & WebsiteUtil.WebSafeName(Name) & ".xml"
            wf = WebFile.CreateStringDataWebFile(s_filename, data)
            fileList.Add(wf)
        ElseIf AutoLoad AndAlso Not AutoLoadURL.StartsWith("http") Then
            ' A local file is copied under the name the script is given in GetJSComponents.
            wf = WebFile.CreateWebFile(AutoLoadURL, outputFilePrefix & Path.GetFileName(AutoLoadURL))
            fileList.Add(wf)
        End If

        ' The image is registered with the zone's converted size so it can be resized to fit. Its
        ' web name keeps only the file part after the prefix, the same name GeneratedStyles writes
        ' into the CSS.
        If BackgroundImage.FileName.Length <> 0 Then

            imageHeight = cc.ConvertHeight(Me.Height)
            imageWidth = cc.ConvertWidth(Me.Width)

            Dim fileForWeb As String = outputFilePrefix & Path.GetFileName(BackgroundImage.FileName)
            wf = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, fileForWeb, imageHeight, imageWidth)
            fileList.Add(wf)

        End If

        Return fileList
    End Function

    '' Autoload JS Component
    Private Function GetJSComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of JSComponent)

        ' Returns an empty list when AutoLoad is off. Otherwise it adds four components: the
        ' request chain, a one-shot timer, the per-zone shared variables, and the table_js.txt
        ' template with its placeholders filled.
        Dim jsList As New List(Of JSComponent)

        If AutoLoad Then

            Dim js As String
            Dim columnCount As Integer
            Dim replacer As String
            Dim indent As String
            Dim strXMLFile As String

            ' All script variables and element ids below are prefixed with this web-safe zone
            ' name, which keeps each table's names distinct on a page.
            Dim webName As String = WebsiteUtil.WebSafeName(Name)


            '' Create the xml http chain component
            Dim xhrc As New JSCXMLRequestChain
            jsList.Add(xhrc)

            '' Timer that starts xmlhttprequests
            Dim jst As New JSCTimer
            ' Fires once, INITIAL_LOAD_MS after start, calling getData_<web name>.
            jst.HandlerName = "getData_" + webName
            jst.TimerMS = INITIAL_LOAD_MS
            jst.OneTime = True
            jsList.Add(jst)

            '' Shared variables
            Dim jsv As New JSCSharedVars
            ' Initial values are given as JavaScript literal text, hence the strings "0", "3" and
            ' "null".
            jsv.AddVar(webName + "_counter", "0")
            jsv.AddVar(webName + "_retries", "3")
            jsv.AddVar(webName + "_currentItem", "0")
            jsv.AddVar(webName + "_xmlResponseDoc", "null")
            jsv.AddVar(webName + "_pages", "null")
            jsList.Add(jsv)

            '' JavaScript
            Dim jsc As New JSCFunctions
            Dim js_file As String = "table_js.txt"
            Dim js_error As String = ""
            js = EvlaLia.EmbeddedResource.GetFile(js_file, js_error)

            ' Resolves the data URL with the same three cases as GetAdditionalFileList, so the
            ' fetched path matches the published file: the generated xml, the copied local file,
            ' or the remote URL unchanged.
            strXMLFile = AutoLoadURL
            If strXMLFile.Length = 0 Then
                strXMLFile = outputFilePrefix + webName + ".xml"
            Else
                If Not strXMLFile.StartsWith("http") Then
                    strXMLFile = outputFilePrefix + Path.GetFileName(strXMLFile)
                End If
            End If

            js = js.Replace("$WPC_NAME$", webName)
            js = js.Replace("$MENU_URL$", strXMLFile)
            ' The integer counts are turned into their decimal text by the string Replace.
            js = js.Replace("$ROW_COUNT$", NumberOfRows)
            js = js.Replace("$COL_COUNT$", NumberOfCols)

            '' Generate html to initialize the cells once data has been retrieved
            columnCount = NumberOfCols
            replacer = ""
            indent = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab
            replacer = "document.getElementById('$WPC_NAME$'+(a)).innerHTML = ""&nbsp;""" & vbCrLf
            If columnCount > 1 Then
                replacer = replacer + indent + "document.getElementById('$WPC_NAME$'+(a)+'a').innerHTML = ""&nbsp;""" & vbCrLf
                If columnCount > 2 Then
                    replacer = replacer + indent + "document.getElementById('$WPC_NAME$'+(a)+'b').innerHTML = ""&nbsp;""" & vbCrLf
                    If columnCount > 3 Then
                        replacer = replacer + indent + "document.getElementById('$WPC_NAME$'+(a)+'c').innerHTML = ""&nbsp;""" & vbCrLf
                    End If
                End If
            End If
            ' The generated lines contain their own $WPC_NAME$ placeholders, and the template-wide
            ' replace of that placeholder has already run, so they are filled here.
            replacer = replacer.Replace("$WPC_NAME$", webName)
            js = js.Replace("$JS_SET_DEFAULT_TABLE_ITEMS$", replacer)

            '' Generate html code for cell initialization. Assumes single text node per cell
            ''    Code assumes that the node is child 3 when there are two columns, node 7 when there are 4 columns
            replacer = "document.getElementById('$WPC_NAME$'+(a)).innerHTML = x[a].childNodes[1].textContent;" & vbCrLf
            If columnCount > 1 Then
                replacer = replacer & indent & "document.getElementById('$WPC_NAME$'+(a)+'a').innerHTML = x[a].childNodes[3].textContent;" & vbCrLf
                If columnCount > 2 Then
                    replacer = replacer & indent & "document.getElementById('$WPC_NAME$'+(a)+'b').innerHTML = x[a].childNodes[5].textContent;" & vbCrLf
                    If columnCount > 3 Then
                        replacer = replacer & indent & "document.getElementById('$WPC_NAME$'+(a)+'c').innerHTML = x[a].childNodes[7].textContent;" & vbCrLf
                    End If
                End If
            End If
            replacer = replacer.Replace("$WPC_NAME$", webName)
            js = js.Replace("$JS_SET_TABLE_ITEMS$", replacer)

            ' Substituted into the template's $SHORT_RESET$ placeholder.
            Const SHORT_RESET As Integer = 3

            js = js.Replace("$SHORT_RESET$", SHORT_RESET)
            js = js.Replace("$UPDATE_MINUTES$", AutoLoadUpdateMinutes)
            ' Only http or https sources get the periodic refresh. For other paths, "//" is
            ' inserted, which turns the rest of that template line into a JavaScript comment.
            If strXMLFile.Contains("http://") OrElse strXMLFile.Contains("https://") Then
                js = js.Replace("$COMMENT_UPDATE$", "")
            Else
                js = js.Replace("$COMMENT_UPDATE$", "//")
            End If

            jsc.AppendCode(js)
            jsList.Add(jsc)

        End If

        Return jsList
    End Function


    ''' <summary>
    ''' Fills table_html.txt with the zone name, table offset, cell-border flag and one &lt;tr&gt;
    ''' per row. In EditMode each cell holds a text input whose id matches GetInputTagName;
    ''' otherwise each cell holds a span with id &lt;name&gt;&lt;row&gt;_&lt;col&gt;.
    ''' </summary>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String

        Dim htmlText As String = ""
        Dim css As String = ""

        '' Zone position and size
        Dim cwidths As List(Of Integer)
        Dim h As Integer, w As Integer
        Dim t As Integer, l As Integer
        Dim fontSize As Integer
        Dim padding As Integer, border As Integer
        Dim html As String, rootdir As String, rowHtml As String, zoneName As String
        Dim table_h As Integer, table_x As Integer, table_y As Integer, table_w As Integer
        Dim s As String = ""

        rootdir = ""
        html = ""
        border = 0
        padding = 0
        h = cc.ConvertHeight(Height)
        w = cc.ConvertWidth(Width)
        t = cc.ConvertHeight(TopY)
        l = cc.ConvertWidth(LeftX)
        zoneName = WebsiteUtil.WebSafeName(Me.Name)
        ' Default font size is two thirds of a row height in layout units, then converted; Height
        ' 240 with 8 rows gives 20 before conversion.
        fontSize = cc.ConvertHeight(Height / NumberOfRows * 2 / 3)

        Dim htmlTemplate As String = "table_html.txt"
        Dim html_error As String = ""
        html = EmbeddedResource.GetFile(htmlTemplate, html_error)
        html = html.Replace("$WPC_NAME$", zoneName)

        ' The offset is relative to the zone itself (origin 0): TablePadding less BorderSize on
        ' each axis.
        table_x = cc.ConvertX(0 + (TablePadding.Left - BorderSize))
        table_y = cc.ConvertY(0 + (TablePadding.Top - BorderSize))
        table_h = cc.ConvertHeight(Height - (TablePadding.Top + TablePadding.Bottom))
        table_w = cc.ConvertWidth(Width - (TablePadding.Left + TablePadding.Right))
        html = html.Replace("$TABLE_TOP$", CStr(table_y))
        html = html.Replace("$TABLE_LEFT$", CStr(table_x))
        If EnableCellBorders Then
            html = html.Replace("$CELL_BORDERS$", CStr(1))
        Else
            html = html.Replace("$CELL_BORDERS$", CStr(0))
        End If

        rowHtml = ""
        cwidths = New List(Of Integer)

        For row As Integer = 0 To NumberOfRows - 1
            rowHtml = rowHtml + vbTab + vbTab + "<tr>" + vbCrLf
            For col As Integer = 0 To NumberOfCols - 1


                'Get the cellProperties
                Dim cellProperty As LayoutTableCell = TableCellProperties.GetTableCellProperties(row, col)
                Dim cellText As String = "&nbsp;"
                ' Auto-loaded live tables start with &nbsp; for the script to fill, while static
                ' tables and HTML preview show the stored text. Empty stored text also becomes
                ' &nbsp;, so no cell is written empty.
                If AutoLoad = False OrElse websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
                    cellText = TableText.GetTableText(row, col)
                    If cellText = String.Empty Then
                        cellText = "&nbsp;"
                    End If
                End If

                If EditMode Then
                    Dim cellStyle As String = "", cssTextStyle As String = ""
                    Dim font As LayoutTextProperties

                    Dim alignh As LayoutTextProperties.HorizontalAlignments = IIf(cellProperty.UseDefaultAlignHoriz, TextProperties.AlignHoriz, cellProperty.AlignHoriz)
                    Dim alignv As LayoutTextProperties.VerticalAlignments = IIf(cellProperty.UseDefaultAlignVert, TextProperties.AlignVert, cellProperty.AlignVert)

                    Dim fs As String = IIf(cellProperty.UseDefaultFontStyle, TextProperties.FontStyle, cellProperty.FontStyle)
                    Dim fw As String = IIf(cellProperty.UseDefaultFontWeight, TextProperties.FontWeight, cellProperty.FontWeight)
                    Dim ff As String = IIf(cellProperty.UseDefaultFontFamily, TextProperties.FontFamily, cellProperty.FontFamily)
                    Dim fg As LayoutColor = IIf(cellProperty.UseDefaultForegroundColor, Me.ForegroundColor, cellProperty.ForegroundColor)

                    ' With AutoTextHeight off, the cell's own or the default FontSize is converted
                    ' and used in place of the row-based size.
                    If Not AutoTextHeight Then
                        fontSize = cc.ConvertHeight(IIf(cellProperty.UseDefaultFontSize, TextProperties.FontSize, cellProperty.FontSize))
                    End If
                    font = New LayoutTextProperties(ff, fontSize, fw, fs, alignh, alignv)

                    '' make a cellstyle if the cell is different from the default
                    If cellProperty.UseDefaultFontStyle AndAlso cellProperty.UseDefaultFontFamily AndAlso cellProperty.UseDefaultFontWeight AndAlso cellProperty.UseDefaultAlignVert AndAlso cellProperty.UseDefaultAlignHoriz Then
                    Else
                        cssTextStyle = Me.MakeTextStyle(font, fg.ToSystemColor, fontSize)
                    End If

                    ' A background override becomes an inline background-color; cells without one
                    ' inherit the zone div background.
                    If cellProperty.UseDefaultBackgroundColor Then
                    Else
                        cellStyle = cellStyle & String.Format(" background-color:{0};", cellProperty.BackgroundColor.ToHTMLHex)
                    End If

                    If cellProperty.UseDefaultTextPadding Then
                    Else
                        cellStyle = cellStyle & WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(cellProperty.TextPadding))
                    End If

                    Dim uniqueText As String = cellText
                    ' The input's value should hold the real text, so the &nbsp; placeholder is
                    ' turned back into an empty string.
                    If uniqueText = "&nbsp;" Then uniqueText = ""

                    '' Special hack to reduce differences between MP-500(1.4)
                    '' Set widths for first block only 
                    If row = 0 AndAlso Not AutoWidth AndAlso col < ColumnWidths.Count Then
                        Dim lt As LayoutTableColumnWidth = ColumnWidths(col)
                        If lt.AutoSize Then
                            '' let renderer resize it automatically as text grows
                        Else
                            '' Set it to specified width
                            cellStyle = cellStyle & String.Format(" width:{0}{1}", IIf(lt.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, cc.ConvertWidth(lt.Width), lt.Width), IIf(lt.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, "px", "%"))
                        End If
                    End If
                    ' Double quotes in the text are escaped as &quot; because the text sits inside
                    ' a quoted value attribute.
                    rowHtml = rowHtml & String.Format(vbTab & vbTab & "<td style=""{0}"" ><input id=""i{1}_{2}_{3}"" style=""{4}"" type=""Text"" value=""{5}""></td>" & vbCrLf, cellStyle, zoneName, row, col, cssTextStyle, uniqueText.Replace("""", "&quot;"))


                Else
                    ' Display branch: the same per-cell resolution as the edit branch, but the
                    ' text goes into a span rather than an input.
                    Dim cellStyle As String = ""
                    Dim alignh As LayoutTextProperties.HorizontalAlignments = IIf(cellProperty.UseDefaultAlignHoriz, TextProperties.AlignHoriz, cellProperty.AlignHoriz)
                    Dim alignv As LayoutTextProperties.VerticalAlignments = IIf(cellProperty.UseDefaultAlignVert, TextProperties.AlignVert, cellProperty.AlignVert)

                    Dim fs As String = IIf(cellProperty.UseDefaultFontStyle, TextProperties.FontStyle, cellProperty.FontStyle)
                    Dim fw As String = IIf(cellProperty.UseDefaultFontWeight, TextProperties.FontWeight, cellProperty.FontWeight)
                    Dim ff As String = IIf(cellProperty.UseDefaultFontFamily, TextProperties.FontFamily, cellProperty.FontFamily)
                    Dim fg As LayoutColor = IIf(cellProperty.UseDefaultForegroundColor, Me.ForegroundColor, cellProperty.ForegroundColor)

                    Dim font As New LayoutTextProperties(ff, fontSize, fw, fs, alignh, alignv)

                    If Not AutoTextHeight Then
                        fontSize = cc.ConvertHeight(IIf(cellProperty.UseDefaultFontSize, TextProperties.FontSize, cellProperty.FontSize))
                    End If

                    '' make a cellstyle if the cell is different from the default
                    If cellProperty.UseDefaultFontStyle AndAlso cellProperty.UseDefaultFontFamily AndAlso cellProperty.UseDefaultFontWeight AndAlso cellProperty.UseDefaultAlignVert AndAlso cellProperty.UseDefaultAlignHoriz Then
                    Else
                        cellStyle = Me.MakeTextStyle(font, fg.ToSystemColor, fontSize)
                    End If
                    If cellProperty.UseDefaultBackgroundColor Then
                    Else
                        cellStyle = cellStyle & String.Format(" background-color:{0};", cellProperty.BackgroundColor.ToHTMLHex)
                    End If

                    If cellProperty.UseDefaultTextPadding Then
                    Else
                        cellStyle = cellStyle & WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(cellProperty.TextPadding))
                    End If

                    '' Special hack to reduce differences between MP-500(1.4)
                    '' Set widths for first block only 
                    If row = 0 AndAlso Not AutoWidth AndAlso col < ColumnWidths.Count Then
                        Dim lt As LayoutTableColumnWidth = ColumnWidths(col)
                        If lt.AutoSize Then
                            '' let renderer resize it automatically as text grows
                        Else
                            '' Set it to specified width
                            cellStyle = cellStyle & String.Format(" width:{0}{1}", IIf(lt.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, cc.ConvertWidth(lt.Width), lt.Width), IIf(lt.WidthUnit = LayoutTableColumnWidth.WidthUnitTypes.pixels, "px", "%"))
                        End If
                    End If
                    ' The cell text is placed in the span unescaped.
                    rowHtml = rowHtml & String.Format(vbTab & vbTab & "<td style=""{0}"" ><span id=""{1}{2}_{3}"">{4}</span></td>" & vbCrLf, cellStyle, zoneName, row, col, cellText)
                End If
            Next
            rowHtml = rowHtml & vbTab & vbTab & "</tr>" & vbCrLf
        Next
        html = html.Replace("$TABLE_ROWS$", rowHtml)
        Return html
    End Function

    ''' <summary>
    ''' Returns a complete style attribute listing only the family, weight and style that differ
    ''' from defaultLtp, or an empty string when none differ.
    ''' </summary>
    Private Function MakeColumnTextStyle(ByVal Ltp As LayoutTextProperties, ByVal defaultLtp As LayoutTextProperties) As String
        Dim css As String = ""
        If Ltp.FontFamily <> defaultLtp.FontFamily Then css = css + " font-family:" + Ltp.FontFamily + ";"
        If Ltp.FontWeight <> defaultLtp.FontWeight Then css = css + " font-weight:" + Ltp.FontWeight + ";"
        If Ltp.FontStyle <> defaultLtp.FontStyle Then css = css + " font-style:" + Ltp.FontStyle + ";"

        If css.Length Then
            css = " style=""" + css + """"
        End If
        Return css
    End Function

    ''' <summary>
    ''' Builds all four parts for this target with no options mask and edit mode off.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        Dim wc As New MP500Website.WebsiteComponents
        wc.htmlText = GeneratedHTML(WebsiteCreator.WebSiteTypes.WEBSITE_MP500, 0, cc, outputFilePrefix, False)
        wc.styles = GeneratedStyles(WebsiteCreator.WebSiteTypes.WEBSITE_MP500, 0, cc, outputFilePrefix, False)
        wc.JSComponents = GetJSComponents(WebsiteCreator.WebSiteTypes.WEBSITE_MP500, 0, cc, outputFilePrefix, False)
        wc.AdditionalFiles = GetAdditionalFileList(WebsiteCreator.WebSiteTypes.WEBSITE_MP500, 0, cc, outputFilePrefix, False)
        Return wc
    End Function

    ''' <summary>
    ''' Decodes XML entity references in two passes: numeric &amp;#ddd; references first, then the
    ''' five named ones. A string without any &amp; is returned unchanged.
    ''' </summary>
    Public Shared Function ConvertXMLEntityReferences(ByVal instr As String) As String
        Dim cidx As Integer
        '' Remove xml encoded entities

        '' Get fast exit if string has no & character
        cidx = instr.IndexOf("&")
        If cidx = -1 Then Return instr

        '' new additions for COSR-14584. Handles escape characters passed as numbers
        '' Convert escape characters passed as decimal numbers ("&#ddd;") to character
        cidx = instr.IndexOf("&#")
        ' Each iteration takes the first remaining &#...; and replaces every identical occurrence.
        ' dlen counts the characters between & and ;, so at most "#" plus three digits is
        ' accepted. For "&#39;": cidx 0, eidx 4, dlen 3, decstr "39", character code 39. A longer
        ' run, a missing ; or non-digits ends the numeric pass and leaves the rest untouched.
        If cidx <> -1 Then
            Do
                Dim eidx As Integer = instr.IndexOf(";", cidx)
                If eidx = -1 Then Exit Do
                Dim dlen As Integer = eidx - cidx - 1
                If dlen > 4 Then Exit Do
                Dim stoconvert As String = instr.Substring(cidx, eidx - cidx + 1)
                Dim decstr As String = instr.Substring(cidx + 2, dlen - 1)
                Dim asciival As Integer = 0
                If Not Integer.TryParse(decstr, asciival) Then Exit Do
                instr = instr.Replace(stoconvert, ChrW(asciival))
                cidx = instr.IndexOf("&#")
            Loop While cidx >= 0
        End If

        cidx = instr.IndexOf("&")
        ' &amp; is replaced last, so an escaped reference such as "&amp;lt;" becomes the literal
        ' text "&lt;" rather than "<".
        If cidx <> -1 Then
            '' Supports &amp; or &lt; or &gt; or &quot; and numeric code like &#39;
            instr = instr.Replace("&lt;", "<")
            instr = instr.Replace("&gt;", ">")
            instr = instr.Replace("&quot;", """")
            instr = instr.Replace("&apos;", "'")
            instr = instr.Replace("&amp;", "&")
        End If
        Return instr
    End Function

    ''' <summary>
    ''' Returns a full inline CSS declaration list. Alignment enum names are used as is, and the
    ''' font size comes from the caller in pixels rather than from lp.FontSize.
    ''' </summary>
    Private Function MakeTextStyle(ByVal lp As LayoutTextProperties, ByVal textcolor As Color, ByVal fontSize As Integer) As String
        Dim style As String
        Dim htmlcolor As String = ColorUtils.ColorToHTMLHex(textcolor)

        style = String.Format("text-align:{0}; vertical-align:{1}; font-family:{2}; font-size:{3}px; font-weight:{4}; font-style:{5}; color:{6};", _
                              lp.AlignHoriz.ToString, lp.AlignVert.ToString, lp.FontFamily, fontSize, lp.FontWeight, lp.FontStyle, htmlcolor)
        Return style


    End Function

    ''' <summary>
    ''' Reports the background image as the only external file, under the name "BackgroundImage"
    ''' that SetExternalRef recognises; the list is empty when no image is set.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim r_list As New List(Of ExternalFileRef)
        Dim efr As ExternalFileRef
        If BackgroundImage.FileName.Length Then
            efr = New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            r_list.Add(efr)
        End If
        Return r_list
    End Function

    ''' <summary>
    ''' Any reference whose Name isn't "BackgroundImage" is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents

        Dim wc As New MP700Website.WebsiteComponents
        wc.htmlText = GeneratedHTML(WebsiteCreator.WebSiteTypes.WEBSITE_MP700, 0, cc, outputFilePrefix, False)
        wc.styles = GeneratedStyles(WebsiteCreator.WebSiteTypes.WEBSITE_MP700, 0, cc, outputFilePrefix, False)
        wc.JSComponents = GetJSComponents(WebsiteCreator.WebSiteTypes.WEBSITE_MP700, 0, cc, outputFilePrefix, False)
        wc.AdditionalFiles = GetAdditionalFileList(WebsiteCreator.WebSiteTypes.WEBSITE_MP700, 0, cc, outputFilePrefix, False)
        Return wc
    End Function

    ''' <summary>
    ''' Only the base adjustment applies; padding, border sizes and column widths are not changed
    ''' here.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)

    End Sub

    ''' <summary>
    ''' Passes every setting straight through. The four parts read fields without changing them, so
    ''' they can be produced in any order.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        Dim wc As New WebsiteComponents
        wc.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wc.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wc.JSComponents = GetJSComponents(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        wc.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return wc
    End Function

    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function

    '' Set the value of a propertye from its name
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        ' A Nothing value is treated as a read, so this cannot clear a property; unknown names are
        ' ignored.
        GetOrSetExtendedProperty(name, value)
    End Sub

    Public Overrides Function GetExtendedPropertyDescriptors() As List(Of LayoutZoneProperty)
        Return PropList
    End Function

    ''' <summary>
    ''' Builds a name-to-value map for every descriptor, leaving out any property whose current
    ''' value is Nothing.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValues() As Dictionary(Of String, Object)
        Dim r_dict As New Dictionary(Of String, Object)
        For Each lzp As LayoutZoneProperty In PropList
            '' check for possibly missing properties
            Dim lz As Object = GetExtendedPropertyValue(lzp.Name)
            If Not IsNothing(lz) Then
                r_dict.Add(lzp.Name, lz)
            End If
        Next
        Return r_dict
    End Function

    '' Must either set or get or you volate a principal of coding: code duplication
    '' This code is ugly because it would be nice to have a do-nothing operation
    '' in a case statement.
    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object

        Return GetOrSetExtendedProperty(name)
    End Function

    ''' <summary>
    ''' One switch for reading and writing by display name: a non-Nothing value writes the field,
    ''' and the current value is returned either way. A boxed 0 or False is still a value, so
    ''' numeric and boolean properties can be set to them. Unknown names return Nothing.
    ''' </summary>
    Private Function GetOrSetExtendedProperty(ByVal propertyName As String, Optional ByVal value As Object = Nothing) As Object
        Dim set_value As Boolean = False
        If Not IsNothing(value) Then set_value = True

        Dim retObj As Object = Nothing

        Select Case propertyName
            Case "Background Image"
                If set_value Then BackgroundImage = CType(value, LayoutImage)
                retObj = BackgroundImage
            Case "Row Count"
                ' Goes through NumberOfRows so TableText and TableCellProperties are resized
                ' together; Column Count does the same through NumberOfCols.
                If set_value Then NumberOfRows = CType(value, Integer)
                retObj = NumberOfRows
            Case "Column Count"
                If set_value Then NumberOfCols = CType(value, Integer)
                retObj = NumberOfCols
            Case "Table Padding"
                If set_value Then TablePadding = CType(value, LayoutPadding)
                retObj = TablePadding
            Case "Text Padding"
                If set_value Then TextPadding = CType(value, LayoutPadding)
                retObj = TextPadding
            Case "Font Family"
                If set_value Then TextProperties.FontFamily = CType(value, String)
                retObj = TextProperties.FontFamily
            Case "Font Size"
                If set_value Then TextProperties.FontSize = CType(value, Integer)
                retObj = TextProperties.FontSize
            Case "Font Style"
                If set_value Then TextProperties.FontStyle = CType(value, String)
                retObj = TextProperties.FontStyle
            Case "Font Weight"
                If set_value Then TextProperties.FontWeight = CType(value, String)
                retObj = TextProperties.FontWeight
            Case "Horizontal Alignment"
                If set_value Then TextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
                retObj = TextProperties.AlignHoriz
            Case "Vertical Alignment"
                If set_value Then TextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
                retObj = TextProperties.AlignVert
            Case "Background Color"
                If set_value Then BackgroundColor = CType(value, LayoutColor)
                retObj = BackgroundColor
            Case "Text Color"
                If set_value Then ForegroundColor = CType(value, LayoutColor)
                retObj = ForegroundColor
            Case "Opacity"
                If set_value Then Opacity = CType(value, Double)
                retObj = Opacity
            Case "Border Size"
                If set_value Then BorderSize = CType(value, Integer)
                retObj = BorderSize
            Case "Text Opacity"
                If set_value Then TextOpacity = CType(value, Double)
                retObj = TextOpacity
            Case "Ignore Text Opacity"
                If set_value Then IgnoreTextOpacity = CType(value, Boolean)
                retObj = IgnoreTextOpacity
            Case "Table Border Size"
                If set_value Then TableBorderSize = CType(value, Integer)
                retObj = TableBorderSize
            Case "Cell Borders"
                If set_value Then EnableCellBorders = CType(value, Boolean)
                retObj = EnableCellBorders
            Case "Table Text"
                If set_value Then TableText = CType(value, LayoutTableText)
                retObj = TableText
            Case "Table Cell Properties"
                ' NumberOfRows and NumberOfCols read from this object, so a new one brings its own
                ' grid size with it.
                If set_value Then TableCellProperties = CType(value, LayoutTableCellProperties)
                retObj = TableCellProperties
            Case "Auto Load Text"
                If set_value Then AutoLoad = CType(value, Boolean)
                retObj = AutoLoad
            Case "Auto Load Update Period"
                If set_value Then AutoLoadUpdateMinutes = CType(value, Integer)
                retObj = AutoLoadUpdateMinutes
            Case "Auto Load URL"
                If set_value Then AutoLoadURL = CType(value, String)
                retObj = AutoLoadURL
            Case "Auto Column Width"
                If set_value Then AutoWidth = CType(value, Boolean)
                retObj = AutoWidth
            Case "Column Widths"
                If set_value Then ColumnWidths = CType(value, List(Of LayoutTableColumnWidth))
                retObj = ColumnWidths
            Case "Border Radius"
                If set_value Then BorderRadius = CType(value, Integer)
                retObj = BorderRadius
            Case "Gradient First Color"
                If set_value Then GradientFirstColor = CType(value, LayoutColor)
                retObj = GradientFirstColor
            Case "Gradient Last Color"
                If set_value Then GradientLastColor = CType(value, LayoutColor)
                retObj = GradientLastColor
            Case "Gradient Enabled"
                If set_value Then GradientEnable = CType(value, Boolean)
                retObj = GradientEnable
            Case "Gradient Mode"
                If set_value Then GradientMode = CType(value, LayoutGradient.LayoutGradientMode)
                retObj = GradientMode
        End Select


        Return retObj
    End Function



    '' Transform instance data into CSS styles
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim sb As New System.Text.StringBuilder("")
        ' BorderSize on all four sides, converted below; p then holds the single converted value.
        Dim lp As New LayoutPadding(BorderSize)
        Dim lpr As LayoutPadding
        Dim p As Integer
        sb.AppendLine()

        If Not IgnoreTextOpacity Then
            sb.AppendLine(String.Format("div#{0}1", WebsiteUtil.WebSafeName(Name)))
        Else
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        End If
        sb.AppendLine("{")

        If BackgroundImage.FileName.Length <> 0 Then
            Dim bgimagefile As String = outputFilePrefix & Path.GetFileName(BackgroundImage.FileName)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(bgimagefile, BackgroundColor, New LayoutPadding(0)))
        Else
            If GradientEnable Then
                Dim lg As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
                sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(lg))
            Else
                '' just background color
                sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
            End If
        End If
        sb.AppendLine(" padding: 0px;") ' padding goes in table style
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        sb.AppendLine(" position: absolute;")
        sb.AppendLine(" display: table;")
        lpr = cc.ConvertPadding(lp)
        p = lpr.All
        ' With no border, the div uses the full converted size. With a border, MP700 and HTML
        ' preview keep the full size, while other targets subtract both sides; a converted width
        ' of 200 with a 5 px border gives 190 there.
        If p = 0 Then
            '' Width and Height will include the border width
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
            sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        Else
            Select Case websiteType
                Case WebsiteCreator.WebSiteTypes.WEBSITE_MP700, WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW
                    '' Already been converted
                    sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
                    sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
                Case Else
                    sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width) - (lpr.Left + lpr.Right)))
                    sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height) - (lpr.Top + lpr.Bottom)))

            End Select
        End If
        ' When All gives -1 each side is written separately; the border colour is BackgroundColor,
        ' so the border reads as part of the background.
        If p = -1 Then
            '' separate padding into left, right, ...
            sb.AppendLine(String.Format(" border-left: {0}px solid {1};", lpr.Left, BackgroundColor.ToHTMLHex))
            sb.AppendLine(String.Format(" border-right: {0}px solid {1};", lpr.Right, BackgroundColor.ToHTMLHex))
            sb.AppendLine(String.Format(" border-top: {0}px solid {1};", lpr.Top, BackgroundColor.ToHTMLHex))
            sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", lpr.Bottom, BackgroundColor.ToHTMLHex))

        Else
            sb.AppendLine(String.Format(" border: {0}px solid {1};", p, BackgroundColor.ToHTMLHex))
        End If

        If BorderRadius <> 0 Then
            sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        End If

        If Opacity < 1.0 Then
            ' InvariantCulture keeps a dot as the decimal separator, giving 0.5 rather than 0,5
            ' under cultures that use commas.
            sb.AppendLine(String.Format(" opacity: {0};", Opacity.ToString(Globalization.CultureInfo.InvariantCulture)))
        End If
        sb.AppendLine("}") '' end of background div stylesheet
        sb.AppendLine()

        '' If you change the text opacity setting the background is not affected
        If Not Me.IgnoreTextOpacity Then


            ' The inner div is inset by BorderSize on every side, so Width 200 with BorderSize 5
            ' gives 190 before conversion. Only this div carries TextOpacity.
            sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
            sb.AppendLine("{")
            sb.AppendLine(" padding: 0px;") ' padding goes in table style
            sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width - (2 * BorderSize))))
            sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height - (2 * BorderSize))))
            sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY + BorderSize)))
            sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX + BorderSize)))
            sb.AppendLine(String.Format(" position: absolute;"))
            sb.AppendLine(String.Format(" display: table;"))
            If Me.TextOpacity < 1.0 Then
                sb.AppendLine(String.Format(" opacity: {0};", TextOpacity.ToString(Globalization.CultureInfo.InvariantCulture)))
            End If
            sb.AppendLine("}") '' end of text block stylesheet
            sb.AppendLine()
        End If

        sb.AppendLine()
        ' The table fills the full zone size, and its font-size uses the same two-thirds-of-a-row
        ' formula as GeneratedHTML's default fontSize, so auto-sized cells match.
        sb.AppendLine(String.Format("table#{0}t", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" border: {0}px solid {1};", TableBorderSize, ForegroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))
        ' For the MP500 target, the family name is passed through MP500Website.ConvertFontFamily.
        If websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_MP500 Then
            sb.AppendLine(String.Format(" font-family: {0};", MP500Website.ConvertFontFamily(TextProperties.FontFamily)))

        Else
            sb.AppendLine(String.Format(" font-family: {0};", TextProperties.FontFamily))
        End If
        sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(Height / NumberOfRows * 2 / 3)))
        sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
        sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
        '' this is necessary to render columns with fixed widths
        sb.AppendLine(String.Format(" table-layout: {0};", "fixed"))
        sb.AppendLine("}")
        sb.AppendLine()

        sb.AppendLine()
        ' Default td rules: no wrapping, TextPadding, and alignment from TextProperties; cells
        ' with overrides get inline styles from GeneratedHTML on top of these.
        sb.AppendLine(String.Format("table#{0}t td", WebsiteUtil.WebSafeName(Name)))
        sb.AppendLine("{")
        sb.AppendLine(" white-space:nowrap;")
        sb.AppendLine(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
        sb.AppendLine(String.Format(" vertical-align: {0};", TextProperties.AlignVert.ToString))
        sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))
        sb.AppendLine(" margin:0;")
        sb.AppendLine(" line-height: 1;")  '' fix for COSR-13810
        sb.AppendLine("}")
        sb.AppendLine()

        If EditMode Then
            sb.AppendLine(String.Format("table#{0}t input", WebsiteUtil.WebSafeName(Name)))
            sb.AppendLine()
            sb.AppendLine("{")
            sb.AppendLine(" display: table-cell;")
            sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))
            If websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_MP500 Then
                sb.AppendLine(String.Format(" font-family: {0};", MP500Website.ConvertFontFamily(TextProperties.FontFamily)))
            Else
                sb.AppendLine(String.Format(" font-family: {0};", TextProperties.FontFamily))
            End If
            ' Input height is one converted row less 2 px; a converted height of 240 with 8 rows
            ' gives h 28 and a font size of about 18.7 px.
            Dim h As Integer = cc.ConvertHeight(Height) / NumberOfRows - 2
            sb.AppendLine(String.Format(" font-size: {0}px;", h * 2 / 3))
            sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
            sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
            sb.AppendLine(String.Format(" width: {0};", "100%"))
            sb.AppendLine(String.Format(" height: {0}px;", h))
            sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
            sb.AppendLine(String.Format(" background: {0};", "transparent"))
            sb.AppendLine(String.Format(" border-style: {0};", "none"))
            sb.AppendLine(String.Format(" border: 1px solid {0};", ForegroundColor.ToHTMLHex))
            sb.AppendLine(" padding:0;")
            sb.AppendLine(" margin:0;")
            sb.AppendLine("}")
            sb.AppendLine()
        End If


        Return sb.ToString()
    End Function

    '' Helper functon to create the text-input tag name from zonename and iterators
    Public Shared Function GetInputTagName(ByVal NameOfZone As String, ByVal rowIndex As Integer, ByVal colIndex As Integer) As String
        ' Reproduces the edit-mode input id written by GeneratedHTML, passing the name through
        ' WebSafeName the same way; row 2, column 3 gives i<name>_2_3.
        Dim webname As String = WebsiteUtil.WebSafeName(NameOfZone)
        Return String.Format("i{0}_{1}_{2}", webname, rowIndex, colIndex)
    End Function

End Class
