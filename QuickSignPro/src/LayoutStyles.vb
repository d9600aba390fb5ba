''' <summary>
''' This class contains the ability to hold a list of StyleSheet property names that 
''' correspond to specific panel types that use StyleSheets.  It will appear that if one
''' style is selected that all of the rest would be selected even if they were already
''' set if the styleSheet is rebuilt.  To avoid having to set all of the style to the first
''' one selected I will save the properties values of the previously selected style and layout.
''' These values will be swapped back into when the same style is reselected.  This needs to
''' happen in the LayoutStyles subroutine. 
''' </summary>
''' <remarks></remarks>
Public Class LayoutStyles

  ''' <summary>
  ''' Holds property name/value pairs as a list rather than a dictionary, so entries keep their
  ''' insertion order and the same name may appear more than once. It is an instance field, so the
  ''' Shared methods below cannot reach it without an instance.
  ''' </summary>
  Dim mSavedValues As List(Of KeyValuePair(Of String, Object))
  Public Sub New()

    ' Creating the list here means every instance starts with an empty, non-Nothing list that can
    ' be added to without a null check.
    mSavedValues = New List(Of KeyValuePair(Of String, Object))()

  End Sub

  ''' <summary>
  ''' Call this Sub to populate or refresh the cStyleSheetPropertyGrid
  ''' </summary>
  ''' <param name="panelName"></param>
  ''' <remarks>
  ''' Must be called after the Panel Type is selected or CanvasDraw is called which calls 
  ''' AddSubPropertyGridOptions in cPropertyGrid.vb I think.
  ''' </remarks>
  Public Shared Sub GetStyles(ByVal panelName As String)

    ' Declared with the same shape that GetStyle returns: an ordered list of property name/value
    ' pairs.
    Dim plist As List(Of KeyValuePair(Of String, Object))

  End Sub

  ''' <summary>
  ''' Each panel type returns a List of KeyValuePair.  Use checked in the future if you
  ''' want to be able to selected more than one style.  In that case the List may have
  ''' more than one Pair.
  ''' </summary>
  ''' <param name="styleName"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Shared Function GetStyle(ByVal styleName As String, ByVal panelType As String) As List(Of KeyValuePair(Of String, Object))

    ' KeyValuePair is a structure, so each Add stores a copy of the current pair. That is why one
    ' variable can be reassigned and added over and over without earlier entries changing.
    Dim pair As KeyValuePair(Of String, Object)
    Dim pList As List(Of KeyValuePair(Of String, Object))
    ' The list is created before the Select. A panel type with no matching case, or with an empty
    ' case, therefore returns an empty list rather than Nothing.
    pList = New List(Of KeyValuePair(Of String, Object))

    ' This default pair has a Nothing key and value. Every branch overwrites it before any Add, so
    ' it never reaches the list.
    pair = New KeyValuePair(Of String, Object)

    ' Only panelType picks the branch, matched against the literal strings below. styleName plays
    ' no part in the result, so two calls with the same panelType return equal lists whatever
    ' style name is passed. Video, Text, Text Ticker, Image and Image Slide Show add nothing and
    ' yield an empty list.
    Select Case panelType

      'CLOCK
      Case "Clock"
        ' Colors are stored as Color values, while font settings are stored as plain strings such
        ' as "Medium" or "normal". A consumer must cast each Object back to the type used here.
        pair = New KeyValuePair(Of String, Object)("Background Color", Color.White)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Foreground Color", Color.Black)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Font Family", "Sans-Serif")
        pList.Add(pair)
        ' Font Size is a named size held as a string, not a point value.
        pair = New KeyValuePair(Of String, Object)("Font Size", "Medium")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Font Style", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Font Weight", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Background Image", "")
        pList.Add(pair)
        ' New Padding(0) sets all four sides to zero.
        pair = New KeyValuePair(Of String, Object)("Margins", New Padding(0))
        pList.Add(pair)
        ' Value casing is not uniform across panel types. Clock uses "Center" here while Menu
        ' Board uses "center", and the strings are kept exactly as written.
        pair = New KeyValuePair(Of String, Object)("Item Title Text Align", "Center")
        pList.Add(pair)
        ' The four-argument form is left, top, right, bottom. All zeros gives the same padding as
        ' New Padding(0) above.
        pair = New KeyValuePair(Of String, Object)("Text Padding", New Padding(0, 0, 0, 0))
        pList.Add(pair)

        'WEATHER
      Case "Current Weather"
        ' Current Weather gets only six keys, with no font size, style or weight entries. Code
        ' that reads a key not listed for a type should expect it to be absent from the list.
        pair = New KeyValuePair(Of String, Object)("Background Color", Color.Blue)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Margins", New Padding(0))
        pList.Add(pair)
        ' The integer 60 is boxed into Object, so it must be converted back to Integer when read.
        pair = New KeyValuePair(Of String, Object)("Update Minutes", 60)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Weather Feed URL", "http://internaldemo")
        pList.Add(pair)

        'VIDEO
      Case "Video"


        'TEXT
      Case "Text"


        'TEXT TICKER
      Case "Text Ticker"


        'IMAGE
      Case "Image"


        'SLIDE SHOW
      Case "Image Slide Show"


        'RSS TICKER
      Case "RSS Ticker"
        ' The RSS Ticker list groups its text settings under four prefixes: Main Title, Item
        ' Title, Description and Pub Date. Each group has the same eight suffixes, in the same
        ' order: Font Family, Font Size, Font Style, Font Weight, Text Align, Y Offset, Enable and
        ' Vertical Align.
        pair = New KeyValuePair(Of String, Object)("Background Color", Color.Gray)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Main Title Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Main Title Font Size", "Large")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Main Title Font Style", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Main Title Font Weight", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Main Title Text Align", "left")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Main Title Y Offset", 0)
        pList.Add(pair)
        ' The Enable flags differ by group. Main Title and Pub Date start False, while Item Title
        ' and Description start True.
        pair = New KeyValuePair(Of String, Object)("Main Title Enable", False)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Main Title Vertical Align", "top")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Item Title Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Item Title Font Size", "Small")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Item Title Font Style", "normal")
        pList.Add(pair)
        ' Item Title weight is "Bold" with a capital letter, unlike the lowercase "bold" used by
        ' Menu Board.
        pair = New KeyValuePair(Of String, Object)("Item Title Font Weight", "Bold")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Item Title Text Align", "left")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Item Title Y Offset", 0)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Item Title Enable", True)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Item Title Vertical Align", "top")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Description Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Description Font Size", "Small")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Description Font Style", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Description Font Weight", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Description Text Align", "left")
        pList.Add(pair)
        ' Description is the only RSS group whose Y Offset defaults to a non-zero value, 30. The
        ' other three groups use 0.
        pair = New KeyValuePair(Of String, Object)("Description Y Offset", 30)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Description Enable", True)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Description Vertical Align", "top")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Font Size", "Large")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Font Style", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Font Weight", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Text Align", "left")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Y Offset", 0)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Enable", False)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Pub Date Vertical Align", "top")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Background Image", "")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("RSS Feed URL", "http://feeds.reuters.com/reuters/topNews?format=xml")
        pList.Add(pair)
        ' Duration and Max Characters are integers, 20 and 200, stored in the same boxed form as
        ' Update Minutes.
        pair = New KeyValuePair(Of String, Object)("Duration", 20)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Margins", New Padding(0))
        pList.Add(pair)
        ' In left, top, right, bottom order this gives 5 on the left, 10 on top, 10 on the right
        ' and 0 at the bottom.
        pair = New KeyValuePair(Of String, Object)("Text Padding", New Padding(5, 10, 10, 0))
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Max Characters", 200)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Update Minutes", 60)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("User Defined Main Title", "")
        pList.Add(pair)


        'MENU BOARD
      Case "Menu Board"
        ' Menu Board has a Header group and a Footer group that mirror each other with thirteen
        ' keys each. The List group that follows carries only family, style and weight, with no
        ' size entry.
        pair = New KeyValuePair(Of String, Object)("Background Color", Color.Bisque)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Foreground Color", Color.Black)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Font Size", "Medium")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Font Style", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Font Weight", "bold")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Text Align", "center")
        pList.Add(pair)
        ' Header and Footer both default to a height percent of 15, stored as an integer.
        pair = New KeyValuePair(Of String, Object)("Header Height Percent", 15)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Enable", True)
        pList.Add(pair)
        ' Vertical Align here is "Middle", while RSS Ticker uses "top". These values are free
        ' strings, not an enumeration.
        pair = New KeyValuePair(Of String, Object)("Header Vertical Align", "Middle")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Text", "Header")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Background Color", Color.BurlyWood)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Foreground Color", Color.White)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Background Image", "")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Header Text Padding", New Padding(0))
        pList.Add(pair)

        ' The Footer keys repeat the Header suffixes in the same order, so a change to one group
        ' usually needs the matching change in the other.
        pair = New KeyValuePair(Of String, Object)("Footer Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Font Size", "Medium")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Font Style", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Font Weight", "bold")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Text Align", "center")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Height Percent", 15)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Enable", True)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Vertical Align", "Middle")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Text", "Footer")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Background Color", Color.BurlyWood)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Foreground Color", Color.White)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Background Image", "")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Footer Text Padding", New Padding(0))
        pList.Add(pair)

        ' Menu Board also takes the shared Duration, Margins and Update Minutes keys, with an
        ' empty Menu URL.
        pair = New KeyValuePair(Of String, Object)("List Font Family", "Sans-Serif")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("List Font Style", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("List Font Weight", "normal")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Duration", 20)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Margins", New Padding(0))
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Menu URL", "")
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Update Minutes", 60)
        pList.Add(pair)

        'WEATHER VERTICAL
      Case "Weather Forecast (Vertical)"
        ' The vertical and horizontal forecast lists are identical. They hold the Current Weather
        ' keys without Font Family, so an edit to one should normally be copied to the other.
        pair = New KeyValuePair(Of String, Object)("Background Color", Color.Blue)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Margins", New Padding(0))
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Update Minutes", 60)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Weather Feed URL", "http://internaldemo")
        pList.Add(pair)

        'WEATHER HORIZONTAL
      Case "Weather Forecast (Horizontal)"
        pair = New KeyValuePair(Of String, Object)("Background Color", Color.Blue)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Margins", New Padding(0))
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Update Minutes", 60)
        pList.Add(pair)
        pair = New KeyValuePair(Of String, Object)("Weather Feed URL", "http://internaldemo")
        pList.Add(pair)


    End Select

    ' Each call builds a new list with new Padding values, and Color is a value type. Callers may
    ' therefore modify the returned list without affecting later calls.
    Return pList

  End Function

End Class
