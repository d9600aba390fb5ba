' Defines a layout zone that shows an RSS feed in four text fields (main title, item title,
' description, publication date), each of which can be enabled, styled and placed at a percentage
' height within the zone. The same settings feed two outputs. AddToGraphicsPanel draws an editor
' preview with sample text. The three website entry points call GeneratedHTML, GeneratedStyles,
' GetJSComponents, GetAdditionalFileList and GetOtherAdditionalFiles to build markup, CSS, script
' components and files to ship. The HTML template, CSS selectors and script variables all key off
' the web-safe zone name, and the feed address chosen in GetJSComponents must line up with the
' file emitted by GetOtherAdditionalFiles.
Imports System.Text

Public Class LZRssFeed500
  Inherits LayoutZone
  Implements IMP500Website
  Implements IExternalReferences
  Implements IMP700Website
  Implements IWebsiteCreator
  'Private data
  Private Enum Opts
    rss_feed
    timer_ms
    main_title_font_family
    main_title_font_size
    main_title_font_weight
    main_title_font_style
    main_title_text_align
    ''' <summary>
    ''' The four Y-offset members serve as tags in AddToGraphicsPanel, sorted alongside the field
    ''' offsets so each sorted slot still knows which field it holds.
    ''' </summary>
    main_title_Y_offset
    main_title_enable
    main_title_vert_align
    item_title_font_family
    item_title_font_size
    item_title_font_weight
    item_title_font_style
    item_title_text_align
    item_title_Y_offset
    item_title_enable
    item_title_vert_align
    description_font_family
    description_font_size
    description_font_weight
    description_font_style
    description_text_align
    description_Y_offset
    description_enable
    description_vert_align
    pubdate_font_family
    pubdate_font_size
    pubdate_font_weight
    pubdate_font_style
    pubdate_text_align
    pubdate_Y_offset
    pubdate_enable
    pubdate_vert_align
    bg_image_file
    text_padding
    feed_display_option
    max_chars
    feed_update_minutes
    user_defined_main_title
    rss_data
  End Enum
  'Public data
  Public BackgroundImage As New LayoutImage
  Public BackgroundImagePadding As New LayoutPadding(0)
  ''' <summary>
  ''' Defaults to the built-in demo address, which IsDemoURL matches so the outputs ship an embedded
  ''' sample feed. An empty value switches to RSSData, and a value not starting with "http" is
  ''' treated as a local file path.
  ''' </summary>
  Public RssFeedFile As String = "http://internaldemo"
  ''' <summary>
  ''' Item update interval in milliseconds. The property grid reads it back in seconds under
  ''' "Duration", so 20500 ms appears as 20.5. It also divides the feed refresh period in
  ''' GetJSComponents, so it must not be zero.
  ''' </summary>
  Public TimerMS As Integer = 20500

  ''' <summary>
  ''' Each field keeps its own font family, size, weight, style and alignments. AdjustCoordinates
  ''' replaces these objects with converted ones, and both the CSS and the preview scale FontSize
  ''' through the converter.
  ''' </summary>
  Public MainTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
  ''' <summary>
  ''' Y offsets are percentages of the zone's inner height, which is the height minus the border on
  ''' both sides. For example, 25 on a 200-unit zone with no border puts the field 50 units down.
  ''' Fields are laid out in offset order, not in declaration order.
  ''' </summary>
  Public MainTitleYOffset As Integer = 0
  Public MainTitleEnable As Boolean = True

  Public ItemTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
  Public ItemTitleYOffset As Integer = 25
  Public ItemTitleEnable As Boolean = True

  Public DescriptionTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
  Public DescriptionYOffset As Integer = 50
  Public DescriptionEnable As Boolean = True

  Public PubDateTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
  Public PubDateYOffset As Integer = 75
  Public PubDateEnable As Boolean = True

  Public TextPadding As New LayoutPadding(0)

  ''' <summary>
  ''' Inserted into the script as the $MAXCHARS$ token.
  ''' </summary>
  Public MaxCharacters As Integer = 200
  ''' <summary>
  ''' Turned into a count of item timer ticks in GetJSComponents rather than passed as minutes.
  ''' </summary>
  Public FeedUpdateMinutes As Integer = 60

  ''' <summary>
  ''' When non-empty, replaces the "Main Title" sample text in both the HTML and the preview, but
  ''' only while the main title is enabled.
  ''' </summary>
  Public UserDefinedMainTitle As String = ""

  ''' <summary>
  ''' Written out as the feed file only when RssFeedFile is empty.
  ''' </summary>
  Public RSSData As String = ""

  Public BorderRadius As Integer = 0
  ''' <summary>
  ''' Written to CSS only when below 1, and passed to every preview panel and text block.
  ''' </summary>
  Public Opacity As Double = 1.0
  ''' <summary>
  ''' Border thickness in zone units. It shrinks the inner area used by the CSS, the preview and the
  ''' resized background image, and the CSS border is drawn in the background color.
  ''' </summary>
  Public BorderSize As Integer = 0

  Private PropList As New List(Of LayoutZoneProperty)


  ''' <summary>
  ''' Registers one descriptor per editable setting. Each descriptor name is also a Case label in
  ''' SetExtendedProperty and GetExtendedPropertyValue, so adding or renaming a setting means
  ''' changing all three places in step. GetExtendedPropertyValues reads current values through
  ''' GetExtendedPropertyValue, not from these descriptors.
  ''' </summary>
  Sub New()
    PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), BackgroundImage, "Optional background image."))
    PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), BackgroundColor, "Background color."))

    PropList.Add(New LayoutZoneProperty("RSS Url or File", "RSS Data", GetType(String), RssFeedFile, "URL to desired news brief Rss feed or file containing Rss feed data. Use http://internaldemo for demo purposes ( RSS feed data is fake)."))

    PropList.Add(New LayoutZoneProperty("Duration", "RSS Data", GetType(String), TimerMS, "Time to rotate each Rss item in seconds."))

    PropList.Add(New LayoutZoneProperty("Main Font Family", "Font Family", "Main Title Text Properties", GetType(String), MainTitleTextProperties.FontFamily, "Font to use for text."))
    PropList.Add(New LayoutZoneProperty("Main Font Size", "Font Size", "Main Title Text Properties", GetType(Integer), MainTitleTextProperties.FontSize, "Size of text in pixels."))
    PropList.Add(New LayoutZoneProperty("Main Font Style", "Font Style", "Main Title Text Properties", GetType(String), MainTitleTextProperties.FontStyle, "Font style either Normal or Italic."))
    PropList.Add(New LayoutZoneProperty("Main Font Weight", "Font Weight", "Main Title Text Properties", GetType(String), MainTitleTextProperties.FontWeight, "Font weight either Normal or Bold."))
    PropList.Add(New LayoutZoneProperty("Main Horizontal Alignment", "Horizontal Alignment", "Main Title Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), MainTitleTextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
    PropList.Add(New LayoutZoneProperty("Main Vertical Alignment", "Vertical Alignment", "Main Title Text Properties", GetType(LayoutTextProperties.VerticalAlignments), MainTitleTextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
    PropList.Add(New LayoutZoneProperty("Main Title Location", "Main Title Options", GetType(Integer), MainTitleYOffset, "Percentage of the Main Title field from top of RSS Area."))
    PropList.Add(New LayoutZoneProperty("Main Title Enable", "Main Title Options", GetType(Boolean), MainTitleEnable, "Enable or disable the Main Title field."))
    PropList.Add(New LayoutZoneProperty("User Defined Title", "Main Title Options", GetType(String), UserDefinedMainTitle, "If this is set, it will be used in place of Main Title (RSS Channel Title)."))

    PropList.Add(New LayoutZoneProperty("Item Font Family", "Font Family", "Item Title Text Properties", GetType(String), ItemTitleTextProperties.FontFamily, "Font to use for text."))
    PropList.Add(New LayoutZoneProperty("Item Font Size", "Font Size", "Item Title Text Properties", GetType(Integer), ItemTitleTextProperties.FontSize, "Size of text in pixels."))
    PropList.Add(New LayoutZoneProperty("Item Font Style", "Font Style", "Item Title Text Properties", GetType(String), ItemTitleTextProperties.FontStyle, "Font style either Normal or Italic."))
    PropList.Add(New LayoutZoneProperty("Item Font Weight", "Font Weight", "Item Title Text Properties", GetType(String), ItemTitleTextProperties.FontWeight, "Font weight either Normal or Bold."))
    PropList.Add(New LayoutZoneProperty("Item Horizontal Alignment", "Horizontal Alignment", "Item Title Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), ItemTitleTextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
    PropList.Add(New LayoutZoneProperty("Item Vertical Alignment", "Vertical Alignment", "Item Title Text Properties", GetType(LayoutTextProperties.VerticalAlignments), ItemTitleTextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
    PropList.Add(New LayoutZoneProperty("Item Title Location", "Item Title Options", GetType(Integer), ItemTitleYOffset, "Percentage of the Item Title field from top of RSS Area."))
    PropList.Add(New LayoutZoneProperty("Item Title Enable", "Item Title Options", GetType(Boolean), ItemTitleEnable, "Enable or disable the Item Title field."))

    PropList.Add(New LayoutZoneProperty("Description Font Family", "Font Family", "Description Text Properties", GetType(String), DescriptionTextProperties.FontFamily, "Font to use for text."))
    PropList.Add(New LayoutZoneProperty("Description Font Size", "Font Size", "Description Text Properties", GetType(Integer), DescriptionTextProperties.FontSize, "Size of text in pixels."))
    PropList.Add(New LayoutZoneProperty("Description Font Style", "Font Style", "Description Text Properties", GetType(String), DescriptionTextProperties.FontStyle, "Font style either Normal or Italic."))
    PropList.Add(New LayoutZoneProperty("Description Font Weight", "Font Weight", "Description Text Properties", GetType(String), DescriptionTextProperties.FontWeight, "Font weight either Normal or Bold."))
    PropList.Add(New LayoutZoneProperty("Description Horizontal Alignment", "Horizontal Alignment", "Description Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), DescriptionTextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
    PropList.Add(New LayoutZoneProperty("Description Vertical Alignment", "Vertical Alignment", "Description Text Properties", GetType(LayoutTextProperties.VerticalAlignments), DescriptionTextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
    PropList.Add(New LayoutZoneProperty("Description Location", "Description Options", GetType(Integer), DescriptionYOffset, "Percentage of the Description field from top of RSS Area."))
    PropList.Add(New LayoutZoneProperty("Description Enable", "Description Options", GetType(Boolean), DescriptionEnable, "Enable or disable the Description field."))
    PropList.Add(New LayoutZoneProperty("Maximum Characters", "Description Options", GetType(Integer), MaxCharacters, "The maximum characters to display at one time in the description field."))

    PropList.Add(New LayoutZoneProperty("Pub Date Font Family", "Font Family", "Pub Date Text Properties", GetType(String), PubDateTextProperties.FontFamily, "Font to use for text."))
    PropList.Add(New LayoutZoneProperty("Pub Date Font Size", "Font Size", "Pub Date Text Properties", GetType(Integer), PubDateTextProperties.FontSize, "Size of text in pixels."))
    PropList.Add(New LayoutZoneProperty("Pub Date Font Style", "Font Style", "Pub Date Text Properties", GetType(String), PubDateTextProperties.FontStyle, "Font style either Normal or Italic."))
    PropList.Add(New LayoutZoneProperty("Pub Date Font Weight", "Font Weight", "Pub Date Text Properties", GetType(String), PubDateTextProperties.FontWeight, "Font weight either Normal or Bold."))
    PropList.Add(New LayoutZoneProperty("Pub Date Horizontal Alignment", "Horizontal Alignment", "Pub Date Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), PubDateTextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
    PropList.Add(New LayoutZoneProperty("Pub Date Vertical Alignment", "Vertical Alignment", "Pub Date Text Properties", GetType(LayoutTextProperties.VerticalAlignments), PubDateTextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
    PropList.Add(New LayoutZoneProperty("Pub Date Location", "Pub Date Options", GetType(Integer), PubDateYOffset, "Percentage of the Pub Date field from top of RSS Area."))
    PropList.Add(New LayoutZoneProperty("Pub Date Enable", "Pub Date Options", GetType(Boolean), PubDateEnable, "Enable or disable the Pub Date field."))
    PropList.Add(New LayoutZoneProperty("Text Padding", "Overall Text Properties", GetType(LayoutPadding), TextPadding, "Padding around text."))
    PropList.Add(New LayoutZoneProperty("Text Color", "Overall Text Properties", GetType(LayoutColor), ForegroundColor, "Text color."))

    PropList.Add(New LayoutZoneProperty("Update Minutes", "RSS Data", GetType(Integer), FeedUpdateMinutes, "Time cycle to udpate the feed from server in minutes. Should generally not be less than 10 minutes."))
    PropList.Add(New LayoutZoneProperty("Custom RSS Data", "RSS Data", GetType(String), RSSData, "Custom Rss feed data. This data will be used for the feed if Rss Feed URL is blank."))
    PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), BorderRadius, "Radius of corners in pixels. (round corners) "))
    PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Opacity, "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
    PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), BorderSize, "Border size in pixels."))
  End Sub
  'Private routines
  Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
    ' Builds the CSS: one rule for the zone's outer div, then an outer-div rule and a paragraph
    ' rule for each of the four text fields in Y-offset order. Disabled fields still get both
    ' rules, with zero-sized boxes, so their selectors exist whatever the enable settings are.
    Dim top, mainTitleYpos, itemTitleYPos, descriptionYPos, pubDateYPos, left, width, height, all, lineHeight As Integer
    Dim sortArray() As Integer
    Dim sortOptions() As String
    Dim bgName As String
    Dim ccTextPadding, ccBorderPadding As LayoutPadding
    Dim sb As New StringBuilder("")

    'Border
    ccBorderPadding = New LayoutPadding(BorderSize)

    '#rss_ticker outer
    sb.AppendLine()
    ' The selector id is the web-safe zone name, the same value substituted for $WPC_NAME$ in the
    ' HTML template and the script.
    sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Me.Name)))
    sb.AppendLine("{")

    ' This image name must equal the output name produced in GetAdditionalFileList (prefix plus
    ' file name), since that is the file actually shipped.
    If Me.BackgroundImage.FileName.Length <> 0 Then
      bgName = outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName)
      sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(bgName, BackgroundColor, New LayoutPadding(0)))

    Else
      sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
    End If
    sb.AppendLine(" padding: 0px;")
    sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex))
    ' Absolute position in output pixels, taken from the zone's converted top-left corner.
    top = cc.ConvertY(Me.TopY)
    left = cc.ConvertX(Me.LeftX)
    sb.AppendLine(String.Format(" top: {0}px;", top))
    sb.AppendLine(String.Format(" left: {0}px;", left))
    sb.AppendLine(String.Format(" position: absolute;"))
    sb.AppendLine(String.Format(" display: table;"))

    ' Border thickness is converted like padding so the CSS border width is in output pixels.
    ccTextPadding = cc.ConvertPadding(ccBorderPadding)
    all = ccTextPadding.All
    If all = 0 Then
      width = cc.ConvertWidth(Me.Width)
      height = cc.ConvertHeight(Me.Height)
      sb.AppendLine(String.Format(" width: {0}px;", width))
      sb.AppendLine(String.Format(" height: {0}px;", height))
    Else
      ' CSS draws borders outside the content box, so the content shrinks by the border on each
      ' side to keep the overall box at the zone size. A 400-pixel zone with a 5-pixel border gets
      ' width 390.
      width = cc.ConvertWidth(Me.Width) - (ccTextPadding.Left + ccTextPadding.Right)
      height = cc.ConvertHeight(Me.Height) - (ccTextPadding.Top + ccTextPadding.Bottom)
      sb.AppendLine(String.Format(" width: {0}px;", width))
      sb.AppendLine(String.Format(" height: {0}px;", height))
      ' An All value of -1 takes the per-side branch with four border declarations. Any other
      ' nonzero value is emitted as one shorthand border. Both forms use the background color.
      If all = -1 Then
        sb.AppendLine(String.Format(" border-left: {0}px solid {1};", ccTextPadding.Left, BackgroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" border-right: {0}px solid {1};", ccTextPadding.Right, BackgroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" border-top: {0}px solid {1};", ccTextPadding.Top, BackgroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", ccTextPadding.Bottom, BackgroundColor.ToHTMLHex))
      Else
        sb.AppendLine(String.Format(" border: {0}px solid {1};", all, BackgroundColor.ToHTMLHex))
      End If
    End If

    If Me.BorderRadius <> 0 Then
      ' The radius is scaled with the horizontal converter.
      sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
    End If
    If Me.Opacity < 1 Then
      ' The invariant culture keeps the decimal point as ".", so 0.5 is not written as "0,5" under
      ' cultures that use a comma.
      sb.AppendLine(String.Format(" opacity: {0};", Me.Opacity.ToString(Globalization.CultureInfo.InvariantCulture)))
    End If
    sb.AppendLine("}")
    sb.AppendLine()

    'do we need to sort, sort them to make sure they are in Y order. it is possible
    'that they might get put out of order because of enable/disable
    'enable/disable them and then sort them
    itemTitleYPos = If(ItemTitleEnable, ItemTitleYOffset, -1)
    ' Disabled fields get offset -1. After sorting they come first, and enabled fields follow in
    ' ascending offset order.
    mainTitleYpos = If(MainTitleEnable, MainTitleYOffset, -1)
    descriptionYPos = If(DescriptionEnable, DescriptionYOffset, -1)
    pubDateYPos = If(PubDateEnable, PubDateYOffset, -1)

    sortArray = New Integer() {mainTitleYpos, itemTitleYPos, descriptionYPos, pubDateYPos}
    sortOptions = New String() {"mainTitle_", "itemTitle_", "description_", "pubDate_"}
    ' Array.Sort with a keys array reorders sortOptions in step with sortArray. With main 0, item
    ' 25, description disabled and pub date 75, the keys become -1, 0, 25, 75 and the ids become
    ' description_, mainTitle_, itemTitle_, pubDate_.
    Array.Sort(sortArray, sortOptions)

    'main_title
    'item_title
    'description
    'pub_date
    width = cc.ConvertWidth(Me.Width - (BorderSize * 2))
    ' Field boxes span the zone width minus the border on both sides, subtracted before
    ' conversion: Width 400 and BorderSize 5 give ConvertWidth(390). currentY stays -1 for a
    ' disabled slot.
    Dim currentY As Integer
    For i As Integer = 0 To 3
      currentY = -1
      lineHeight = 0
      Dim textblockProperties As LayoutTextProperties = Nothing
      Dim id As String = sortOptions(i)
      ' Maps each sorted id back to its text properties. The id strings must match those in
      ' sortOptions exactly, or textblockProperties stays Nothing.
      Select Case id
        Case "mainTitle_"
          textblockProperties = MainTitleTextProperties
        Case "itemTitle_"
          textblockProperties = ItemTitleTextProperties
        Case "pubDate_"
          textblockProperties = PubDateTextProperties
        Case "description_"
          textblockProperties = DescriptionTextProperties
      End Select
      If sortArray(i) <> -1 Then
        ' Converts the offset percent into zone units of the inner height, rounded to Integer on
        ' assignment. Offset 25 with Height 200 and BorderSize 0 gives 50.
        currentY = (sortArray(i) * (Me.Height - (BorderSize * 2))) / 100
        If i <> 3 Then
          lineHeight = (sortArray(i) * (Me.Height - (BorderSize * 2))) / 100 - currentY
        Else
          ' The last slot runs to the bottom of the inner area. Offset 75 on that zone gives 200 -
          ' 150 = 50.
          lineHeight = Me.Height - (BorderSize * 2) - currentY
        End If

      End If
      sb.AppendLine(String.Format("div#{0}{1}_outer", sortOptions(i), WebsiteUtil.WebSafeName(Me.Name)))
      sb.AppendLine("{")
      sb.AppendLine(" padding: 0px;")
      If currentY <> -1 Then
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertHeight(currentY)))
        sb.AppendLine(String.Format(" left: {0}px;", 0))
        sb.AppendLine(String.Format(" width: {0}px;", width))
        If i = 3 Then
          sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(lineHeight)))
        Else
          ' A box that is not last ends where the next sorted field begins. Because disabled slots
          ' hold -1 and sort first, with nonnegative offsets the slot after an enabled one is
          ' enabled too. Offsets 25 and 50 on a 200-unit inner height give 100 - 50 = 50 units
          ' before conversion, and equal offsets give height 0.
          sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(CInt((sortArray(i + 1) * (Me.Height - (BorderSize * 2))) / 100) - currentY)))
        End If

      Else
        ' A disabled field keeps its rule but gets a zero-sized box at the origin.
        sb.AppendLine(String.Format(" top: 0px;"))
        sb.AppendLine(String.Format(" left: 0px;"))
        sb.AppendLine(String.Format(" width: 0px;"))
        sb.AppendLine(String.Format(" height: 0px;"))
      End If
      sb.AppendLine(String.Format(" position: absolute;"))
      sb.AppendLine(String.Format(" display: table;"))
      sb.AppendLine("}")
      sb.AppendLine()

      ' Paragraph rule for the field's text. The id is the slot prefix plus the zone name, for
      ' example "itemTitle_" followed by the web-safe name.
      sb.AppendLine(String.Format("p#{0}{1}", sortOptions(i), WebsiteUtil.WebSafeName(Me.Name)))
      sb.AppendLine()
      sb.AppendLine("{")
      ' TextPadding applies inside every field paragraph, while the border is applied only on the
      ' zone's outer div.
      sb.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
      ' table-cell inside an outer div displayed as a table is what lets vertical-align position
      ' the text within the field's box.
      sb.AppendLine(" display: table-cell;")
      sb.AppendLine(String.Format(" text-align: {0};", LayoutTextProperties.HorizontalAlignmentToString(textblockProperties.AlignHoriz)))
      sb.AppendLine(String.Format(" vertical-align: {0};", LayoutTextProperties.VerticalAlignmentToString(textblockProperties.AlignVert)))
      sb.AppendLine(String.Format(" font-family: {0};", textblockProperties.FontFamily))
      ' Font size is scaled with the height converter so text follows the output's vertical scale.
      sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(textblockProperties.FontSize)))
      sb.AppendLine(String.Format(" font-weight: {0};", textblockProperties.FontWeight))
      sb.AppendLine(String.Format(" font-style: {0};", textblockProperties.FontStyle))
      sb.AppendLine("}")
      sb.AppendLine()
    Next

    Return sb.ToString
  End Function

  ''' <summary>
  ''' Loads the embedded HTML template and substitutes the zone name and each field's sample text. A
  ''' disabled field's token is replaced with empty text. String.Replace swaps every occurrence of a
  ''' token, so a token can appear more than once in the template.
  ''' </summary>
  Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String

    Dim filename As String
    Dim fileext As String

    Dim mainTitleText As String = ""
    Dim itemTitleText As String = ""
    Dim pubDateText As String = ""
    Dim descriptionText As String = ""

    Dim wpc_name As String
    Dim wpc_text As String = ""
    Dim width, height, top, left As Integer

    wpc_name = WebsiteUtil.WebSafeName(Me.Name)

    width = cc.ConvertWidth(Me.Width)
    height = cc.ConvertHeight(Me.Height)
    top = cc.ConvertY(Me.TopY)
    left = cc.ConvertX(Me.LeftX)

    filename = "rss_ticker2_html.txt"
    fileext = ""
    wpc_text = EmbeddedResource.GetFile(filename, fileext)

    ' The same web-safe name is used for the CSS ids and the script variable suffixes, which keeps
    ' the three outputs tied together.
    wpc_text = wpc_text.Replace("$WPC_NAME$", wpc_name)

    If MainTitleEnable Then
      mainTitleText = "Main Title"
      ' The user-defined title overrides the sample text only inside the enabled branch.
      If UserDefinedMainTitle.Length <> 0 Then
        mainTitleText = UserDefinedMainTitle
      End If
      wpc_text = wpc_text.Replace("$TEXT_MAIN$", mainTitleText)
    Else
      wpc_text = wpc_text.Replace("$TEXT_MAIN$", "")
    End If

    If ItemTitleEnable Then
      itemTitleText = "Item Title"
      wpc_text = wpc_text.Replace("$TEXT_ITEM$", itemTitleText)
    Else
      wpc_text = wpc_text.Replace("$TEXT_ITEM$", "")
    End If
    If DescriptionEnable Then
      descriptionText = "Description"
      wpc_text = wpc_text.Replace("$TEXT_DESCRIPTION$", descriptionText)
    Else
      wpc_text = wpc_text.Replace("$TEXT_DESCRIPTION$", "")
    End If

    If PubDateEnable Then
      pubDateText = "Pub Date"
      wpc_text = wpc_text.Replace("$TEXT_PUBDATE$", pubDateText)
    Else
      wpc_text = wpc_text.Replace("$TEXT_PUBDATE$", "")
    End If

    Return wpc_text

  End Function

  ''' <summary>
  ''' Lists the feed files to ship beside the page, chosen by RssFeedFile. An empty value writes
  ''' RSSData to prefix plus zone name plus ".xml". The demo address ships the embedded topNews.xml
  ''' under the prefix. Any other value starting with "http" adds nothing, and anything else is
  ''' copied from its path as prefix plus file name. These names must stay in step with the feedUrl
  ''' chosen in GetJSComponents.
  ''' </summary>
  Private Function GetOtherAdditionalFiles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
    Dim webFiles As New List(Of WebFile)
    Dim tmpWF As WebFile
    Dim fileName As String = ""

    If RssFeedFile.Length = 0 Then
      'write out feed file. it could be empty file since so its contents can be updated later.
      fileName = outputFilePrefix & WebsiteUtil.WebSafeName(Name) & ".xml"
      tmpWF = WebFile.CreateStringDataWebFile(fileName, Me.RSSData)
      webFiles.Add(tmpWF)
    ElseIf RssFeedFile.StartsWith("http") Then
      ' if link start with http:// then read rss feed for each layout
      ' to prevent cross domain css-violations
      If IsDemoURL() Then
        Dim filter As String = "topNews.xml"
        Dim topNewText As String
        Dim fileext As String = ""
        topNewText = EmbeddedResource.GetFile(filter, fileext)
        fileName = outputFilePrefix & "topNews.xml"
        tmpWF = WebFile.CreateStringDataWebFile(fileName, topNewText)
        webFiles.Add(tmpWF)
      End If
    ElseIf RssFeedFile.Length <> 0 Then
      ' For example, C:\feeds\news.xml with prefix "z1_" becomes "z1_news.xml".
      fileName = outputFilePrefix & System.IO.Path.GetFileName(RssFeedFile)
      tmpWF = WebFile.CreateWebFile(RssFeedFile, fileName)
      webFiles.Add(tmpWF)
    End If

    Return webFiles

  End Function

  ''' <summary>
  ''' Builds the script pieces for the zone: a request chain, a one-shot timer that calls getFeed_
  ''' plus the zone name after 5500 ms, shared variables, and the embedded script with its tokens
  ''' filled in. Every variable name carries the zone name, so several feed zones on one page keep
  ''' separate state.
  ''' </summary>
  Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)
    Dim jsList As New List(Of JSComponent)
    Dim shv As JSCSharedVars
    Dim t As JSCTimer
    Dim jsf As JSCFunctions
    Dim filename, feedUrl As String
    Dim code As String
    Dim fileext As String = ""
    Dim wpc_name As String
    Dim feedUpdateCount, shortIntervalCount As Integer
    Dim chain As JSCXMLRequestChain

    wpc_name = WebsiteUtil.WebSafeName(Me.Name)

    chain = New JSCXMLRequestChain
    jsList.Add(chain)

    t = New JSCTimer
    t.HandlerName = "getFeed_" & wpc_name
    t.TimerMS = 5500
    t.OneTime = True
    jsList.Add(t)

    shv = New JSCSharedVars
    shv.AddVar("currentItem_" & wpc_name, "0")
    shv.AddVar("pgCount_" & wpc_name, "0")
    shv.AddVar("pgStart_" & wpc_name, "0")
    shv.AddVar("resp_valid_" & wpc_name, "false")
    shv.AddVar("feedCounter_" & wpc_name, "0")
    shv.AddVar("root_" & wpc_name, "null")
    shv.AddVar("channels_" & wpc_name, "null")
    shv.AddVar("items_" & wpc_name, "null")
    shv.AddVar(wpc_name & "_Minute", "true")
    shv.AddVar(wpc_name & "_first_call", "false")
    ' Each enable flag becomes a JavaScript literal, true or false, written as text.
    If MainTitleEnable Then
      shv.AddVar("bMainTitle_" + wpc_name, "true")
    Else
      shv.AddVar("bMainTitle_" + wpc_name, "false")
    End If
    If ItemTitleEnable Then
      shv.AddVar("bItemTitle_" + wpc_name, "true")
    Else
      shv.AddVar("bItemTitle_" + wpc_name, "false")
    End If
    If DescriptionEnable Then
      shv.AddVar("bDescription_" + wpc_name, "true")
    Else
      shv.AddVar("bDescription_" + wpc_name, "false")
    End If
    If PubDateEnable Then
      shv.AddVar("bPubDate_" + wpc_name, "true")
    Else
      shv.AddVar("bPubDate_" + wpc_name, "false")
    End If
    jsList.Add(shv)

    jsf = New JSCFunctions()
    filename = "rss_ticker2_js.txt"
    code = EmbeddedResource.GetFile(filename, fileext)

    feedUrl = Me.RssFeedFile
    ' StartsWith is case-sensitive and also accepts "https". An http address other than the demo
    ' is passed to the script unchanged.
    If Me.RssFeedFile.StartsWith("http") Then
      If IsDemoURL() Then
        'it is safe to release the original rss_feed file here
        feedUrl = outputFilePrefix & "topNews.xml"
      End If
    ElseIf feedUrl.Length = 0 Then
      ' An empty feed location points at the file GetOtherAdditionalFiles writes from RSSData.
      feedUrl = outputFilePrefix & wpc_name & ".xml"
    Else
      feedUrl = outputFilePrefix & System.IO.Path.GetFileName(feedUrl)
    End If

    code = code.Replace("$WPC_NAME$", wpc_name)
    code = code.Replace("$RSS_URL$", feedUrl)
    ' Integer arguments are converted to their string form for Replace, so 3 becomes "3".
    code = code.Replace("$FEED_RETRIES$", 3)
    shortIntervalCount = 5
    ' Computes the number of item timer ticks per feed refresh: seconds in the refresh period
    ' divided by seconds per item. With the defaults, 3600 / 20.5 = 175.6, stored as 176. A
    ' TimerMS of 0 makes the quotient infinite, and the conversion to Integer throws.
    feedUpdateCount = 60 * Me.FeedUpdateMinutes
    feedUpdateCount = feedUpdateCount / (Me.TimerMS / 1000)
    code = code.Replace("$SHORT_RESET$", shortIntervalCount)
    code = code.Replace("$FEED_RESET$", feedUpdateCount)
    code = code.Replace("$MAXCHARS$", Me.MaxCharacters.ToString)
    ' TimerMS goes in as milliseconds, unlike the seconds shown for "Duration".
    code = code.Replace("$UPDATE_MS$", Me.TimerMS)

    jsf.AppendCode(code)
    jsList.Add(jsf)

    Return jsList
  End Function

  Private Function IsDemoURL() As Boolean
    If String.Compare(Me.RssFeedFile, "http://internaldemo", True) = 0 Then
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Draws the editor preview: a background panel (with the image when one is set) plus one text
  ''' block per enabled field, stacked by Y offset and filled with sample text. Unlike
  ''' GeneratedStyles, disabled fields are left out of the sort entirely, so the lists hold between
  ''' zero and four entries.
  ''' </summary>
  Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
    Dim top, left, width, height, bw, radius As Integer
    Dim txtPadding As LayoutPadding
    Dim tmpList As New List(Of Integer)
    Dim sortArray() As Integer
    Dim optList As New List(Of Opts)
    Dim opt As Opts
    Dim sortOptions() As Opts

    '#rss_ticker outer
    left = cc.ConvertX(Me.LeftX)
    top = cc.ConvertY(Me.TopY)
    height = cc.ConvertHeight(Me.Height)
    width = cc.ConvertWidth(Me.Width)
    txtPadding = cc.ConvertPadding(Me.TextPadding)
    bw = cc.ConvertWidth(Me.BorderSize)
    radius = cc.ConvertWidth(Me.BorderRadius)

    If bw <> 0 Then
      txtPadding.Left += bw
      txtPadding.Top += bw
      txtPadding.Right += bw
      txtPadding.Bottom += bw
    End If

    If Me.BackgroundImage.FileName.Length <> 0 Then
      ' The image is stretched to the full zone width and height and centered, with the border,
      ' radius and opacity applied to the panel.
      gp.AddImagePanelWithBorder(left, top, width, height, Me.BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor, radius, bw, Me.Opacity)
    Else
      gp.AddPanelWithBorder(left, top, width, height, Me.BackgroundColor.ToSystemColor, radius, bw, Me.Opacity)
    End If

    'do we need to sort, sort them to make sure they are in Y order. it is possible
    'that they might get put out of order because of enable/disable
    'enable/disable them and then sort them
    If MainTitleEnable Then
      ' Offsets and Opts tags are added in pairs so the two lists stay index-aligned for the sort.
      tmpList.Add(MainTitleYOffset)
      optList.Add(Opts.main_title_Y_offset)
    End If
    If ItemTitleEnable Then
      tmpList.Add(ItemTitleYOffset)
      optList.Add(Opts.item_title_Y_offset)
    End If
    If DescriptionEnable Then
      tmpList.Add(Me.DescriptionYOffset)
      optList.Add(Opts.description_Y_offset)
    End If
    If PubDateEnable Then
      tmpList.Add(Me.PubDateYOffset)
      optList.Add(Opts.pubdate_Y_offset)
    End If

    sortArray = tmpList.ToArray
    sortOptions = optList.ToArray
    ' Sorting with keys and items keeps each tag with its offset. Array.Sort is not stable, so
    ' fields with equal offsets have no fixed order.
    Array.Sort(sortArray, sortOptions)

    Dim mainTextPadding As LayoutPadding
    Dim mainTitleOffset As Integer
    ' Arrays cover indices 0 to 3, one slot per possible field.
    Dim tmpHeight, tmpWidth, boxHeightArray(3), boxHeight As Integer
    Dim displayText(3) As String
    Dim listTextProperties(3) As LayoutTextProperties
    Dim count, totalItems As Integer

    mainTextPadding = Me.TextPadding.ConvertCoordinates(cc)
    ' The border width pads the text on the left and right, and later shifts each block down by
    ' one border width.
    mainTitleOffset = cc.ConvertWidth(Me.BorderSize)
    mainTextPadding.Left += mainTitleOffset
    mainTextPadding.Right += mainTitleOffset

    ' text block
    tmpHeight = cc.ConvertHeight(Me.Height) - (mainTitleOffset * 2)
    tmpWidth = cc.ConvertWidth(Me.Width)

    ' Block tops below are percentages of tmpHeight, the converted height minus the border above
    ' and below.
    count = 0
    For Each opt In sortOptions
      Select Case opt
        Case Opts.item_title_Y_offset
          listTextProperties(count) = ItemTitleTextProperties.ConvertCoordinates(cc)
          displayText(count) = "Item Title"
          ' Block top within the inner area: 25 percent of 200 pixels is 50.
          boxHeightArray(count) = (tmpHeight * ItemTitleYOffset) / 100
        Case Opts.description_Y_offset
          listTextProperties(count) = DescriptionTextProperties.ConvertCoordinates(cc)
          displayText(count) = "Description text"
          boxHeightArray(count) = (tmpHeight * DescriptionYOffset) / 100
        Case Opts.pubdate_Y_offset
          listTextProperties(count) = PubDateTextProperties.ConvertCoordinates(cc)
          ' A fixed sample date string stands in for feed content in the preview.
          displayText(count) = "Fri, 30 Apr 2010 10:21:05"
          boxHeightArray(count) = (tmpHeight * PubDateYOffset) / 100
        Case Opts.main_title_Y_offset
          listTextProperties(count) = MainTitleTextProperties.ConvertCoordinates(cc)
          If UserDefinedMainTitle.Length <> 0 Then
            displayText(count) = UserDefinedMainTitle
          Else
            displayText(count) = "Main Title"
          End If
          boxHeightArray(count) = (tmpHeight * MainTitleYOffset) / 100
      End Select
      count += 1
    Next opt
    totalItems = sortOptions.Length
    count = 0
    boxHeight = 0
    For Each opt In sortOptions
      If count < totalItems - 1 Then
        ' Each block extends to the next sorted block's top, and the last one extends to the
        ' bottom of the inner area. Offsets 0, 25, 50, 75 on 200 pixels give four 50-pixel blocks.
        boxHeight = boxHeightArray(count + 1) - boxHeightArray(count)
      Else
        boxHeight = tmpHeight - boxHeightArray(count)
      End If
      ' The block top adds the zone top and one border width. The block background is transparent
      ' so the panel underneath shows through.
      gp.AddTextBlockWithOpacity(left, boxHeightArray(count) + top + mainTitleOffset, tmpWidth, boxHeight, Me.ForegroundColor, LayoutColor.TransparentColor, displayText(count), listTextProperties(count), mainTextPadding, True, Me.Opacity)
      count += 1
    Next opt
  End Sub

  ''' <summary>
  ''' Assembles HTML, CSS, script components and files for the MP500 target. The background image
  ''' file, if any, is listed before the feed file.
  ''' </summary>
  Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
    Dim ws As New MP500Website.WebsiteComponents

    ws.htmlText = GeneratedHTML(cc, outputFilePrefix)
    ws.styles = GeneratedStyles(cc, outputFilePrefix)
    ws.JSComponents = GetJSComponents(outputFilePrefix)
    ws.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
    ws.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

    Return ws
  End Function

  ''' <summary>
  ''' Ships the background image resized to the area inside the border: Height 200 with BorderSize 5
  ''' is resized to ConvertHeight(190). The output name is prefix plus file name, matching the CSS
  ''' written in GeneratedStyles. Without an image the list is empty.
  ''' </summary>
  Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
    Dim webFiles As New List(Of WebFile)
    Dim ccBorderPadding As New LayoutPadding(BorderSize)
    If BackgroundImage.FileName.Length <> 0 Then
      Dim resizeHeight As Integer
      Dim resizeWidth As Integer
      Dim fileName As String
      Dim tmpWF As WebFile

      ' When All is 0, nothing is subtracted and the image takes the full converted zone size.
      If ccBorderPadding.All <> 0 Then
        resizeHeight = cc.ConvertHeight(Me.Height - (ccBorderPadding.Top + ccBorderPadding.Bottom))
        resizeWidth = cc.ConvertWidth(Me.Width - (ccBorderPadding.Left + ccBorderPadding.Right))
      Else
        resizeHeight = cc.ConvertHeight(Me.Height)
        resizeWidth = cc.ConvertWidth(Me.Width)
      End If

      fileName = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
      tmpWF = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, fileName, resizeHeight, resizeWidth)
      webFiles.Add(tmpWF)
    End If
    Return webFiles
  End Function

  ''' <summary>
  ''' Reports the background image path under the key "BackgroundImage", the same key SetExternalRef
  ''' accepts back.
  ''' </summary>
  Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
    Dim tmpList As New List(Of ExternalFileRef)

    If Me.BackgroundImage.FileName.Length <> 0 Then
      Dim fref As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
      tmpList.Add(fref)
    End If

    Return tmpList
  End Function

  ''' <summary>
  ''' Any reference name other than "BackgroundImage" is ignored.
  ''' </summary>
  Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
    If efr.Name = "BackgroundImage" Then
      Me.BackgroundImage.FileName = efr.FileName
    End If
  End Sub

  ''' <summary>
  ''' Performs the same assembly as the MP500 entry point, for the MP700 target.
  ''' </summary>
  Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
    Dim ws As New MP700Website.WebsiteComponents

    ws.htmlText = GeneratedHTML(cc, outputFilePrefix)
    ws.styles = GeneratedStyles(cc, outputFilePrefix)
    ws.JSComponents = GetJSComponents(outputFilePrefix)
    ws.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
    ws.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

    Return ws
  End Function

  ''' <summary>
  ''' Rescales stored geometry after the base class does its own. The padding and text property
  ''' fields are replaced by the values ConvertCoordinates returns. The Y offsets are percentages
  ''' and are not changed.
  ''' </summary>
  Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
    MyBase.AdjustCoordinates(cc)
    Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
    Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)

    Me.MainTitleTextProperties = Me.MainTitleTextProperties.ConvertCoordinates(cc)
    Me.ItemTitleTextProperties = Me.ItemTitleTextProperties.ConvertCoordinates(cc)
    Me.PubDateTextProperties = Me.PubDateTextProperties.ConvertCoordinates(cc)
    Me.DescriptionTextProperties = Me.DescriptionTextProperties.ConvertCoordinates(cc)

  End Sub

  Public Overrides Function SupportsExtendedProperties() As Boolean
    Return True
  End Function
  ''' <summary>
  ''' Applies one edited setting by its descriptor name, and unknown names are ignored. "Duration"
  ''' arrives in seconds and is stored in milliseconds, so 20.5 becomes 20500. Alignment values are
  ''' stored through CInt into the enum fields.
  ''' </summary>
  Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
    Select Case name
      Case "Background Image"
        BackgroundImage = DirectCast(value, LayoutImage)
      Case "Background Color"
        BackgroundColor = DirectCast(value, LayoutColor)
      Case "RSS Url or File"
        RssFeedFile = CStr(value)
      Case "Duration"
        TimerMS = CInt(value * 1000)

      Case "Main Font Family"
        MainTitleTextProperties.FontFamily = CStr(value)
      Case "Main Font Size"
        MainTitleTextProperties.FontSize = CInt(value)
      Case "Main Font Style"
        MainTitleTextProperties.FontStyle = CStr(value)
      Case "Main Font Weight"
        MainTitleTextProperties.FontWeight = CStr(value)
      Case "Main Horizontal Alignment"
        MainTitleTextProperties.AlignHoriz = CInt(value)
      Case "Main Vertical Alignment"
        MainTitleTextProperties.AlignVert = CInt(value)
      Case "Main Title Location"
        ' Location, radius, opacity and border values are assigned from Object without an explicit
        ' cast and rely on implicit conversion.
        MainTitleYOffset = value
      Case "Main Title Enable"
        MainTitleEnable = CBool(value)
      Case "User Defined Title"
        UserDefinedMainTitle = CStr(value)

      Case "Item Font Family"
        ItemTitleTextProperties.FontFamily = CStr(value)
      Case "Item Font Size"
        ItemTitleTextProperties.FontSize = CInt(value)
      Case "Item Font Style"
        ItemTitleTextProperties.FontStyle = CStr(value)
      Case "Item Font Weight"
        ItemTitleTextProperties.FontWeight = CStr(value)
      Case "Item Horizontal Alignment"
        ItemTitleTextProperties.AlignHoriz = CInt(value)
      Case "Item Vertical Alignment"
        ItemTitleTextProperties.AlignVert = CInt(value)
      Case "Item Title Location"
        ItemTitleYOffset = value
      Case "Item Title Enable"
        ItemTitleEnable = CBool(value)

      Case "Description Font Family"
        DescriptionTextProperties.FontFamily = CStr(value)
      Case "Description Font Size"
        DescriptionTextProperties.FontSize = CInt(value)
      Case "Description Font Style"
        DescriptionTextProperties.FontStyle = CStr(value)
      Case "Description Font Weight"
        DescriptionTextProperties.FontWeight = CStr(value)
      Case "Description Horizontal Alignment"
        DescriptionTextProperties.AlignHoriz = CInt(value)
      Case "Description Vertical Alignment"
        DescriptionTextProperties.AlignVert = CInt(value)
      Case "Description Location"
        DescriptionYOffset = value
      Case "Description Enable"
        DescriptionEnable = CBool(value)
      Case "Maximum Characters"
        MaxCharacters = CInt(value)

      Case "Pub Date Font Family"
        PubDateTextProperties.FontFamily = CStr(value)
      Case "Pub Date Font Size"
        PubDateTextProperties.FontSize = CInt(value)
      Case "Pub Date Font Style"
        PubDateTextProperties.FontStyle = CStr(value)
      Case "Pub Date Font Weight"
        PubDateTextProperties.FontWeight = CStr(value)
      Case "Pub Date Horizontal Alignment"
        PubDateTextProperties.AlignHoriz = CInt(value)
      Case "Pub Date Vertical Alignment"
        PubDateTextProperties.AlignVert = CInt(value)
      Case "Pub Date Location"
        PubDateYOffset = value
      Case "Pub Date Enable"
        PubDateEnable = CBool(value)
      Case "Text Padding"
        TextPadding = DirectCast(value, LayoutPadding)
      Case "Text Color"
        ForegroundColor = DirectCast(value, LayoutColor)
      Case "Update Minutes"
        FeedUpdateMinutes = CInt(value)
      Case "Custom RSS Data"
        RSSData = CStr(value)
      Case "Border Radius"
        BorderRadius = value
      Case "Opacity"
        Opacity = value
      Case "Border Size"
        BorderSize = value
    End Select
  End Sub

  ''' <summary>
  ''' Returns the list built in the constructor itself, so changes a caller makes to it alter this
  ''' zone's descriptors.
  ''' </summary>
  Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of LayoutZoneProperty)
    Return PropList
  End Function

  ''' <summary>
  ''' Pairs each descriptor name with its current value. A name with no Case in
  ''' GetExtendedPropertyValue yields Nothing and is left out, and Dictionary.Add throws if two
  ''' descriptors share a name.
  ''' </summary>
  Public Overrides Function GetExtendedPropertyValues() As System.Collections.Generic.Dictionary(Of String, Object)
    Dim dictionary As New Dictionary(Of String, Object)
    Dim value As Object
    For Each prop As LayoutZoneProperty In PropList
      value = GetExtendedPropertyValue(prop.Name)
      If Not IsNothing(value) Then
        dictionary.Add(prop.Name, value)
      End If
    Next
    Return dictionary
  End Function

  ''' <summary>
  ''' Reverse of SetExtendedProperty. "Duration" is reported in seconds as a Double, so 20500 ms
  ''' gives 20.5. Unknown names return Nothing.
  ''' </summary>
  Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
    Dim value As Object = Nothing
    Select Case name
      Case "Background Image"
        value = BackgroundImage
      Case "Background Color"
        value = BackgroundColor
      Case "RSS Url or File"
        value = RssFeedFile
      Case "Duration"
        value = TimerMS / 1000

      Case "Main Font Family"
        value = MainTitleTextProperties.FontFamily
      Case "Main Font Size"
        value = MainTitleTextProperties.FontSize
      Case "Main Font Style"
        value = MainTitleTextProperties.FontStyle
      Case "Main Font Weight"
        value = MainTitleTextProperties.FontWeight
      Case "Main Horizontal Alignment"
        value = MainTitleTextProperties.AlignHoriz
      Case "Main Vertical Alignment"
        value = MainTitleTextProperties.AlignVert
      Case "Main Title Location"
        value = MainTitleYOffset
      Case "Main Title Enable"
        value = MainTitleEnable
      Case "User Defined Title"
        value = UserDefinedMainTitle

      Case "Item Font Family"
        value = ItemTitleTextProperties.FontFamily
      Case "Item Font Size"
        value = ItemTitleTextProperties.FontSize
      Case "Item Font Style"
        value = ItemTitleTextProperties.FontStyle
      Case "Item Font Weight"
        value = ItemTitleTextProperties.FontWeight
      Case "Item Horizontal Alignment"
        value = ItemTitleTextProperties.AlignHoriz
      Case "Item Vertical Alignment"
        value = ItemTitleTextProperties.AlignVert
      Case "Item Title Location"
        value = ItemTitleYOffset
      Case "Item Title Enable"
        value = ItemTitleEnable

      Case "Description Font Family"
        value = DescriptionTextProperties.FontFamily
      Case "Description Font Size"
        value = DescriptionTextProperties.FontSize
      Case "Description Font Style"
        value = DescriptionTextProperties.FontStyle
      Case "Description Font Weight"
        value = DescriptionTextProperties.FontWeight
      Case "Description Horizontal Alignment"
        value = DescriptionTextProperties.AlignHoriz
      Case "Description Vertical Alignment"
        value = DescriptionTextProperties.AlignVert
      Case "Description Location"
        value = DescriptionYOffset
      Case "Description Enable"
        value = DescriptionEnable
      Case "Maximum Characters"
        value = MaxCharacters

      Case "Pub Date Font Family"
        value = PubDateTextProperties.FontFamily
      Case "Pub Date Font Size"
        value = PubDateTextProperties.FontSize
      Case "Pub Date Font Style"
        value = PubDateTextProperties.FontStyle
      Case "Pub Date Font Weight"
        value = PubDateTextProperties.FontWeight
      Case "Pub Date Horizontal Alignment"
        value = PubDateTextProperties.AlignHoriz
      Case "Pub Date Vertical Alignment"
        value = PubDateTextProperties.AlignVert
      Case "Pub Date Location"
        value = PubDateYOffset
      Case "Pub Date Enable"
        value = PubDateEnable
      Case "Text Padding"
        value = TextPadding
      Case "Text Color"
        value = ForegroundColor
      Case "Update Minutes"
        value = FeedUpdateMinutes
      Case "Custom RSS Data"
        value = RSSData
      Case "Border Radius"
        value = BorderRadius
      Case "Opacity"
        value = Opacity
      Case "Border Size"
        value = BorderSize
    End Select
    Return value
  End Function

  ''' <summary>
  ''' Performs the same assembly as the MP500 and MP700 entry points, for the website creator
  ''' interface.
  ''' </summary>
  Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
    Dim ws As New WebsiteComponents

    ws.htmlText = GeneratedHTML(cc, outputFilePrefix)
    ws.styles = GeneratedStyles(cc, outputFilePrefix)
    ws.JSComponents = GetJSComponents(outputFilePrefix)
    ws.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
    ws.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

    Return ws
  End Function

End Class
