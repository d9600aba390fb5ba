Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Web page component for a scrolling menu board. It produces the page HTML, the scripts that load
''' and refresh the menu data, and the list of files the page needs.
''' </summary>
Public Class WPCMenuBoard
    Inherits WebPageComponent
    Private mBaseTP As TPMenuBoard
    Private mCC As CoordConvert
    ''' <summary>
    ''' Blocks construction without a TPMenuBoard and a CoordConvert, which the other methods use
    ''' without checks.
    ''' </summary>
    Private Sub New()

    End Sub
    Public Sub New(ByVal tp As TPMenuBoard, ByVal cc As CoordConvert)
        mBaseTP = tp
        mCC = cc
    End Sub
    ''' <summary>
    ''' Images are resized to the component width and to the height of their own section. Sections
    ''' with no image file add no entry.
    ''' </summary>
    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        GetAdditionalFileList = New List(Of WebComponentFile)
        '''''''''''''''
        '  Standard stuff needed for this component on the MP500
        '''''''''''''''
        Dim wcf As WebComponentFile
        
        '''' Header Background Image ''''
        If (mBaseTP.HeaderBackgroundImageFile.Length) Then
            wcf = New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = mBaseTP.HeaderBackgroundImageFile
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            ' Same height as the header section in GeneratedHTML, so the resized image matches
            ' that section.
            wcf.ResizeHeight = ComputeHeaderHeight()
            wcf.ResizeWidth = Width
            GetAdditionalFileList.Add(wcf)
        End If

        '''' Footer Background Image ''''
        If (mBaseTP.FooterBackgroundImageFile.Length) Then
            wcf = New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = mBaseTP.FooterBackgroundImageFile
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            wcf.ResizeHeight = ComputeFooterHeight()
            wcf.ResizeWidth = Width
            GetAdditionalFileList.Add(wcf)
        End If

        '''' Menu File Data ''''
        If (mBaseTP.MenuURL.Length = 0) Then
            ' The menu data file is generated only when MenuURL is empty. Otherwise the script is
            ' pointed at that URL instead.
            wcf = New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.IsString = True
            ' This next line will convert the menu data into the "xml" file format
            wcf.StringData = WPCMenuBoard.ConvertMenuDataToXML(mBaseTP.MenuData)
            ' Always call the XML file <UI name>.xml
            wcf.FullName = Me.mName & ".xml"
            GetAdditionalFileList.Add(wcf)
        End If

        '''' List Background Image ''''
        If (mBaseTP.ListBackgroundImageFile.Length) Then
            wcf = New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = mBaseTP.ListBackgroundImageFile
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            ' The list image fills the space between header and footer. Example: Height 480 with a
            ' 10% header and a 10% footer gives 480 - (48 + 48) = 384, the same as table_height in
            ' GeneratedHTML.
            wcf.ResizeHeight = Height - (ComputeFooterHeight() + ComputeHeaderHeight)
            wcf.ResizeWidth = Width
            GetAdditionalFileList.Add(wcf)
        End If
    End Function

    ''' <summary>
    ''' Components are added in this order: request chain, timer, shared variables, then the
    ''' function script.
    ''' </summary>
    Public Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)

        GetJSComponents = New List(Of JSComponent)

        Dim js As String
        Dim x As Integer

        Dim xcomp As New JSCXMLRequestChain()  ' XMLRequest object
        GetJSComponents.Add(xcomp)      ' add it to the list first


        ' Going to need a JSC Timer since we are going to do initialization
        ' by using a timer event (no need to wait for page load to do our initialization)
        Dim tcomp As New JSCTimer
        ' Note: this is the handlername that is registered in the GetListOfAnalogKeyPresses function
        tcomp.HandlerName = "getData_" & Me.Name

        tcomp.TimerMS = mBaseTP.TimerMS
        ' One-shot timer that fires once to start the first load. Its handler name must match the
        ' getData_ function in the embedded script.
        tcomp.OneTime = True
        GetJSComponents.Add(tcomp)

        ' Create an instance of the SharedVars JSC
        Dim sv As New JSCSharedVars
        ' Each name is prefixed with the component name so several menu boards on one page keep
        ' separate state.
        sv.AddVar(Me.Name & "_counter", "0")
        sv.AddVar(Me.Name & "_retries", "3") ' init variable to 3 retries
        sv.AddVar(Me.Name & "_currentItem", "0")
        sv.AddVar(Me.Name & "_xmlResponseDoc", "null")
        sv.AddVar(Me.Name & "_pages", "null")

        GetJSComponents.Add(sv)

        ' Load the base JS for this component
        Dim jf As New JSCFunctions ' a script wrapper
        Dim fn As String = "menu_board_js1.txt"

        Dim errmsg As String = ""
        js = FileUtils.GetEmbeddedFile(fn, errmsg)


        ' do var replacements
        Dim sMenuURL As String
        Dim cjs, js_inserts As String

        ' Need to figure out menu url - whether to use default or user-provided XML url
        ' User-provided XML file must live on server
        ' Default XML file will be same path as user-provided, but file name will be $WPC_NAME$.xml
        sMenuURL = mBaseTP.MenuURL
        ' An empty value uses the generated <name>.xml that GetAdditionalFileList lists. A value
        ' starting with "http" is kept whole. Anything else is cut to its file name, so
        ' "C:\menus\lunch.xml" becomes "lunch.xml" and is fetched relative to the page.
        If (sMenuURL.Length = 0) Then
            ' Use default menu data
            sMenuURL = Me.Name & ".xml"
        Else
            ' Using user-provided URL - check if full URL or partial
            If (sMenuURL.StartsWith("http")) Then
                ' full URL, use it as is
            Else
                ' partial, get just the file name
                sMenuURL = Path.GetFileName(sMenuURL)
            End If
        End If

        js = js.Replace("$WPC_NAME$", Me.Name)
        js = js.Replace("$MENU_URL$", sMenuURL)
        js = js.Replace("$ROW_COUNT$", mBaseTP.NumberOfRows)

        ' Build string of javascript code to initialize menu board table 
        ' with default values (empty strings or &nbsp; characters)
        x = mBaseTP.NumberOfCols
        ' One to four columns are supported, and any column past the fourth is ignored. The
        ' suffixes "", "a", "b" and "c" must match the span ids written in GeneratedHTML.
        js_inserts = ""
        ' go through the code to put empty strings in first
        cjs = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab
        js_inserts = "document.getElementById('$WPC_NAME$'+(a)).innerHTML = ""&nbsp;""" & vbCrLf
        If (x > 1) Then
            js_inserts = js_inserts & cjs & "document.getElementById('$WPC_NAME$'+(a)+'a').innerHTML = ""&nbsp;""" & vbCrLf
            If (x > 2) Then
                js_inserts = js_inserts & cjs & "document.getElementById('$WPC_NAME$'+(a)+'b').innerHTML = ""&nbsp;""" & vbCrLf
                If (x > 3) Then
                    js_inserts = js_inserts & cjs & "document.getElementById('$WPC_NAME$'+(a)+'c').innerHTML = ""&nbsp;""" & vbCrLf
                End If
            End If
        End If
        ' The global $WPC_NAME$ replacement on js has already run, so these inserted lines need
        ' their own replacement before they go into js.
        js_inserts = js_inserts.Replace("$WPC_NAME$", Me.mName)
        js = js.Replace("$JS_SET_DEFAULT_TABLE_ITEMS$", js_inserts)

        ' do the same for filling the table from response data
        js_inserts = "document.getElementById('$WPC_NAME$'+(a)).innerHTML = x[a].childNodes[1].textContent;" & vbCrLf
        If (x > 1) Then
            js_inserts = js_inserts & cjs & "document.getElementById('$WPC_NAME$'+(a)+'a').innerHTML = x[a].childNodes[3].textContent;" & vbCrLf
            If (x > 2) Then
                js_inserts = js_inserts & cjs & "document.getElementById('$WPC_NAME$'+(a)+'b').innerHTML = x[a].childNodes[5].textContent;" & vbCrLf
                If (x > 3) Then
                    js_inserts = js_inserts & cjs & "document.getElementById('$WPC_NAME$'+(a)+'c').innerHTML = x[a].childNodes[7].textContent;" & vbCrLf
                End If
            End If
        End If
        js_inserts = js_inserts.Replace("$WPC_NAME$", Me.mName)
        js = js.Replace("$JS_SET_TABLE_ITEMS$", js_inserts)

        ' Compute and set shortened timer reset to be 5 seconds (update happened)
        Dim [short] As Integer = 5
        ' Converts the update period from minutes into timer ticks. Example: 5 minutes with
        ' TimerMS 500 gives 300 / 0.5 = 600. TimerMS must be positive, because zero makes the
        ' quotient infinite and CInt throws OverflowException.
        Dim feed As Integer = Me.mBaseTP.MenuUpdateMinutes * 60
        feed = CInt(feed / (mBaseTP.TimerMS / 1000))
        js = js.Replace("$SHORT_RESET$", [short])
        js = js.Replace("$FEED_RESET$", CStr(feed))

        ' now need to decide between basic xhtl XMLHTTPRequest or
        ' do it with proxy to filter out the stuff we don't need
        ' rely on the commented-out lines around the proxy request code
        If (sMenuURL.Contains("http://") OrElse sMenuURL.Contains("https://")) Then
            js = js.Replace("$COMMENT_UPDATE$", "")
        Else
            js = js.Replace("$COMMENT_UPDATE$", "//")
        End If
        
        ' Add the code
        jf.AppendCode(js)

        ' add this code to the list
        GetJSComponents.Add(jf)

    End Function

    ''' <summary>
    ''' Fills the embedded HTML template. The header sits at the top, the footer at Height minus its
    ''' height, and the menu table in between, with one row per NumberOfRows.
    ''' </summary>
    Public Overrides Function GeneratedHTML() As String
        Dim att As String = ""
        Dim style_att As String = ""
        Dim style As String = ""
        Dim footer_height As Integer = 0
        Dim header_height As Integer = 0

        Dim html, rows_html, row_html, stylecssname As String
        Dim x As Integer

        Dim filename As String = "menu_board_html.txt"
        Dim errmsg As String = ""
        html = FileUtils.GetEmbeddedFile(filename, errmsg)
        Dim tp As TPMenuBoard = mBaseTP

        ' do standard replacements
        html = HTMLSimpleSubstitution(html)
        html = html.Replace("$WPC_NAME$", mName)

        ' OVERALL_BG_STYLE is used to apply the CSS style to the 
        ' background-color attr of the <td>s of the overall table for the menu 
        ' If image, then image is placed on background
        If (Me.BackgroundColor = Color.Transparent) Then
            style_att = ""
        Else
            style_att = "background:" & ColorUtils.ColorToHTMLHex(BackgroundColor) & ";"
        End If
        html = html.Replace("$OVERALL_BG_STYLE$", style_att)

        ' Header's background must have the background-color attr's style set
        If (tp.HeaderBackgroundImageFile.Length <> 0) Then
            ' url() uses only the file name, so the image must be reachable from the page's own
            ' folder. An image takes precedence over HeaderBackgroundColor; the footer follows the
            ' same rule.
            att = Path.GetFileName(tp.HeaderBackgroundImageFile)
            style_att = "background-image:url(" & att & "); background-repeat:no-repeat;"
        Else
            If (tp.HeaderBackgroundColor = Color.Transparent) Then
                style_att = ""
            Else
                style_att = "background:" & ColorUtils.ColorToHTMLHex(tp.HeaderBackgroundColor) & ";"
            End If
        End If
        html = html.Replace("$HEADER_BG_STYLE$", style_att)

        ' HEADER_TEXT_STYLE applied to the header's text 
        ' Form the style string here
        style = MakeTextStyle(tp.HeaderTextAlign, tp.HeaderVerticalAlign, tp.HeaderFontFamily, _
                    mCC.ConvertHeight(tp.HeaderFontSize), tp.HeaderFontWeight, _
                    tp.HeaderFontStyle, tp.HeaderForegroundColor)
        html = html.Replace("$HEADER_TEXT_STYLE$", style)

        ' HEADER_PAD_STYLE applied to the Header text at the top of the menuboard.
        'This is computed from the Padding part of the CalcControlProperties and translated to style="padding:xx%" for the table role
        style = MakePaddingStyle(mCC.ConvertPadding(tp.HeaderTextPadding))
        html = html.Replace("$HEADER_PAD_STYLE$", style)


        html = html.Replace("$HEADER_FGCOLOR$", ColorUtils.ColorToHTMLHex(tp.HeaderForegroundColor))
        'Figure out actual height values (given the %) so can place correctly on top of buttons
        header_height = ComputeHeaderHeight()
        html = html.Replace("$HEADER_HEIGHT$", header_height)
        html = html.Replace("$HEADER_TEXT$", tp.HeaderText)

        'Figure out if have a background image for the Footer, and get style_att set
        If (tp.FooterBackgroundImageFile.Length <> 0) Then
            att = Path.GetFileName(tp.FooterBackgroundImageFile)
            style_att = "background-image:url(" & att & "); background-repeat:no-repeat;"
        Else
            If (tp.FooterBackgroundColor = Color.Transparent) Then
                style_att = ""
            Else
                style_att = "background:" & ColorUtils.ColorToHTMLHex(tp.FooterBackgroundColor) & ";"
            End If
        End If
        html = html.Replace("$FOOTER_BG_STYLE$", style_att)

        'FOOTER_TEXT_STYLE is applied to the footer's text
        'Form the style string here
        style = MakeTextStyle(tp.FooterTextAlign, tp.FooterVerticalAlign, tp.FooterFontFamily, _
                    mCC.ConvertHeight(tp.FooterFontSize), tp.FooterFontWeight, _
                    tp.FooterFontStyle, tp.FooterForegroundColor)
        html = html.Replace("$FOOTER_TEXT_STYLE$", style)

        ' FOOTER_PAD_STYLE is applied to the Footer text at the Footer of the menuboard.
        'This is computed from the Padding partof the CalcControlProperties and translated to style="padding:xx%" for the table role
        style = MakePaddingStyle(mCC.ConvertPadding(tp.FooterTextPadding))
        html = html.Replace("$FOOTER_PAD_STYLE$", style)

        '' move on to the Footer of the menuboard
        html = html.Replace("$FOOTER_FGCOLOR$", ColorUtils.ColorToHTMLHex(tp.FooterForegroundColor))

        'Figure out actual height values (given the %) so can place correctly on top of buttons
        footer_height = ComputeFooterHeight()

        html = html.Replace("$FOOTER_HEIGHT$", footer_height.ToString)
        ' Example: Height 480 and a 48 px footer put the footer top at 432.
        html = html.Replace("$FOOTER_TOP$", (Me.Height - footer_height))

        html = html.Replace("$FOOTER_TEXT$", tp.FooterText)
 

        Dim table_top, table_height, table_left, table_width, row_height, font_size As Integer
        table_left = 0
        ' With table_left at 0, the table spans the full width and the height between header and
        ' footer.
        table_height = Me.Height - (header_height + footer_height)
        table_width = Me.Width - (table_left * 2)
        table_top = header_height

        html = html.Replace("$TABLE_TOP$", table_top)
        html = html.Replace("$TABLE_LEFT$", table_left)
        html = html.Replace("$TABLE_HEIGHT$", table_height)
        html = html.Replace("$TABLE_WIDTH$", table_width)

        ' NumberOfRows must be at least 1, because zero divides to infinity or NaN and CInt
        ' throws. Example: a 384 px table with 10 rows gives 38.4, rounded to 38.
        row_height = CInt(table_height / tp.NumberOfRows)
        font_size = 0

        ' Only a negative height is replaced; zero passes through and gives a zero font size.
        If (row_height < 0) Then row_height = 1 'height of cell is messed up...
        ' Text takes 60% of the row height. Example: a row of 38 gives 38 - 15.2 = 22.8, rounded
        ' to 23.
        font_size = CInt(row_height - (row_height * 40 / 100))


        ' TABLE_TEXT_STYLE is applied to the text in the menu
        'Form the style string to be applied to ALL of the rows displayed on the menuboard
        style = MakeTextStyle("left", "middle", tp.ListFontFamily, font_size.ToString(), _
                    tp.ListFontWeight, tp.ListFontStyle, tp.ForegroundColor)
        If tp.ListBackgroundImageFile.Length <> 0 Then
            stylecssname = Path.GetFileName(tp.ListBackgroundImageFile)
            style = style & " " & String.Format("background-image:url('{0}'); background-repeat: no-repeat;", stylecssname)
        End If

        html = html.Replace("$TABLE_TEXT_STYLE$", style)

        Dim rowcolorstyle As String = ""
        If (tp.ListRowColorMode = TPMenuBoard.ListRowColorModes.alternate_colors OrElse _
        tp.ListRowColorMode = TPMenuBoard.ListRowColorModes.top_row_only) Then
            rowcolorstyle = " style=" & Chr(34) & "background-color:" & ColorUtils.ColorToHTMLHex(tp.ListRowColor1) & ";" & Chr(34) & " "
        End If
        ' Row 0 span ids are name & "0" & suffix, such as "<name>0a", which the script builds as
        ' name + a + suffix. Only this row carries width percentages, so column widths come from
        ' here.
        row_html = String.Format(vbTab & vbTab & "<tr{0}>" & vbCrLf, rowcolorstyle)
        'Do first Row (1) of data
        row_html = row_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & " style=" & Chr(34) & "width:{1}%;" & Chr(34) & _
                                        "><span id=" & Chr(34) & "{2}0{3}" & Chr(34) & "{4}></span></td>" & vbCrLf, _
                                        mBaseTP.ListCol1Properties.Row1Align, _
                                        mBaseTP.ListCol1Properties.WidthPercent, _
                                        Me.mName, _
                                        "", _
                                        MakeRow1ColumnTextStyle(mBaseTP, mBaseTP.ListCol1Properties))

        If (tp.NumberOfCols > 1) Then
            'do cols 2 of row 1
            row_html = row_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & " style=" & Chr(34) & "width:{1}%;" & Chr(34) & _
                                        "><span id=" & Chr(34) & "{2}0{3}" & Chr(34) & "{4}></span></td>" & vbCrLf, _
                                        mBaseTP.ListCol2Properties.Row1Align, _
                                        mBaseTP.ListCol2Properties.WidthPercent, _
                                        Me.mName, _
                                        "a", _
                                         MakeRow1ColumnTextStyle(mBaseTP, mBaseTP.ListCol2Properties))
            If (tp.NumberOfCols > 2) Then
                'do cols 3 of row 1
                row_html = row_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & " style=" & Chr(34) & "width:{1}%;" & Chr(34) & _
                                            "><span id=" & Chr(34) & "{2}0{3}" & Chr(34) & "{4}></span></td>" & vbCrLf, _
                                            mBaseTP.ListCol3Properties.Row1Align, _
                                            mBaseTP.ListCol3Properties.WidthPercent, _
                                            Me.mName, _
                                            "b", _
                                             MakeRow1ColumnTextStyle(mBaseTP, mBaseTP.ListCol3Properties))
                If (tp.NumberOfCols > 3) Then
                    'do cols 4 of row 1
                    row_html = row_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & " style=" & Chr(34) & "width:{1}%;" & Chr(34) & _
                                                "><span id=" & Chr(34) & "{2}0{3}" & Chr(34) & " {4}></span></td>" & vbCrLf, _
                                                mBaseTP.ListCol4Properties.Row1Align, _
                                                mBaseTP.ListCol4Properties.WidthPercent, _
                                                Me.mName, _
                                                "c", _
                                                MakeRow1ColumnTextStyle(mBaseTP, mBaseTP.ListCol4Properties))
                End If
            End If
        End If
        row_html = row_html & vbTab & vbTab & "</tr>" & vbCrLf ' end the HTML table row

        ' do the other rows here
        Dim styleAlternate As Boolean = False
        Dim style2 As String = ""
        Dim styleAlternateMode As Integer = 0
        ' In alternate_colors mode the second row gets RowColor2, the third RowColor1, and so on.
        ' In top_row_only mode only row 0 is colored, and the loop writes plain <tr> rows.
        If (tp.ListRowColorMode = TPMenuBoard.ListRowColorModes.alternate_colors) Then
            ' setup the alternating table
            styleAlternate = True
            style2 = " style=" & Chr(34) & "background-color:" & ColorUtils.ColorToHTMLHex(tp.ListRowColor2) & ";" & Chr(34) & " "
        End If
        ' reset the output var
        rows_html = ""
        ' Covers rows 1 to NumberOfRows - 1, so with one row the loop does not run. Ids follow
        ' name & x & suffix; for example, row 3 column 3 is "<name>3b".
        For x = 1 To tp.NumberOfRows - 1
            If (styleAlternate = False) Then
                rows_html = rows_html & vbTab & vbTab & "<tr>" & vbCrLf
            Else
                If (styleAlternateMode) Then
                    styleAlternateMode = 0
                    rows_html = rows_html & String.Format(vbTab & vbTab & "<tr{0}>" & vbCrLf, rowcolorstyle)
                Else
                    styleAlternateMode = 1
                    rows_html = rows_html & String.Format(vbTab & vbTab & "<tr{0}>" & vbCrLf, style2)

                End If
            End If
            'Do first column of each row of data
            rows_html = rows_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & _
                                            "><span id=" & Chr(34) & "{1}{2}{3}" & Chr(34) & "{4}></span></td>" & vbCrLf, _
                                            mBaseTP.ListCol1Properties.OtherRowsAlign, _
                                            Me.mName, _
                                            x, _
                                            "", _
                                            MakeOtherRowsColumnTextStyle(mBaseTP, mBaseTP.ListCol1Properties))
            If (tp.NumberOfCols > 1) Then
                'do cols 2 of the row
                rows_html = rows_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & _
                                            "><span id=" & Chr(34) & "{1}{2}{3}" & Chr(34) & "{4}></span></td>" & vbCrLf, _
                                            mBaseTP.ListCol2Properties.OtherRowsAlign, _
                                            Me.mName, _
                                            x, _
                                            "a", _
                                             MakeOtherRowsColumnTextStyle(mBaseTP, mBaseTP.ListCol2Properties))
                If (tp.NumberOfCols > 2) Then
                    'do cols 3 of the row
                    rows_html = rows_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & _
                                                "><span id=" & Chr(34) & "{1}{2}{3}" & Chr(34) & "{4}></span></td>" & vbCrLf, _
                                                mBaseTP.ListCol3Properties.OtherRowsAlign, _
                                                Me.mName, _
                                                x, _
                                                "b", _
                                                 MakeOtherRowsColumnTextStyle(mBaseTP, mBaseTP.ListCol3Properties))
                    If (tp.NumberOfCols > 3) Then
                        'do cols 4 of the row
                        rows_html = rows_html & String.Format(vbTab & vbTab & "<td align=" & Chr(34) & "{0}" & Chr(34) & _
                                                    "><span id=" & Chr(34) & "{1}{2}{3}" & Chr(34) & "{4}></span></td>" & vbCrLf, _
                                                    mBaseTP.ListCol4Properties.OtherRowsAlign, _
                                                    Me.mName, _
                                                    x, _
                                                    "c", _
                                                    MakeOtherRowsColumnTextStyle(mBaseTP, mBaseTP.ListCol4Properties))
                    End If
                End If
            End If
            rows_html = rows_html & vbTab & vbTab & "</tr>" & vbCrLf

        Next


        ' WPC.html
        html = html.Replace("$MENU_TABLE_ROWS$", row_html & rows_html)

        ' Release the tp reference
        tp = Nothing

        Return html

    End Function

    ''' <summary>
    ''' Compute and return the header height in pixels 
    ''' (from % used in the TP).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComputeHeaderHeight() As Integer
        ' CInt rounds half to even. Example: Height 480 at 12.5% gives 60, and at 10% gives 48.
        Return CInt(Me.Height * mBaseTP.HeaderHeightPercent / 100)
    End Function

    ''' <summary>
    ''' Compute and return the footer height in pixels 
    ''' (from % used in the TP).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComputeFooterHeight() As Integer
        Return CInt(Me.Height * mBaseTP.FooterHeightPercent / 100)
    End Function

    ''' <summary>
    ''' Compare the attributes of the row1 entry fields in the TPMenuBoard to the attributes
    ''' in the row 1 data entry in the standard menu - return a string with the 
    ''' style= attributes to support the HTML OVR.
    ''' </summary>
    ''' <param name="tp">Reference to the TPMenuBoard class object</param>
    ''' <param name="ctp">The data structure containing the column attributes (in the TPMenuBoard class)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeRow1ColumnTextStyle(ByVal tp As TPMenuBoard, _
                                             ByVal ctp As TPMenuBoard.ColumnTextProperties) As String
        Dim retstr As String = ""
        Dim cssstr As String
        Dim stp As TPMenuBoard

        ' convert the font family used in the WPC row1 entries to CCS font family name
        stp = tp
        ' The row font family is converted to a CSS list before the comparison, so ListFontFamily
        ' must hold the same converted form for an equal font to be skipped.
        cssstr = ConvertFontFamilyToCSS(ctp.Row1FontFamily)
        ' Only properties that differ from the list-wide font are emitted. When none differ the
        ' result is "" and the span gets no style attribute.
        If cssstr <> stp.ListFontFamily Then
            retstr = retstr & " " & "font-family:" & cssstr & ";"
        End If
        If (ctp.Row1FontWeight <> stp.ListFontWeight) Then
            retstr = retstr & " " & "font-weight:" & ctp.Row1FontWeight & ";"
        End If
        If (ctp.Row1FontStyle <> stp.ListFontStyle) Then
            retstr = retstr & " " & "font-style:" & ctp.Row1FontStyle & ";"
        End If

        ' if there were suitable changes, then format the string for OVR 
        If retstr.Length Then
            retstr = " " & "style=" & Chr(34) & retstr & Chr(34)
        End If
        stp = Nothing

        Return retstr
    End Function

    ''' <summary>
    ''' Compare the attributes of a non-row1 entry fields in the TPMenuBoard to the attributes
    ''' in the non-row1 data entry in the standard menu - return a string with the 
    ''' style= attributes to support the HTML OVR.
    ''' </summary>
    ''' <param name="tp">Reference to the TPMenuBoard class object</param>
    ''' <param name="ctp">The data structure containing the column attributes (in the TPMenuBoard class)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeOtherRowsColumnTextStyle(ByVal tp As TPMenuBoard, _
                                             ByVal ctp As TPMenuBoard.ColumnTextProperties) As String
        Dim retstr As String = ""
        Dim cssstr As String
        Dim stp As TPMenuBoard

        ' convert the font family used in the WPC other row entries to CCS font family name
        stp = tp
        cssstr = ConvertFontFamilyToCSS(ctp.OtherRowsFontFamily)
        If cssstr <> stp.ListFontFamily Then
            retstr = retstr & " " & "font-family:" & cssstr & ";"
        End If
        If (ctp.OtherRowsFontWeight <> stp.ListFontWeight) Then
            retstr = retstr & " " & "font-weight:" & ctp.OtherRowsFontWeight & ";"
        End If
        If (ctp.OtherRowsFontStyle <> stp.ListFontStyle) Then
            retstr = retstr & " " & "font-style:" & ctp.OtherRowsFontStyle & ";"
        End If

        ' if there were suitable changes, then format the string for OVR 
        If retstr.Length Then
            retstr = " " & "style=" & Chr(34) & retstr & Chr(34)
        End If
        stp = Nothing

        Return retstr
    End Function

    ''' <summary>
    ''' Convert a font family name to a css font family name 
    ''' </summary>
    ''' <param name="font_family"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertFontFamilyToCSS(ByVal font_family As String) As String
        ' Test "Sans-Serif" before "Serif", because "Sans-Serif" also contains "Serif". The match
        ' is case-sensitive, and any other name, including an empty one, maps to "mono". A
        ' font_family of Nothing throws.
        If (font_family.Contains("Sans-Serif")) Then
            Return "Helvetica,Verdana,Arial"
        ElseIf (font_family.Contains("Serif")) Then
            Return "Times,Times New Roman"
        Else
            Return "mono"

        End If
    End Function

   
    ''' <summary>
    ''' The root element name "list" comes from the class name, and the array is flattened into
    ''' repeated &lt;item&gt; elements. Both names form the file format the script reads.
    ''' </summary>
    Public Class list
        <XmlElement("item")> _
        Public items() As item

        Public Sub New()
            'nothing needed here
        End Sub

        ' Serialize method for the program
        Public Function Serialize() As String
            Dim msOutput As MemoryStream = New MemoryStream
            Dim xwrSettings As XmlWriterSettings = New XmlWriterSettings
            Dim utf8enc As UTF8Encoding
            ' Keep Indent on: the script reads columns by childNodes index and depends on the
            ' whitespace nodes this indentation puts between elements.
            xwrSettings.NewLineChars = vbNewLine
            xwrSettings.Indent = True
            utf8enc = New UTF8Encoding
            ' A UTF8Encoding built with no arguments writes no byte order mark, so the returned
            ' string starts directly with the XML declaration.
            xwrSettings.Encoding = utf8enc
            Dim xwr As XmlWriter = XmlWriter.Create(msOutput, xwrSettings)

            Try
                Dim xser As XmlSerializer = New XmlSerializer(GetType(list))
                xser.Serialize(xwr, Me)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Throw
            End Try
            Return UTF8ByteArrayToString(msOutput.ToArray())
        End Function

        Public Shared Function DeSerialize(ByVal xmlString As String) As list
            Dim retlist As list
            Dim xser As XmlSerializer = New XmlSerializer(GetType(list))
            Dim sr As StringReader = New StringReader(xmlString)
            Try
                Dim xrSettings As New XmlReaderSettings
                ' A document carrying a DTD is rejected. That, like any parse error, lands in the
                ' Catch and yields an empty list whose items is Nothing.
                xrSettings.DtdProcessing = DtdProcessing.Prohibit
                xrSettings.XmlResolver = Nothing
                Dim xr As XmlReader = XmlReader.Create(sr, xrSettings)
                retlist = CType(xser.Deserialize(xr), list)
            Catch ex As Exception
                retlist = New list()
            End Try
            sr.Close()
            Return retlist
        End Function

        Private Function UTF8ByteArrayToString(ByVal characters() As Byte) As String
            Dim utf8 As UTF8Encoding = New UTF8Encoding
            Dim constructedString As String = utf8.GetString(characters)
            Return constructedString
        End Function

        Private Function StringToUTF8ByteArray(ByVal pXmlString As String) As Byte()
            Dim utf8 As UTF8Encoding = New UTF8Encoding
            Dim encodedString() As Byte = utf8.GetBytes(pXmlString)
            Return encodedString
        End Function

    End Class

    ''' <summary>
    ''' XmlSerializer leaves out a colN element whose field is Nothing, so an item holds only as
    ''' many column elements as its source line had fields.
    ''' </summary>
    Public Class item
        <XmlElement("col1")> _
        Public col1 As String
        <XmlElement("col2")> _
        Public col2 As String
        <XmlElement("col3")> _
        Public col3 As String
        <XmlElement("col4")> _
        Public col4 As String

        Public Sub New()
            'nothing needed here
        End Sub

    End Class

    ''' <summary>
    ''' Convert list data (strings up to 4 cols in size) into the XML format
    ''' used by the server and needed by the WPC web app. The XML data are returned
    ''' as a string. The format for this file is:<br></br>
    ''' &lt;list&gt;<br></br>
    ''' &lt;item&gt;<br></br>
    ''' &lt;col1&gt;first row, column 1 data&lt;/col1&gt;<br></br> 
    ''' &lt;col2&gt;first row, column 2 data&lt;/col2&gt;<br></br>
    ''' &lt;col3&gt;first row, column 3 data&lt;/col3&gt;<br></br>
    ''' &lt;col4&gt;first row, column 4 data&lt;/col4&gt;<br></br>
    ''' &lt;/item&gt;
    ''' ................. further items for the remaining rows .....<br></br>
    ''' &lt;/list&gt;<br></br>
    ''' The mdata is simply a vector (array) of strings that need to have up to 4 columns,
    ''' separated by commas. <br></br>
    ''' The serializer adds the XML header to the XML data, so the return value
    ''' from this function is a header line followed by the data, such as:<br></br>
    ''' &lt;?xml version="1.0" encoding="utf-8"?&gt;<br></br>
    ''' &lt;list&gt;<br></br>
    ''' &lt;item&gt;<br></br>
    ''' &lt;col1&gt;Items&lt;/col1&gt;<br></br>
    ''' &lt;col2&gt;Price&lt;/col2&gt;<br></br>
    ''' &lt;/item&gt;<br></br>
    ''' &lt;item&gt;<br></br>
    ''' &lt;col1&gt;Apple&lt;/col1&gt;<br></br>
    ''' &lt;col2&gt;.75&lt;/col2&gt;<br></br>
    ''' &lt;/item&gt;<br></br>
    ''' &lt;/list&gt;<br></br>
    ''' 
    ''' </summary>
    ''' <param name="mdata">Reference to the list of strings containing the up to 4 cols of data, separated by commas</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertMenuDataToXML(ByVal mdata As List(Of String)) As String
        ' Each string is split on commas with no quoting, so a value cannot contain a comma, and
        ' fields past the fourth are dropped. Split always returns at least one part, so col1 is
        ' always set, even to "" for an empty line. Example: "Apple,.75" gives col1 "Apple" and
        ' col2 ".75".
        Dim lst As New list()
        Dim itemlist As New List(Of item)
        Dim row As item
        Dim s() As String
        For Each str As String In mdata
            row = New item()
            s = str.Split(","c)
            If (s.Length > 0) Then
                row.col1 = s(0)
            End If
            If (s.Length > 1) Then
                row.col2 = s(1)
            End If
            If (s.Length > 2) Then
                row.col3 = s(2)
            End If
            If (s.Length > 3) Then
                row.col4 = s(3)
            End If
            itemlist.Add(row)
        Next
        ' copy to the serializable list object
        lst.items = itemlist.ToArray()
        Return lst.Serialize()
    End Function

    ''' <summary>
    ''' Read and parse menu board XML file into a string List 
    ''' </summary>
    ''' <param name="xmlstr">String containing the XML file read from a file</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function XMLToListData(ByVal xmlstr As String) As List(Of String)
        ' Every output line has exactly three commas, because col1 to col3 always add one and col4
        ' adds none. So "Apple,.75" goes in and comes back as "Apple,.75,,". Fed back to
        ' ConvertMenuDataToXML, that line then yields empty col3 and col4 elements instead of
        ' none.
        Dim lst As WPCMenuBoard.list
        Dim list_of_items As List(Of String)
        ' deserialize the XML back into a list
        lst = WPCMenuBoard.list.DeSerialize(xmlstr)
        list_of_items = New List(Of String)
        Dim itm As item
        Dim s As String
        ' items is Nothing for a list with no item elements or after a failed parse, and both give
        ' an empty result.
        If Not (IsNothing(lst.items)) Then
            For Each itm In lst.items
                s = ""
                If Not (IsNothing(itm.col1)) Then
                    s = s & itm.col1 & ","
                Else
                    s = s & ","
                End If
                If Not (IsNothing(itm.col2)) Then
                    s = s & itm.col2 & ","
                Else
                    s = s & ","
                End If
                If Not (IsNothing(itm.col3)) Then
                    s = s & itm.col3 & ","
                Else
                    s = s & ","
                End If
                If Not (IsNothing(itm.col4)) Then
                    s = s & itm.col4
                End If

                list_of_items.Add(s)
            Next
        End If
        Return list_of_items
    End Function

End Class
