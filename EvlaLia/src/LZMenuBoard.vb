' Defines a layout zone that shows a menu as a table of up to four columns, with an optional
' header band and footer band. AddToGraphicsPanel draws an editor preview from the comma-delimited
' MenuData rows. Every website entry point combines the same three builders: GeneratedHTML,
' GetJSComponents and GetAdditionalFileList. The HTML holds empty spans whose ids (zone name, row
' index, column suffix) the generated script fills from an XML menu at run time. The output file
' names chosen by GetAdditionalFileList must match those written into the HTML and the script.
Imports System.Drawing
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The website interfaces share one set of private builders, so HTML, script and file output stay
''' consistent whichever interface is called.
''' </summary>
Public Class LZMenuBoard
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator

    ''' <summary>
    ''' Includes the top list row: the preview and the HTML draw one top row plus NumberOfRows - 1
    ''' further rows, and the script template also receives this value as its row count.
    ''' </summary>
    Public NumberOfRows As Integer = 10
    ''' <summary>
    ''' Only 1 to 4 have configured columns, since there are four ListColNProperties fields and the
    ''' HTML and script builders emit at most the id suffixes '', a, b and c.
    ''' </summary>
    Public NumberOfCols As Integer = 1
    Public PageCount As Integer = 1 ' not currently used, zone always appears as single page.
    ''' <summary>
    ''' Delay in milliseconds for the one-shot script timer, and also the tick length that
    ''' GetJSComponents uses to turn MenuUpdateMinutes into a count of ticks.
    ''' </summary>
    Public TimerMS As Integer = 3000

    '+++ Property: HeaderTextProperties
    Public HeaderTextProperties As LayoutTextProperties = _
           New LayoutTextProperties("sans-serif", _
                                    20, _
                                    "normal", _
                                    "normal", _
                                    LayoutTextProperties.HorizontalAlignments.center, _
                                    LayoutTextProperties.VerticalAlignments.middle)
    '--- Property: HeaderTextProperties

    Public HeaderEnable As Boolean = True

    '+++ Property: HeaderTextPadding
    Public HeaderTextPadding As LayoutPadding = New LayoutPadding(0)
    '--- Property: HeaderTextPadding

    '+++ Property: HeaderBackgroundImage
    Public HeaderBackgroundImage As LayoutImage = New LayoutImage()
    '--- Property: HeaderBackgroundImage

    '+++ Property: HeaderBackgroundImagePadding
    Public HeaderBackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    '--- Property: HeaderBackgroundImagePadding

    Public HeaderHeightPercent As Integer = 0

    ''' <summary>
    ''' The header band appears only when HeaderEnable is set and HeaderHeightPercent is above zero.
    ''' With the zero default there is no band in the preview, and the HTML gets a header height of
    ''' 0.
    ''' </summary>
    Public HeaderText As String = ""

    '+++ Property: FooterTextProperties
    Public FooterTextProperties As LayoutTextProperties = _
           New LayoutTextProperties("sans-serif", _
                                    20, _
                                    "normal", _
                                    "normal", _
                                    LayoutTextProperties.HorizontalAlignments.center, _
                                    LayoutTextProperties.VerticalAlignments.middle)
    '--- Property: FooterTextProperties

    Public FooterEnable As Boolean = True

    '+++ Property: FooterTextPadding
    Public FooterTextPadding As LayoutPadding = New LayoutPadding(0)
    '--- Property: FooterTextPadding

    '+++ Property: FooterBackgroundImage
    Public FooterBackgroundImage As LayoutImage = New LayoutImage()
    '--- Property: FooterBackgroundImage

    '+++ Property: FooterBackgroundImagePadding
    Public FooterBackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    '--- Property: FooterBackgroundImagePadding

    Public FooterHeightPercent As Integer = 0

    ''' <summary>
    ''' The footer band is anchored to the bottom of the zone in both the preview and the HTML, and
    ''' follows the same enable and percentage rules as the header.
    ''' </summary>
    Public FooterText As String = ""

    ''' <summary>
    ''' Reload interval for the menu in the script. For example, 10 minutes at the default 3000 ms
    ''' tick gives 600 / 3 = 200 ticks.
    ''' </summary>
    Public MenuUpdateMinutes As Integer = 10

    '+++ Property: ListTextProperties
    Public ListTextProperties As LayoutTextProperties

    ''' <summary>
    ''' Band colours fill the header and footer in the preview and in the HTML. When a background
    ''' image is padded, the band colour also shows around the image.
    ''' </summary>
    Public HeaderBackgroundColor As LayoutColor = New LayoutColor(Color.White)
    Public HeaderForegroundColor As LayoutColor = New LayoutColor(Color.Black)
    Public FooterBackgroundColor As LayoutColor = New LayoutColor(Color.White)
    Public FooterForegroundColor As LayoutColor = New LayoutColor(Color.Black)


    ''' <summary>
    ''' The top row takes ListRowColor1 in both coloured modes. In alternate_colors the rows below
    ''' it run Color2, Color1, Color2 and so on, in the preview and in the HTML alike.
    ''' </summary>
    Enum ListRowColorModes
        none                ' list rows use zone backgroundColor
        top_row_only        ' -- list background color only on first row
        alternate_colors    ' list rows alternate between ListRowColor1 and ListRowColor2
    End Enum


    ''' <summary>
    ''' Empty means an XML file built from MenuData. A value starting with http is fetched by the
    ''' script as given. Anything else is a local file that is copied into the output under its bare
    ''' file name.
    ''' </summary>
    Public MenuURL As String = ""
    ''' <summary>
    ''' One comma-delimited string per row, with columns in order; entry 0 fills the top row. Every
    ''' comma splits, so a single cell value cannot contain a comma.
    ''' </summary>
    Public MenuData As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Settings for columns 1 to 4 in order; only the first NumberOfCols of them are read.
    ''' </summary>
    Public ListCol1Properties As ColumnTextProperties = New ColumnTextProperties()
    Public ListCol2Properties As ColumnTextProperties = New ColumnTextProperties()
    Public ListCol3Properties As ColumnTextProperties = New ColumnTextProperties()
    Public ListCol4Properties As ColumnTextProperties = New ColumnTextProperties()

    '+++ Property: MenuPadding
    Public MenuPadding As LayoutPadding = New LayoutPadding(0)
    '--- Property: MenuPadding

    '+++ Property: ListBackgroundImage
    Public ListBackgroundImage As LayoutImage = New LayoutImage()
    '--- Property: ListBackgroundImage


    '+++ Property: ListBackgroundImagePadding
    Public ListBackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    '--- Property: ListBackgroundImagePadding


    Public ListRowColor1 As LayoutColor = New LayoutColor(Color.White)
    Public ListRowColor2 As LayoutColor = New LayoutColor(Color.Blue)
    Public ListRowColorMode As ListRowColorModes = ListRowColorModes.none


    Sub New()

    End Sub


    ''' <summary>
    ''' Builds the editor preview: a zone panel, then header and footer bands with an optional image
    ''' and text, then an optional list image, then one text block per cell. Zone units are
    ''' converted to panel units once through cc, and all later arithmetic stays in panel units.
    ''' Cell text comes from MenuData, or placeholder text when only MenuURL is set.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)

        Dim lz_x, lz_y, lz_height, lz_width As Integer
        lz_x = cc.ConvertX(LeftX)
        lz_y = cc.ConvertY(TopY)
        lz_height = cc.ConvertHeight(Height)
        lz_width = cc.ConvertWidth(Width)

        ' Fills the whole zone with its background colour before the bands and cells are added.
        gp.AddBlankPanel(lz_x, lz_y, lz_width, lz_height, BackgroundColor.ToSystemColor)

        Dim hdr_height As Integer = 0
        If HeaderEnable Then
            ' The header height is a percentage of the converted zone height; for example, 600 px
            ' at 10 % gives 60. CInt rounds to nearest, and exact halves go to the even value.
            hdr_height = CInt(lz_height * HeaderHeightPercent / 100)
        End If

        Dim foot_height As Integer = 0
        Dim foot_top As Integer = 0
        If FooterEnable Then
            foot_height = CInt(lz_height * FooterHeightPercent / 100)
            ' The footer is measured up from the zone bottom: 600 at 5 % gives a band 30 high
            ' starting at offset 570.
            foot_top = lz_height - foot_height
        End If

        If hdr_height > 0 Then
            gp.AddBlankPanel(lz_x, lz_y, lz_width, hdr_height, Me.HeaderBackgroundColor.ToSystemColor)

            ' An empty FileName means no image. Otherwise the image is inset inside the band by
            ' the converted padding on every side.
            If HeaderBackgroundImage.FileName.Length <> 0 Then
                Dim newpad As LayoutPadding = HeaderBackgroundImagePadding.ConvertCoordinates(cc)
                gp.AddImagePanel(lz_x + newpad.Left, lz_y + newpad.Top, lz_width - (newpad.Left + newpad.Right), hdr_height - (newpad.Top + newpad.Bottom), _
                            Me.HeaderBackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, _
                            LayoutGraphicsPanel.imageAlign.center, Me.HeaderBackgroundColor.ToSystemColor)
            End If

            Dim hdr_tp As LayoutTextProperties
            hdr_tp = HeaderTextProperties.ConvertCoordinates(cc)
            ' The text block is transparent, so the band colour or image underneath shows through
            ' behind the header text.
            gp.AddTextBlock(lz_x, lz_y, lz_width, hdr_height, HeaderForegroundColor, LayoutColor.TransparentColor, _
                            HeaderText, hdr_tp, HeaderTextPadding.ConvertCoordinates(cc), True)
        End If

        If foot_height > 0 Then
            gp.AddBlankPanel(lz_x, lz_y + foot_top, lz_width, foot_height, _
                FooterBackgroundColor.ToSystemColor())

            If FooterBackgroundImage.FileName.Length <> 0 Then
                Dim newpad As LayoutPadding = FooterBackgroundImagePadding.ConvertCoordinates(cc)
                gp.AddImagePanel(lz_x + newpad.Left, lz_y + newpad.Top + foot_top, lz_width - (newpad.Left + newpad.Right), foot_height - (newpad.Top + newpad.Bottom), _
                            Me.FooterBackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, _
                            LayoutGraphicsPanel.imageAlign.center, Me.FooterBackgroundColor.ToSystemColor)
            End If

            Dim foot_tp As LayoutTextProperties
            foot_tp = FooterTextProperties.ConvertCoordinates(cc)
            gp.AddTextBlock(lz_x, lz_y + foot_top, lz_width, foot_height, FooterForegroundColor, LayoutColor.TransparentColor, _
                            FooterText, foot_tp, FooterTextPadding.ConvertCoordinates(cc), True)
        End If

        ' then add the list

        Dim data_x, data_y, data_height, data_width As Integer
        data_x = lz_x
        ' The list fills what the header and footer leave. With 600, 60 and 30, it starts 60 down
        ' and is 510 high.
        data_y = lz_y + hdr_height
        data_height = lz_height - (hdr_height + foot_height)
        data_width = lz_width


        ' calculate col widths
        Dim col_1_width, col_2_width, col_3_width, col_4_width, col_5_width As Integer
        ' Each width is its column's percentage of the list width; for example, 30 % of 400 gives
        ' 120.
        col_1_width = CInt(data_width * ListCol1Properties.WidthPercent / 100)
        col_2_width = CInt(data_width * ListCol2Properties.WidthPercent / 100)
        col_3_width = CInt(data_width * ListCol3Properties.WidthPercent / 100)
        col_4_width = CInt(data_width * ListCol4Properties.WidthPercent / 100)
        col_5_width = data_width - (col_1_width + col_2_width + col_3_width + col_4_width)

        ' calculate row height
        Dim element_height As Integer
        ' The list area is divided evenly among the rows. 510 over 10 rows gives 51, while 305
        ' over 10 gives 30.5, which CInt rounds to 30, so the rows cover 300 of the 305 pixels.
        element_height = CInt(data_height / Me.NumberOfRows)
        Dim row_residual As Integer = data_height - (element_height * Me.NumberOfRows)
        Dim char_height As Integer = 0
        char_height = CInt(element_height - (element_height * 40 / 100))

        ' make a background image definition for alternating row colors
        If Me.ListBackgroundImage.FileName.Length <> 0 Then
            ' add image to bg
            Dim newpad As LayoutPadding = Me.ListBackgroundImagePadding.ConvertCoordinates(cc)
            ' The list image spans the whole list area minus its padding, and the zone background
            ' colour fills any margin.
            gp.AddImagePanel(data_x + newpad.Left, data_y + newpad.Top, data_width - (newpad.Left + newpad.Right), data_height - (newpad.Top + newpad.Bottom), _
                        Me.ListBackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, _
                        LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor)
        End If


        ' interestingly, with the image background, a transparent text box over this background (only)
        ' gets the background bleed though.

        ' fill in labels with empty text to make the boxes
        ' start with the first line in ListRowColor1, so it'll look consistent if a 'missing data' case occurs on the readable page.
        Dim row_bgcolor As LayoutColor
        row_bgcolor = Me.BackgroundColor
        ' Over a list image the top row is transparent. Otherwise it takes ListRowColor1 in both
        ' coloured modes, and the zone background in none.
        If Me.ListBackgroundImage.FileName.Length <> 0 Then
            row_bgcolor = New LayoutColor(Color.Transparent)
        ElseIf ListRowColorMode = ListRowColorModes.alternate_colors OrElse _
               ListRowColorMode = ListRowColorModes.top_row_only Then
            row_bgcolor = ListRowColor1
        End If

        Dim col_left As Integer = 0

        ' The first pass draws the top row with each column's Row1TextProperties, placing cells
        ' from left to right by accumulating col_left.
        For col As Integer = 0 To Me.NumberOfCols - 1
            Dim colLtp As New LayoutTextProperties
            Dim colWidth As Integer = 0
            ' Only indices 0 to 3 map to a column; any other index keeps width 0 and a fresh
            ' LayoutTextProperties.
            Select Case col
                Case 0
                    colLtp = Me.ListCol1Properties.Row1TextProperties.ConvertCoordinates(cc)
                    colWidth = col_1_width
                Case 1
                    colLtp = Me.ListCol2Properties.Row1TextProperties.ConvertCoordinates(cc)
                    colWidth = col_2_width
                Case 2
                    colLtp = Me.ListCol3Properties.Row1TextProperties.ConvertCoordinates(cc)
                    colWidth = col_3_width
                Case 3
                    colLtp = Me.ListCol4Properties.Row1TextProperties.ConvertCoordinates(cc)
                    colWidth = col_4_width
            End Select

            ' last column gets adjusted width 
            If (col = Me.NumberOfCols - 1) Then
                ' clip this column to fit if needed
                Dim right_edge As Integer = col_left + colWidth
                If right_edge > data_width Then
                    colWidth -= (right_edge - data_width)
                    If colWidth < 0 Then colWidth = 0
                ElseIf right_edge < data_width Then
                    colWidth += data_width - right_edge
                End If
            End If

            Dim str As String = ""
            ' The text is the col-th comma field of MenuData(0), with character references
            ' resolved. A missing field leaves the cell blank. With no MenuData but a MenuURL, a
            ' placeholder such as "row 1 data 2" is shown.
            If Me.MenuData.Count > 0 Then
                Dim rowface() As String
                rowface = MenuData(0).Split(",")
                If rowface.Length > col Then
                    str = ConvertXMLEntityReferences(rowface(col))
                End If
            ElseIf Me.MenuURL.Length > 0 Then
                str = "row 1 data " & col + 1
            End If

            System.Console.WriteLine("newLeftX: {0}, newWidth: {1}", data_x + col_left, colWidth)
            gp.AddTextBlock(data_x + col_left, data_y, colWidth, element_height, _
                      ForegroundColor, row_bgcolor, _
                      str, colLtp, _
                      New LayoutPadding(0), True)

            col_left += colWidth
        Next

        ' The second pass draws the remaining NumberOfRows - 1 rows. Loop index row draws
        ' on-screen row row + 1 and reads MenuData(row + 1).
        For row As Integer = 0 To Me.NumberOfRows - 2
            Dim bgcolor As LayoutColor
            bgcolor = Me.BackgroundColor
            If Me.ListBackgroundImage.FileName.Length <> 0 Then
                bgcolor = New LayoutColor(Color.Transparent)
            ElseIf ListRowColorMode = ListRowColorModes.alternate_colors Then
                ' The first of these rows (row 0) gets ListRowColor2, so together with the top row
                ' the list reads Color1, Color2, Color1 and so on. In top_row_only these rows keep
                ' the zone background.
                If row Mod 2 = 0 Then
                    bgcolor = Me.ListRowColor2
                Else
                    bgcolor = Me.ListRowColor1
                End If
            End If
            ' The column offset restarts at the left edge for each row.
            col_left = 0
            For col As Integer = 0 To Me.NumberOfCols - 1
                Dim colLtp As New LayoutTextProperties
                Dim colWidth As Integer = 0
                Select Case col
                    Case 0
                        colLtp = Me.ListCol1Properties.OtherRowsTextProperties.ConvertCoordinates(cc)
                        colWidth = col_1_width
                    Case 1
                        colLtp = Me.ListCol2Properties.OtherRowsTextProperties.ConvertCoordinates(cc)
                        colWidth = col_2_width
                    Case 2
                        colLtp = Me.ListCol3Properties.OtherRowsTextProperties.ConvertCoordinates(cc)
                        colWidth = col_3_width
                    Case 3
                        colLtp = Me.ListCol4Properties.OtherRowsTextProperties.ConvertCoordinates(cc)
                        colWidth = col_4_width
                End Select

                Dim str As String = ""
                ' Rows past the end of MenuData stay blank unless MenuURL is set. In that case
                ' they show "data N", where N is the 1-based column number.
                If Me.MenuData.Count > row + 1 Then
                    Dim rowface() As String
                    rowface = MenuData(row + 1).Split(",")
                    If rowface.Length > col Then
                        str = ConvertXMLEntityReferences(rowface(col))
                    End If
                ElseIf Me.MenuURL.Length > 0 Then
                    str = "data " & col + 1
                End If

                ' Rows are positioned from the list top. With a header of 60 and rows 51 high, row
                ' index 2 lands at lz_y + 60 + 153.
                gp.AddTextBlock(lz_x + col_left, lz_y + hdr_height + (element_height * (row + 1)), colWidth, element_height, _
                              ForegroundColor, bgcolor, _
                              str, colLtp, _
                              New LayoutPadding(0), True)

                col_left += colWidth
            Next

        Next

    End Sub


    ''' <summary>
    ''' Lists the extra files the website needs: resized header, footer and list images, and the
    ''' menu XML when it is built locally. Sizes are worked out in zone units and converted through
    ''' cc at the end. Each file is written as outputFilePrefix plus its bare name, which are the
    ''' same names that GeneratedHTML and GetJSComponents refer to.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)

        Dim files As List(Of WebFile) = New List(Of WebFile)

        Dim imgwidth, imgheight As Integer
        imgwidth = 0
        imgheight = 0

        Dim HeaderHeight, FooterHeight, ListHeight As Integer
        HeaderHeight = 0
        FooterHeight = 0
        ListHeight = 0

        If HeaderEnable Then
            ' This is the same percentage split as in the preview, but applied to the unconverted
            ' Height.
            HeaderHeight = CInt(Me.Height * HeaderHeightPercent / 100)
        End If

        If FooterEnable Then
            FooterHeight = CInt(Me.Height * FooterHeightPercent / 100)
        End If

        ListHeight = Me.Height - (HeaderHeight + FooterHeight)

        Dim wf As WebFile

        ' A header image is exported only when the header band actually has height.
        If Me.HeaderBackgroundImage.FileName.Length <> 0 AndAlso HeaderHeight <> 0 Then

            ' With padding, the image is the band size less the padding on each axis; for example,
            ' a band 60 high with 5 top and 5 bottom gives an image 50 high before conversion.
            If Not HeaderBackgroundImagePadding.All = 0 Then
                imgheight = cc.ConvertHeight(HeaderHeight - (HeaderBackgroundImagePadding.Top + HeaderBackgroundImagePadding.Bottom))
                imgwidth = cc.ConvertWidth(Me.Width - (HeaderBackgroundImagePadding.Left + HeaderBackgroundImagePadding.Right))
            Else
                imgheight = cc.ConvertHeight(HeaderHeight)
                imgwidth = cc.ConvertWidth(Me.Width)
            End If

            ' The output name is the prefix plus only the source file name, which is the same
            ' string GeneratedHTML puts into the background-image url.
            Dim disk_filename As String = outputFilePrefix & IO.Path.GetFileName(Me.HeaderBackgroundImage.FileName)

            wf = WebFile.CreateResizableImageWebFile(Me.HeaderBackgroundImage.FileName, disk_filename, _
                                                imgheight, imgwidth)
            files.Add(wf)
        End If

        ' footer background image
        If Me.FooterBackgroundImage.FileName.Length <> 0 AndAlso FooterHeight <> 0 Then

            If Not FooterBackgroundImagePadding.All = 0 Then
                imgheight = cc.ConvertHeight(FooterHeight - (FooterBackgroundImagePadding.Top + FooterBackgroundImagePadding.Bottom))
                imgwidth = cc.ConvertWidth(Me.Width - (FooterBackgroundImagePadding.Left + FooterBackgroundImagePadding.Right))
            Else
                imgheight = cc.ConvertHeight(FooterHeight)
                imgwidth = cc.ConvertWidth(Me.Width)
            End If

            Dim disk_filename As String = outputFilePrefix & IO.Path.GetFileName(Me.FooterBackgroundImage.FileName)

            wf = WebFile.CreateResizableImageWebFile(Me.FooterBackgroundImage.FileName, disk_filename, _
                                                imgheight, imgwidth)
            files.Add(wf)
        End If

        ' do another XML file
        If Me.MenuURL.Length = 0 Then
            ' make XML file, put in List<WebFile>
            Dim xmlstr As String = Me.ConvertMenuDataToXML(Me.MenuData)
            Dim xml_filename As String = outputFilePrefix & WebsiteUtil.WebSafeName(Me.Name) & ".xml"

            Dim xwf As WebFile = WebFile.CreateStringDataWebFile(xml_filename, xmlstr)
            files.Add(xwf)

        ElseIf Not Me.MenuURL.StartsWith("http") Then
            ' A local file is copied under the name the script is given in GetJSComponents.
            files.Add(WebFile.CreateWebFile(Me.MenuURL, outputFilePrefix & IO.Path.GetFileName(Me.MenuURL)))
        End If

        ' The list image is exported whenever it is set, sized to the list area between the header
        ' and the footer.
        If Me.ListBackgroundImage.FileName.Length <> 0 Then

            If Not ListBackgroundImagePadding.All = 0 Then
                imgheight = cc.ConvertHeight(ListHeight - (ListBackgroundImagePadding.Top + ListBackgroundImagePadding.Bottom))
                imgwidth = cc.ConvertWidth(Me.Width - (ListBackgroundImagePadding.Left + ListBackgroundImagePadding.Right))
            Else
                imgheight = cc.ConvertHeight(ListHeight)
                imgwidth = cc.ConvertWidth(Me.Width)
            End If

            Dim disk_filename As String = outputFilePrefix & IO.Path.GetFileName(Me.ListBackgroundImage.FileName)

            wf = WebFile.CreateResizableImageWebFile(Me.ListBackgroundImage.FileName, disk_filename, _
                                                imgheight, imgwidth)
            files.Add(wf)
        End If

        Return files
    End Function


    ''' <summary>
    ''' Assembles the client-side pieces: an XML request chain, a one-shot timer that calls getData_
    ''' plus the zone name after TimerMS, shared state variables named after the zone, and the
    ''' function code from the menu_board_js1.txt template with its placeholders filled. The zone's
    ''' web-safe name is the prefix of every variable, function and element id.
    ''' </summary>
    Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)

        Dim jsclist As New List(Of JSComponent)

        Dim js_codestring1, indiv_item_setcode As String

        ' This name must equal the one GeneratedHTML uses for span ids, because the script
        ' addresses each span as name plus row index plus column suffix.
        Dim wpc_name As String = WebsiteUtil.WebSafeName(Name)
        Dim num_cols, short_reset, feed_reset As Integer
        Dim code_indentstr As String
        Dim menu_url As String

        '---- JSComponent object
        Dim xhrChain As New JSCXMLRequestChain
        jsclist.Add(xhrChain)

        Dim timer1 As New JSCTimer
        timer1.HandlerName = "getData_" & wpc_name
        timer1.TimerMS = TimerMS
        timer1.OneTime = True
        jsclist.Add(timer1)

        Dim shared_vars As New JSCSharedVars
        ' The initial values are written as script literals, so "0" and "null" become a number and
        ' a null, not strings.
        shared_vars.AddVar(wpc_name & "_counter", "0")
        shared_vars.AddVar(wpc_name & "_retries", "3")
        shared_vars.AddVar(wpc_name & "_currentItem", "0")
        shared_vars.AddVar(wpc_name & "_xmlResponseDoc", "null")
        shared_vars.AddVar(wpc_name & "_pages", "null")
        jsclist.Add(shared_vars)

        '---- JSComponent object
        Dim functions As New JSCFunctions

        Dim xml_filename As String

        js_codestring1 = EmbeddedResource.GetFile("menu_board_js1.txt", "")

        menu_url = Me.MenuURL
        ' Resolves the URL the script loads. An empty MenuURL gives the generated XML name, an
        ' http address is kept as given, and a local path becomes the prefix plus its file name,
        ' matching the copy made by GetAdditionalFileList.
        If menu_url.Length = 0 Then
            xml_filename = outputFilePrefix & wpc_name & ".xml"
            menu_url = xml_filename
        Else
            If menu_url.StartsWith("http") Then
                ' URL
            Else
                ' fixed-location file or internally created XML file
                xml_filename = outputFilePrefix & IO.Path.GetFileName(menu_url)
                menu_url = xml_filename
            End If
        End If


        js_codestring1 = js_codestring1.Replace("$WPC_NAME$", wpc_name)
        js_codestring1 = js_codestring1.Replace("$MENU_URL$", menu_url)
        js_codestring1 = js_codestring1.Replace("$ROW_COUNT$", Me.NumberOfRows)

        num_cols = Me.NumberOfCols

        indiv_item_setcode = ""
        code_indentstr = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab

        ' Builds one statement per configured column that fills that column's cell with a
        ' non-breaking space, reading the row index from a script variable named a. Continuation
        ' lines get six tabs of indentation.
        indiv_item_setcode = "document.getElementById('$WPC_NAME$'+(a)).innerHTML = ""&nbsp;""" & vbCrLf
        If num_cols > 1 Then
            indiv_item_setcode += code_indentstr & "document.getElementById('$WPC_NAME$'+(a)+'a').innerHTML = ""&nbsp;""" & vbCrLf
            If num_cols > 2 Then
                indiv_item_setcode += code_indentstr & "document.getElementById('$WPC_NAME$'+(a)+'b').innerHTML = ""&nbsp;""" & vbCrLf
                If num_cols > 3 Then
                    indiv_item_setcode += code_indentstr & "document.getElementById('$WPC_NAME$'+(a)+'c').innerHTML = ""&nbsp;""" & vbCrLf
                End If
            End If
        End If

        indiv_item_setcode = indiv_item_setcode.Replace("$WPC_NAME$", wpc_name)
        js_codestring1 = js_codestring1.Replace("$JS_SET_DEFAULT_TABLE_ITEMS$", indiv_item_setcode)


        ' The fill statements read the row's XML node x[a] and use child indices 1, 3, 5 and 7 for
        ' col1 to col4, which assumes each element child is preceded by a text node. A missing
        ' node or missing text falls back to an empty string.
        indiv_item_setcode = "document.getElementById('$WPC_NAME$'+(a)).textContent = decodeText_$WPC_NAME$((x[a].childNodes[1] || {}).textContent || '');" & vbCrLf
        If num_cols > 1 Then
            indiv_item_setcode += code_indentstr & "document.getElementById('$WPC_NAME$'+(a)+'a').textContent = decodeText_$WPC_NAME$((x[a].childNodes[3] || {}).textContent || '');" & vbCrLf
            If num_cols > 2 Then
                indiv_item_setcode += code_indentstr & "document.getElementById('$WPC_NAME$'+(a)+'b').textContent = decodeText_$WPC_NAME$((x[a].childNodes[5] || {}).textContent || '');" & vbCrLf
                If num_cols > 3 Then
                    indiv_item_setcode += code_indentstr & "document.getElementById('$WPC_NAME$'+(a)+'c').textContent = decodeText_$WPC_NAME$((x[a].childNodes[7] || {}).textContent || '');" & vbCrLf
                End If
            End If
        End If

        indiv_item_setcode = indiv_item_setcode.Replace("$WPC_NAME$", wpc_name)
        js_codestring1 = js_codestring1.Replace("$JS_SET_TABLE_ITEMS$", indiv_item_setcode)

        short_reset = 5
        feed_reset = 60 * MenuUpdateMinutes
        ' Turns seconds into timer ticks. TimerMS / 1000 is a Double division, so 10 minutes at
        ' 2500 ms gives 600 / 2.5 = 240.
        feed_reset = CInt(feed_reset / (TimerMS / 1000))

        js_codestring1 = js_codestring1.Replace("$SHORT_RESET$", short_reset)
        js_codestring1 = js_codestring1.Replace("$FEED_RESET$", feed_reset)

        ' blot out setting xmlURL="http..." if filename is an http URL
        If menu_url.Contains("http://") OrElse menu_url.Contains("https://") Then
            js_codestring1 = js_codestring1.Replace("$COMMENT_UPDATE$", "")
        Else
            js_codestring1 = js_codestring1.Replace("$COMMENT_UPDATE$", "//")
        End If

        functions.AppendCode(js_codestring1)

        ' resolve character references in menu cell text; the text itself is shown as plain text
        Dim decode_codestring As String
        ' Defined once per zone so that the name-suffixed calls in the fill statements resolve. A
        ' textarea's value returns the assigned markup with character references decoded.
        decode_codestring = vbCrLf & "function decodeText_" & wpc_name & "(s) {" & vbCrLf & _
                            vbTab & "var t = document.createElement('textarea');" & vbCrLf & _
                            vbTab & "t.innerHTML = s;" & vbCrLf & _
                            vbTab & "return t.value;" & vbCrLf & _
                            "}" & vbCrLf
        functions.AppendCode(decode_codestring)
        jsclist.Add(functions)

        Return jsclist

    End Function


    ''' <summary>
    ''' Fills the menu_board_html.txt template with the container position, size and colours, the
    ''' header and footer styles and text, the table area between them, and finally the rows of
    ''' placeholder spans that the script fills. Coordinates are converted through cc here.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim bg_str_temp, image_file, textstyle, pstyle As String
        bg_str_temp = ""
        textstyle = ""
        pstyle = ""

        image_file = ""

        Dim htmlTempl As String
        htmlTempl = ""

        Dim containing_div_height, containing_div_width, containing_div_top, containing_div_left As Integer
        Dim websafe_bo_name As String

        Dim header_height As Integer = 0
        Dim footer_height As Integer = 0

        containing_div_height = cc.ConvertHeight(Height)
        containing_div_width = cc.ConvertWidth(Width)

        containing_div_top = cc.ConvertHeight(TopY)
        containing_div_left = cc.ConvertWidth(LeftX)

        websafe_bo_name = WebsiteUtil.WebSafeName(Name)

        '+++ Generate HTML for containing div
        htmlTempl = EmbeddedResource.GetFile("menu_board_html.txt", "")
        htmlTempl = htmlTempl.Replace("$FGCOLOR$", ForegroundColor.ToHTMLHex)
        htmlTempl = htmlTempl.Replace("$BGCOLOR$", BackgroundColor.ToHTMLHex)
        htmlTempl = htmlTempl.Replace("$WIDTH$", containing_div_width)
        htmlTempl = htmlTempl.Replace("$HEIGHT$", containing_div_height)
        htmlTempl = htmlTempl.Replace("$TOPY$", containing_div_top)
        htmlTempl = htmlTempl.Replace("$LEFTX$", containing_div_left)
        htmlTempl = htmlTempl.Replace("$WPC_NAME$", websafe_bo_name)

        ' set bg style for overall container div
        If BackgroundColor.IsTransparent Then
            bg_str_temp = ""
        Else
            bg_str_temp = "background:" & BackgroundColor.ToHTMLHex & ";"
        End If
        htmlTempl = htmlTempl.Replace("$OVERALL_BG_STYLE$", bg_str_temp)


        ' +++ create style for header
        If Me.HeaderBackgroundImage.FileName.Length <> 0 Then
            image_file = outputFilePrefix & IO.Path.GetFileName(Me.HeaderBackgroundImage.FileName)
            ' Without padding, the unrepeated image sits at the top left of the band. With
            ' padding, it is offset by the converted left and top padding, and the band colour
            ' fills the rest.
            If HeaderBackgroundImagePadding.All = 0 Then
                bg_str_temp = String.Format("background-image:url({0}); background-repeat:no-repeat; background-color:{1};", image_file, HeaderBackgroundColor.ToHTMLHex)
            Else
                bg_str_temp = String.Format("background-image:url({0}); background-repeat:no-repeat; background-position:{1}px {2}px; background-color:{3};", image_file, cc.ConvertX(HeaderBackgroundImagePadding.Left), cc.ConvertY(HeaderBackgroundImagePadding.Top), HeaderBackgroundColor.ToHTMLHex)
            End If
        Else
            If BackgroundColor.IsTransparent Then
                bg_str_temp = ""
            Else
                bg_str_temp = "background:" & HeaderBackgroundColor.ToHTMLHex & ";"
            End If
        End If
        htmlTempl = htmlTempl.Replace("$HEADER_BG_STYLE$", bg_str_temp)


        ' +++ style for header text
        textstyle = MakeTextStyle(Me.HeaderTextProperties, HeaderForegroundColor.ToSystemColor, _
                                         cc.ConvertHeight(Me.HeaderTextProperties.FontSize))
        ' The font size is converted separately and passed in. MakeTextStyle uses it as given and
        ' takes every other value from the unconverted properties.
        htmlTempl = htmlTempl.Replace("$HEADER_TEXT_STYLE$", textstyle)
        ' --- style for header text

        ' +++ style for header text padding
        pstyle = WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(Me.HeaderTextPadding))
        htmlTempl = htmlTempl.Replace("$HEADER_PAD_STYLE$", pstyle)

        ' --- style for header text padding

        htmlTempl = htmlTempl.Replace("$HEADER_FGCOLOR$", HeaderForegroundColor.ToHTMLHex)

        header_height = 0
        If HeaderEnable Then
            ' The same percentage rule as in the preview, applied here to the converted container
            ' height.
            header_height = CInt(containing_div_height * HeaderHeightPercent / 100)
        End If

        htmlTempl = htmlTempl.Replace("$HEADER_HEIGHT$", header_height)
        htmlTempl = htmlTempl.Replace("$HEADER_TEXT$", HeaderText)
        ' --- create style for header

        ' +++ create style for footer
        If Me.FooterBackgroundImage.FileName.Length <> 0 Then
            image_file = outputFilePrefix & IO.Path.GetFileName(Me.FooterBackgroundImage.FileName)
            If FooterBackgroundImagePadding.All = 0 Then
                bg_str_temp = String.Format("background-image:url({0}); background-repeat:no-repeat; background-color:{1};", image_file, FooterBackgroundColor.ToHTMLHex)
            Else
                bg_str_temp = String.Format("background-image:url({0}); background-repeat:no-repeat; background-position:{1}px {2}px; background-color:{3};", image_file, cc.ConvertX(FooterBackgroundImagePadding.Left), cc.ConvertY(FooterBackgroundImagePadding.Top), FooterBackgroundColor.ToHTMLHex)
            End If
        Else
            If BackgroundColor.IsTransparent Then
                bg_str_temp = ""
            Else
                bg_str_temp = "background:" & FooterBackgroundColor.ToHTMLHex & ";"
            End If
        End If
        htmlTempl = htmlTempl.Replace("$FOOTER_BG_STYLE$", bg_str_temp)

        ' +++ style for footer text
        textstyle = MakeTextStyle(Me.FooterTextProperties, FooterForegroundColor.ToSystemColor, _
                                         cc.ConvertHeight(Me.FooterTextProperties.FontSize))
        htmlTempl = htmlTempl.Replace("$FOOTER_TEXT_STYLE$", textstyle)
        ' --- style for footer text

        ' +++ style for footer text padding
        pstyle = WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(Me.FooterTextPadding))
        htmlTempl = htmlTempl.Replace("$FOOTER_PAD_STYLE$", pstyle)
        ' --- style for footer text padding

        htmlTempl = htmlTempl.Replace("$FOOTER_FGCOLOR$", FooterForegroundColor.ToHTMLHex)

        footer_height = 0
        If FooterEnable Then
            footer_height = CInt(containing_div_height * FooterHeightPercent / 100)
        End If

        htmlTempl = htmlTempl.Replace("$FOOTER_HEIGHT$", footer_height)
        ' The footer top is measured from the container top; a container 600 high with a 30 footer
        ' gives 570.
        Dim FooterTop As Integer = containing_div_height - footer_height
        htmlTempl = htmlTempl.Replace("$FOOTER_TOP$", FooterTop)
        htmlTempl = htmlTempl.Replace("$FOOTER_TEXT$", FooterText)

        Dim table_top, table_left, table_height, table_width As Integer
        table_left = 0
        ' The table sits directly below the header with no side inset; table_left is 0, so
        ' table_width is the full container width.
        table_height = containing_div_height - (header_height + footer_height)
        table_width = containing_div_width - (table_left * 2)
        table_top = header_height

        htmlTempl = htmlTempl.Replace("$TABLE_TOP$", table_top)
        htmlTempl = htmlTempl.Replace("$TABLE_LEFT$", table_left)
        htmlTempl = htmlTempl.Replace("$TABLE_HEIGHT$", table_height)
        htmlTempl = htmlTempl.Replace("$TABLE_WIDTH$", table_width)


        Dim row_height, char_height As Integer
        Dim row_text_props As LayoutTextProperties

        ' Text size is 60 % of the row height: rows 51 high give 51 - 20.4 = 30.6, rounded to 31.
        row_height = CInt(table_height / Me.NumberOfRows)
        char_height = 0
        ' A negative row height, which occurs when the header and footer heights together exceed
        ' the container, is raised to 1.
        If row_height < 0 Then
            row_height = 1
        End If

        char_height = CInt(row_height - (row_height * 40 / 100))

        ' These are the defaults that MakeColumnTextStyle compares against. A column gets its own
        ' span style only where family, weight or style differ; size and colour come from the
        ' table-wide style.
        row_text_props = New LayoutTextProperties("sans-serif", char_height, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.middle)

        textstyle = MakeTextStyle(row_text_props, ForegroundColor.ToSystemColor, char_height)


        If Me.ListBackgroundImage.FileName.Length <> 0 Then
            image_file = outputFilePrefix & IO.Path.GetFileName(Me.ListBackgroundImage.FileName)
            ' A list image becomes the table's unrepeated background, placed through the table
            ' text style.
            textstyle = textstyle & " " & String.Format("background-image:url('{0}'); background-repeat: no-repeat;", image_file)
        Else
            ' set bg of table cells - each cell has style set separately
            textstyle = textstyle & " " & "background:" & BackgroundColor.ToHTMLHex & ";"
        End If
        htmlTempl = htmlTempl.Replace("$TABLE_TEXT_STYLE$", textstyle)


        Dim row1_bg As String = ""
        If Me.ListRowColorMode = ListRowColorModes.alternate_colors OrElse _
           Me.ListRowColorMode = ListRowColorModes.top_row_only Then
            ' Stays empty in none mode, so the top row then takes the table background.
            row1_bg = " style=""background-color:" & Me.ListRowColor1.ToHTMLHex() & ";"" "
        End If

        Dim data_tbody As String
        ' The top row carries each column's width percentage and its Row1 alignment. Span ids are
        ' name + "0" + suffix; for example, "menu1" gives menu10, menu10a, menu10b and menu10c.
        data_tbody = String.Format("{0}{1}", vbTab & vbTab & "<tr" & row1_bg & ">" & vbCrLf, _
                                   String.Format(vbTab & vbTab & "<td align=""{0}"" style=""width:{1}%;""><span id=""{2}0{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                        Me.ListCol1Properties.Row1TextProperties.AlignHoriz.ToString, _
                                        Me.ListCol1Properties.WidthPercent, _
                                        websafe_bo_name, _
                                        "", _
                                        Me.MakeColumnTextStyle(Me.ListCol1Properties.Row1TextProperties, row_text_props)))
        If Me.NumberOfCols > 1 Then
            data_tbody = String.Format("{0}{1}", data_tbody, _
                            String.Format(vbTab & vbTab & "<td align=""{0}"" style=""width:{1}%;""><span id=""{2}0{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                           Me.ListCol2Properties.Row1TextProperties.AlignHoriz.ToString, _
                                           Me.ListCol2Properties.WidthPercent, _
                                            websafe_bo_name, "a", _
                                            Me.MakeColumnTextStyle(Me.ListCol2Properties.Row1TextProperties, row_text_props)))
            If Me.NumberOfCols > 2 Then
                data_tbody = String.Format("{0}{1}", data_tbody, _
                                            String.Format(vbTab & vbTab & "<td align=""{0}"" style=""width:{1}%;""><span id=""{2}0{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                               Me.ListCol3Properties.Row1TextProperties.AlignHoriz.ToString, _
                                               Me.ListCol3Properties.WidthPercent, _
                                                websafe_bo_name, "b", _
                                                Me.MakeColumnTextStyle(Me.ListCol3Properties.Row1TextProperties, row_text_props)))
                If Me.NumberOfCols > 3 Then
                    data_tbody = String.Format("{0}{1}", data_tbody, _
                                    String.Format(vbTab & vbTab & "<td align=""{0}"" style=""width:{1}%;""><span id=""{2}0{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                           Me.ListCol4Properties.Row1TextProperties.AlignHoriz.ToString, _
                                           Me.ListCol4Properties.WidthPercent, _
                                            websafe_bo_name, "c", _
                                            Me.MakeColumnTextStyle(Me.ListCol4Properties.Row1TextProperties, row_text_props)))
                End If
            End If
        End If

        data_tbody = String.Format("{0}", data_tbody & vbTab & vbTab & "</tr>" & vbCrLf)

        ' create style object for other rows
        Dim use_alt_bg As Boolean = False
        Dim abg_style As String = ""
        Dim row_parity As Integer = 0

        ' Only alternate_colors gives the lower rows their own colours. In top_row_only they carry
        ' no style.
        If Me.ListRowColorMode = ListRowColorModes.alternate_colors Then
            use_alt_bg = True
            abg_style = " style=""background-color:" & Me.ListRowColor2.ToHTMLHex() & ";"" "
        End If

        Dim data_othertbody As String = ""
        ' lets add an id to the span elements.
        For row As Integer = 1 To Me.NumberOfRows - 1
            If Not use_alt_bg Then
                data_othertbody &= vbTab & vbTab & "<tr>" & vbCrLf
            Else
                ' row_parity flips on every row: row 1 gets ListRowColor2, row 2 ListRowColor1,
                ' and so on, matching the preview.
                If row_parity Then
                    row_parity = 0
                    data_othertbody &= vbTab & vbTab & "<tr" & row1_bg & ">" & vbCrLf
                Else
                    row_parity = 1
                    data_othertbody &= vbTab & vbTab & "<tr" & abg_style & ">" & vbCrLf
                End If
            End If

            ' Lower rows set alignment and an optional span style but no widths. Span ids use the
            ' row number; for example, row 3, column 2 is menu13a.
            data_othertbody &= String.Format(vbTab & vbTab & "<td align=""{0}""><span id=""{1}{2}{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                            Me.ListCol1Properties.OtherRowsTextProperties.AlignHoriz.ToString, _
                                            websafe_bo_name, row, _
                                            "", MakeColumnTextStyle(Me.ListCol1Properties.OtherRowsTextProperties, row_text_props))
            If Me.NumberOfCols > 1 Then
                data_othertbody &= String.Format(vbTab & vbTab & "<td align=""{0}""><span id=""{1}{2}{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                               Me.ListCol2Properties.OtherRowsTextProperties.AlignHoriz.ToString, _
                                               websafe_bo_name, row, "a", MakeColumnTextStyle(Me.ListCol2Properties.OtherRowsTextProperties, row_text_props))
                If Me.NumberOfCols > 2 Then
                    data_othertbody &= String.Format(vbTab & vbTab & "<td align=""{0}""><span id=""{1}{2}{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                               Me.ListCol3Properties.OtherRowsTextProperties.AlignHoriz.ToString, _
                                               websafe_bo_name, row, "b", MakeColumnTextStyle(Me.ListCol3Properties.OtherRowsTextProperties, row_text_props))
                    If Me.NumberOfCols > 3 Then
                        data_othertbody &= String.Format(vbTab & vbTab & "<td align=""{0}""><span id=""{1}{2}{3}""{4}>&nbsp;</span></td>" & vbCrLf, _
                                                   Me.ListCol4Properties.OtherRowsTextProperties.AlignHoriz.ToString, _
                                                   websafe_bo_name, row, "c", MakeColumnTextStyle(Me.ListCol4Properties.OtherRowsTextProperties, row_text_props))
                    End If
                End If
            End If
            data_othertbody &= vbTab & vbTab & "</tr>" & vbCrLf
        Next

        ' The top row comes first, followed by the remaining rows, in a single replacement.
        htmlTempl = htmlTempl.Replace("$MENU_TABLE_ROWS$", data_tbody & data_othertbody)

        '--- create table cell for each cell in the table

        Return htmlTempl
    End Function

    ''' <summary>
    ''' Returns a style attribute with a leading space that lists only the font family, weight and
    ''' style differing from the defaults, or an empty string when none differ. Size and colour are
    ''' left to the table style.
    ''' </summary>
    Private Function MakeColumnTextStyle(ByVal Ltp As LayoutTextProperties, ByVal defaultLtp As LayoutTextProperties) As String
        ' return a span tag 
        Dim style As String
        style = ""

        If Ltp.FontFamily <> defaultLtp.FontFamily Then
            style &= " font-family:" & Ltp.FontFamily & ";"
        End If

        If Ltp.FontWeight <> defaultLtp.FontWeight Then
            style &= " font-weight:" & Ltp.FontWeight & ";"
        End If

        If Ltp.FontStyle <> defaultLtp.FontStyle Then
            style &= " font-style:" & Ltp.FontStyle & ";"
        End If

        ' A non-zero Length converts to True.
        If style.Length Then
            style = " style=""" & style & """"
        End If
        Return style
    End Function

    ''' <summary>
    ''' One menu row in the XML: up to four column values, each written as an element named by its
    ''' XmlElement attribute. Fields left as Nothing are omitted by the XML serializer.
    ''' </summary>
    Class item
        Sub New()

        End Sub
        <XmlElement("col1")>
        Public col1 As String
        <XmlElement("col2")>
        Public col2 As String
        <XmlElement("col3")>
        Public col3 As String
        <XmlElement("col4")>
        Public col4 As String
    End Class

    ''' <summary>
    ''' The root object, holding every row as a repeated item element. Serialize and DeSerialize
    ''' both go through ObjectSerializer under the name "list".
    ''' </summary>
    Class list

        Sub New()

        End Sub

        <XmlElement("item")>
        Public items As item()

        Public Function Serialize() As String
            Return ObjectSerializer.Serialize(Me, "list")
        End Function
        Public Shared Function DeSerialize(ByVal xmlString As String) As list
            Return DirectCast(ObjectSerializer.DeSerialize(GetType(list), xmlString), list)
        End Function

    End Class

    '<rows>
    '	<row>
    '		<column>SPECIAL DINNER</column>
    '		<column>PICTURE</column>
    '		<column>Special 4 item Dinner</column>
    '		<column>12.99</column>
    '	</row>
    '</rows>

    Shared Function ConvertMenuDataToXML(ByVal mdata As List(Of String)) As String

        ' Each MenuData string becomes one item. Fields 1 to 4 fill col1 to col4 and extra fields
        ' are dropped; for example, "Soup,4.50" gives col1 Soup and col2 4.50, with col3 and col4
        ' left as Nothing.
        Dim li As list = New list
        Dim itemlist As List(Of item) = New List(Of item)
        Dim newitem As item
        Dim rowfacedata() As String

        ' convert the list of string with comma-delimited contents into the list<item> needed for XML, then serialize to string
        For Each datastr As String In mdata
            newitem = New item
            rowfacedata = datastr.Split(",")
            ' Split always returns at least one element, so col1 is always set; an empty row gives
            ' an empty col1.
            If rowfacedata.Length > 0 Then newitem.col1 = rowfacedata(0)
            If rowfacedata.Length > 1 Then newitem.col2 = rowfacedata(1)
            If rowfacedata.Length > 2 Then newitem.col3 = rowfacedata(2)
            If rowfacedata.Length > 3 Then newitem.col4 = rowfacedata(3)
            itemlist.Add(newitem)
        Next

        li.items = itemlist.ToArray()

        Return li.Serialize()
    End Function

    ''' <summary>
    ''' Reverses ConvertMenuDataToXML. Each item becomes col1, col2 and col3, each followed by a
    ''' comma, plus col4 when present, so "Soup" and "4.50" alone come back as "Soup,4.50,,". That
    ''' string splits into the same first two fields.
    ''' </summary>
    Shared Function XMLToListData(ByVal xmlstr As String) As List(Of String)
        Dim li As list = list.DeSerialize(xmlstr)
        Dim datlist As List(Of String) = New List(Of String)
        Dim str As String
        ' A document without any item elements gives an empty list.
        If li.items Is Nothing Then Return datlist

        ' convert the List(Of item) to List(of String) with comma-delimited string
        For Each itm As item In li.items
            str = ""
            If Not IsNothing(itm.col1) Then
                str &= itm.col1 & ","
            Else
                str &= ","
            End If

            If Not IsNothing(itm.col2) Then
                str &= itm.col2 & ","
            Else
                str &= ","
            End If

            If Not IsNothing(itm.col3) Then
                str &= itm.col3 & ","
            Else
                str &= ","
            End If
            If Not IsNothing(itm.col4) Then
                str &= itm.col4
            End If

            datlist.Add(str)
        Next
        Return datlist

    End Function

    ''' <summary>
    ''' Every website entry point builds the same components and ignores its website argument.
    ''' Styles stay empty because all styling is inlined in the HTML.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        Dim wc As New MP500Website.WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = ""
        wc.JSComponents = GetJSComponents(outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

    ''' <summary>
    ''' Resolves numeric references of up to three digits and five named entities for preview cells.
    ''' Each numeric Replace changes every copy of the same reference. &amp;amp; is replaced last,
    ''' so "&amp;amp;lt;" becomes "&amp;lt;" rather than "&lt;", and "&amp;amp;#65;" becomes
    ''' "&amp;#65;" rather than "A".
    ''' </summary>
    Shared Function ConvertXMLEntityReferences(ByVal instr As String) As String
        ' find a # in the string
        ' if # followed by digits, scan to the ;
        ' convert the number between to a char value
        ' make a string of # to ; and replace with char
        ' scan for ;, and then find &# ... until no more (limit at 4 digits or so)
        Dim pos As Integer
        pos = instr.IndexOf("&")
        ' With no ampersand there is nothing to resolve, and the input is returned as it is.
        If pos = -1 Then Return instr

        pos = instr.IndexOf("&#")
        If pos <> -1 Then
            Do
                Dim endpos As Integer
                endpos = instr.IndexOf(";", pos)
                If endpos = -1 Then Exit Do

                Dim diflen As Integer
                diflen = endpos - pos - 1
                ' diflen counts the '#' plus the digits, e.g. "&#233;" gives 4, so at most three
                ' digits pass. A longer reference ends numeric decoding for the rest of the
                ' string.
                If diflen > 4 Then Exit Do

                Dim fullstr As String
                Dim numchar As String
                Dim value As Integer
                fullstr = instr.Substring(pos, endpos - pos + 1)
                ' Skips the "&#", e.g. "&#65;" gives "65".
                numchar = instr.Substring(pos + 2, diflen - 1)
                value = 0
                ' try to convert - abort if unconvertible (then we keep this as a string)
                If Not Integer.TryParse(numchar, value) Then Exit Do
                ' replace &#123; with (Chr)value
                instr = instr.Replace(fullstr, ChrW(value))
                ' The search restarts from the first remaining "&#", so "&#38;#65;" first yields
                ' "&#65;" and then "A".
                pos = instr.IndexOf("&#")
                If pos < 0 Then Exit Do
            Loop
        End If
        pos = instr.IndexOf("&")
        If pos <> -1 Then
            ' Only these five names are resolved. Others, such as &nbsp;, stay as written.
            instr = instr.Replace("&lt;", "<")
            instr = instr.Replace("&gt;", ">")
            instr = instr.Replace("&quot;", """")
            instr = instr.Replace("&apos;", "'")
            instr = instr.Replace("&amp;", "&")
        End If
        Return instr
    End Function


    ''' <summary>
    ''' Builds inline CSS declarations from lp: alignment from the enum names, then family, the
    ''' given pixel size, weight, style and colour as HTML hex, for example "text-align:center;
    ''' vertical-align:middle; font-family:sans-serif; font-size:20px; ...".
    ''' </summary>
    Private Function MakeTextStyle(ByVal lp As LayoutTextProperties, ByVal textcolor As Color, ByVal fontSize As Integer) As String
        ' this function, as with the corresponding one in LayoutRoomLabel, needs to evaluate the supplied LTP
        ' as is, rather than modifying something from a font file like FLabel
        Dim ts As String
        Dim colorHexString As String = ColorUtils.ColorToHTMLHex(textcolor)
        ts = String.Format("text-align:{0}; vertical-align:{1}; font-family:{2}; font-size:{3}px; font-weight:{4}; font-style:{5}; color:{6};", _
                           lp.AlignHoriz.ToString, lp.AlignVert.ToString, lp.FontFamily, fontSize, lp.FontWeight, lp.FontStyle, colorHexString)
        Return ts
    End Function


    ' Image file properties for this zone

    Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        ' Reports each background image that is set under a fixed name. SetExternalRef accepts the
        ' same three names, so a returned reference can be passed back with a new FileName.
        Dim reflist As New List(Of ExternalFileRef)
        Dim wf As ExternalFileRef

        ' add images if used
        If HeaderBackgroundImage.FileName.Length <> 0 Then
            wf = New ExternalFileRef("HeaderBackgroundImage", HeaderBackgroundImage.FileName)
            reflist.Add(wf)
        End If

        If ListBackgroundImage.FileName.Length <> 0 Then
            wf = New ExternalFileRef("ListBackgroundImage", ListBackgroundImage.FileName)
            reflist.Add(wf)
        End If

        If FooterBackgroundImage.FileName.Length <> 0 Then
            wf = New ExternalFileRef("FooterBackgroundImage", FooterBackgroundImage.FileName)
            reflist.Add(wf)
        End If

        Return reflist
    End Function

    ''' <summary>
    ''' Unknown names are ignored, and only the image's file name is replaced.
    ''' </summary>
    Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "HeaderBackgroundImage" Then
            HeaderBackgroundImage.FileName = efr.FileName

        ElseIf efr.Name = "ListBackgroundImage" Then
            ListBackgroundImage.FileName = efr.FileName

        ElseIf efr.Name = "FooterBackgroundImage" Then
            FooterBackgroundImage.FileName = efr.FileName

        End If

    End Sub


    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim wc As New MP700Website.WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = ""
        wc.JSComponents = GetJSComponents(outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

    ''' <summary>
    ''' After the base conversion, replaces each stored padding and text property with its converted
    ''' copy. Header, footer and column sizes are percentages and need no conversion.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        HeaderBackgroundImagePadding = HeaderBackgroundImagePadding.ConvertCoordinates(cc)
        Me.HeaderTextProperties = Me.HeaderTextProperties.ConvertCoordinates(cc)

        Me.FooterBackgroundImagePadding = Me.FooterBackgroundImagePadding.ConvertCoordinates(cc)
        Me.FooterTextProperties = Me.FooterTextProperties.ConvertCoordinates(cc)

        Me.ListBackgroundImagePadding = Me.ListBackgroundImagePadding.ConvertCoordinates(cc)

        Me.ListCol1Properties.Row1TextProperties = Me.ListCol1Properties.Row1TextProperties.ConvertCoordinates(cc)
        Me.ListCol2Properties.Row1TextProperties = Me.ListCol2Properties.Row1TextProperties.ConvertCoordinates(cc)
        Me.ListCol3Properties.Row1TextProperties = Me.ListCol3Properties.Row1TextProperties.ConvertCoordinates(cc)
        Me.ListCol4Properties.Row1TextProperties = Me.ListCol4Properties.Row1TextProperties.ConvertCoordinates(cc)
        Me.ListCol1Properties.OtherRowsTextProperties = Me.ListCol1Properties.OtherRowsTextProperties.ConvertCoordinates(cc)
        Me.ListCol2Properties.OtherRowsTextProperties = Me.ListCol2Properties.OtherRowsTextProperties.ConvertCoordinates(cc)
        Me.ListCol3Properties.OtherRowsTextProperties = Me.ListCol3Properties.OtherRowsTextProperties.ConvertCoordinates(cc)
        Me.ListCol4Properties.OtherRowsTextProperties = Me.ListCol4Properties.OtherRowsTextProperties.ConvertCoordinates(cc)

    End Sub

#Region " IWebsiteCreator Implementation "
    ''' <summary>
    ''' Builds the same components as GetWebsiteComponents. websiteType, boptsMask and EditMode do
    ''' not affect the result.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer,
                                            ByVal cc As CoordConvert, ByVal outputFilePrefix As String,
                                            ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wc As New WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = ""
        wc.JSComponents = GetJSComponents(outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function
#End Region

End Class
