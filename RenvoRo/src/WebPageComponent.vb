''' <summary>
''' Base class for page components that render themselves as HTML from a template containing $NAME$
''' placeholders. Every setting lives in a dictionary of WPCOption entries keyed by an enum member's
''' name. Typed properties here and in subclasses read and write each entry's desired value, and
''' HTMLSimpleSubstitution writes each entry that has an HtmlID into the template. The constructor
''' registers six built-in options for size, position and colors, before a subclass constructor adds
''' its own and sets mHTMLText. Subclasses override GeneratedHTML, GeneratedStyles, GetJSComponents
''' and GetAdditionalFileList, whose base versions return empty results.
''' </summary>
Public MustInherit Class WebPageComponent

#Region "Properties"
    Protected mMargin As Padding
    ''' <summary>
    ''' The Margin around the WPC (the distance between adjacent WPCs).  
    ''' This is the distance from where the asker asked for the WPC until the 
    ''' actual presence of the WPC
    ''' This property is undefined for a WPCStatic element
    ''' </summary>
    Public Property Margin() As Padding
        Get
            Return mMargin
        End Get
        Set(ByVal value As Padding)
            mMargin = value
        End Set
    End Property

    Protected mPadding As Padding
    ''' <summary>
    ''' The Padding around the WPC again, (as with HTML), margins are for 
    ''' separating elements from each other while the padding is for 
    ''' separating the contents of a WPC from its containing box
    ''' This property is undefined for a WPCStatic element
    ''' </summary>
    Public Property Padding() As Padding
        Get
            Return mPadding
        End Get
        Set(ByVal value As Padding)
            mPadding = value
        End Set
    End Property

    Protected mName As String
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
#End Region

#Region "Option Implementation"
    Protected Enum BuiltInOpts
        width
        height
        topY
        leftX
        background_color
        foreground_color
    End Enum

    ''' <summary>
    ''' One named setting: OptionID is the dictionary key and DefaultVal the value
    ''' SetOptionToDefault restores. DesiredVal is the current value, and HtmlID is the placeholder
    ''' name without dollar signs, or empty to keep the option out of substitution.
    ''' </summary>
    Protected Class WPCOption
        Public OptionID As String = ""
        Public DefaultVal As Object = Nothing
        Public DesiredVal As Object = Nothing
        Public HtmlID As String = ""

        Public Sub New(ByVal option_ID As String, Optional ByVal html_ID As String = "", Optional ByVal default_val As Object = Nothing, Optional ByVal desired_val As Object = Nothing)
            OptionID = option_ID
            DefaultVal = default_val
            DesiredVal = desired_val
            HtmlID = html_ID
        End Sub
    End Class

    Public Property Width() As Integer
        Get
            ' Numbers are stored as strings so substitution can cast them directly, and
            ' Convert.ToInt32 parses them back; e.g. Width = 320 stores "320". A missing value
            ' reads as 0.
            Return Convert.ToInt32(GetOptionValue(BuiltInOpts.width.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(BuiltInOpts.width.ToString, Convert.ToString(value))
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return Convert.ToInt32(GetOptionValue(BuiltInOpts.height.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(BuiltInOpts.height.ToString, Convert.ToString(value))
        End Set
    End Property

    Public Property TopY() As Integer
        Get
            Return Convert.ToInt32(GetOptionValue(BuiltInOpts.topY.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(BuiltInOpts.topY.ToString, Convert.ToString(value))
        End Set
    End Property

    Public Property LeftX() As Integer
        Get
            Return Convert.ToInt32(GetOptionValue(BuiltInOpts.leftX.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(BuiltInOpts.leftX.ToString, Convert.ToString(value))
        End Set
    End Property

    Public Property BackgroundColor() As Drawing.Color
        Get
            ' Colors are kept in ColorUtils' serialized form and turned into HTML hex only when
            ' substituted or rendered.
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(BuiltInOpts.background_color.ToString)))
        End Get
        Set(ByVal value As Drawing.Color)
            Dim colorstring As String = ColorUtils.SerializeColor(value)
            SetOption(BuiltInOpts.background_color.ToString, colorstring)
        End Set
    End Property

    Public Property ForegroundColor() As Drawing.Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(BuiltInOpts.foreground_color.ToString)))
        End Get
        Set(ByVal value As Drawing.Color)
            Dim colorstring As String = ColorUtils.SerializeColor(value)
            SetOption(BuiltInOpts.foreground_color.ToString, colorstring)
        End Set
    End Property
#End Region

#Region "Output to User"
    ''' <summary>
    ''' This template is filled by HTMLSimpleSubstitution and by each subclass's GeneratedHTML;
    ''' subclass constructors assign it after MyBase.New.
    ''' </summary>
    Protected mHTMLText As String
    Public Overridable Function GeneratedHTML() As String
        Return ""
    End Function

    Protected mJSCode As String

    Public Overridable Function GeneratedStyles() As String
        Return ""
    End Function

    Public Overridable Function GetJSComponents() As List(Of JSComponent)
        Return New List(Of JSComponent)
    End Function

    Public Overridable Function GetAdditionalFileList() As List(Of WebComponentFile)
        Return New List(Of WebComponentFile)
    End Function

#End Region

#Region "Member Functions"

    Protected mOptions As Dictionary(Of String, WPCOption)
    Protected mInternalUseOptions As Dictionary(Of String, WPCOption)

    ''' <summary>
    ''' Registers the built-in options, whose $WIDTH$, $HEIGHT$, $TOPY$, $LEFTX$, $BGCOLOR$ and
    ''' $FGCOLOR$ placeholders the component templates use.
    ''' </summary>
    Public Sub New()
        ' The dictionaries must exist before AddOption runs. Subclass constructors call MyBase.New
        ' first, so the built-ins are registered before their own options.
        mOptions = New Dictionary(Of String, WPCOption)
        mInternalUseOptions = New Dictionary(Of String, WPCOption)
        AddOption(New WPCOption(BuiltInOpts.width.ToString, "WIDTH", "0", "0"))
        AddOption(New WPCOption(BuiltInOpts.height.ToString, "HEIGHT", "0", "0"))
        AddOption(New WPCOption(BuiltInOpts.topY.ToString, "TOPY", "0", "0"))
        AddOption(New WPCOption(BuiltInOpts.leftX.ToString, "LEFTX", "0", "0"))
        AddOption(New WPCOption(BuiltInOpts.background_color.ToString, "BGCOLOR", ColorUtils.SerializeColor(Color.White), ColorUtils.SerializeColor(Color.White)))
        AddOption(New WPCOption(BuiltInOpts.foreground_color.ToString, "FGCOLOR", ColorUtils.SerializeColor(Color.Black), ColorUtils.SerializeColor(Color.Black)))
    End Sub
    Protected Sub SetOption(ByVal optID As Integer, ByVal value As Object)
        ' This overload catches calls that pass an enum member itself, which widens to Integer and
        ' would bind here. It throws at once, so every key stays the member's ToString name.
        Throw New Exception("Option must be a string! Use ToString.")
    End Sub

    'sets the DesiredValue for the option optID to value if the option exists, otherwise throws an exception
    Protected Sub SetOption(ByVal optID As String, ByVal value As Object)
        ' An unknown key throws rather than creating an option, so only options registered through
        ' AddOption can be set; the value is stored without conversion.
        If mOptions.ContainsKey(optID) Then
            Dim stor_opt As WPCOption = mOptions(optID)
            stor_opt.DesiredVal = value
        Else
            Throw New Exception("Option " & optID & " Not Found")
        End If
    End Sub

    'reset the desired value for a setting to it's default
    Protected Sub SetOptionToDefault(ByVal optID As String)
        If mOptions.ContainsKey(optID) Then
            Dim stor_opt As WPCOption = mOptions(optID)
            stor_opt.DesiredVal = stor_opt.DefaultVal
        Else
            Throw New Exception("Option " & optID & " Not Found")
        End If
    End Sub

    'resets the desired value for all settings to their defaults
    Protected Sub SetAllOptionsToDefault()
        Dim stor_opt As WPCOption
        ' Only mOptions is reset; entries in mInternalUseOptions keep their values.
        For Each stor_opt In mOptions.Values
            stor_opt.DesiredVal = stor_opt.DefaultVal
        Next
    End Sub

    'returns the object value stored in option optID, or nothing if it doesn't exist
    Protected Function GetOptionValue(ByVal optID As String) As Object
        ' Unlike SetOption, a missing key returns Nothing instead of throwing. The typed getters
        ' then turn it into an empty string, 0 or False through Convert.
        If mOptions.ContainsKey(optID) Then
            Return mOptions(optID).DesiredVal
        Else
            Return Nothing
        End If
    End Function

    'returns the default value for option optID
    Protected Function GetOptionDefaultValue(ByVal optID As String) As Object
        If mOptions.ContainsKey(optID) Then
            Return mOptions(optID).DefaultVal
        Else
            Return Nothing
        End If
    End Function

    'Simple substitution.
    Protected Function THINGOFPASTGenerateHTMLUsingSimpleSubstitution(ByVal htmlText As String) As String
        ' This matches "$" followed by the HtmlID with no closing dollar, and inserts colors in
        ' their stored serialized form. HTMLSimpleSubstitution is the variant the three components
        ' call.
        Dim return_txt As String = htmlText
        For Each stor_opt As WPCOption In mOptions.Values
            If stor_opt.HtmlID = "" Then
                Continue For 'that's an easy one..
            End If
            Try
                Dim value_str As String = CType(stor_opt.DesiredVal, String)
                return_txt = return_txt.Replace("$" & stor_opt.HtmlID, value_str)
            Catch ex As Exception
                'swallow everything
            End Try
        Next
        Return return_txt
    End Function

    Protected Function GetOptionObj(ByVal optID As String) As WPCOption
        If mOptions.ContainsKey(optID) Then
            Return mOptions(optID)
        End If
        Return Nothing
    End Function

    Protected Sub AddOption(ByVal wpc As WPCOption)
        ' A second option with the same OptionID is ignored, so the first registration and its
        ' default win; a subclass re-adding width would not replace the built-in.
        If Not mOptions.ContainsKey(wpc.OptionID) Then
            mOptions.Add(wpc.OptionID, wpc)
        End If
    End Sub

    Protected Sub AddInternalUseOption(ByVal wpc As WPCOption)
        ' These entries are kept apart from mOptions, so SetOption, GetOptionValue and
        ' substitution never touch them.
        If Not mInternalUseOptions.ContainsKey(wpc.OptionID) Then
            mInternalUseOptions.Add(wpc.OptionID, wpc)
        End If
    End Sub

    Protected Function MakeTextStyle(ByVal textAlign As String, ByVal vertAlign As String, ByVal fontfamily As String, ByVal fontsize As String, ByVal fontweight As String, ByVal fontstyle As String, ByVal textcolor As Color) As String
        Dim style_string As String
        Dim textcolorstring As String = ColorUtils.ColorToHTMLHex(textcolor)
        ' Because font-size gets px appended, fontsize must be a bare number; e.g. 12 yields
        ' font-size:12px.
        style_string = String.Format("text-align:{0}; vertical-align:{1}; font-family:{2}; font-size:{3}px; font-weight:{4}; font-style:{5}; color:{6};", _
         textAlign, vertAlign, fontfamily, fontsize, fontweight, fontstyle, textcolorstring)
        Return style_string
    End Function

    Protected Function HTMLSimpleSubstitution(ByVal htmlText As String) As String
        Dim return_txt As String = htmlText
        ' Each option with an HtmlID replaces every occurrence of $HtmlID$. Placeholders that
        ' match no option stay in the text for the caller to fill.
        For Each stor_opt As WPCOption In mOptions.Values
            If stor_opt.HtmlID = "" Then
                Continue For 'that's an easy one..
            End If
            Try
                Dim value_str As String = ""
                ' The two color built-ins are deserialized and rewritten in HTML hex form. All
                ' other values are cast to String as stored.
                If stor_opt.OptionID = BuiltInOpts.background_color.ToString OrElse stor_opt.OptionID = BuiltInOpts.foreground_color.ToString Then
                    value_str = ColorUtils.ColorToHTMLHex(ColorUtils.DeserializeColor(CType(stor_opt.DesiredVal, String)))
                Else
                    ' A value that CType cannot turn into a String throws into the catch. That
                    ' option is then skipped and its placeholder stays unreplaced.
                    value_str = CType(stor_opt.DesiredVal, String)
                End If
                return_txt = return_txt.Replace("$" & stor_opt.HtmlID & "$", value_str)
            Catch ex As Exception
                'swallow everything
            End Try
        Next
        Return return_txt
    End Function

    Protected Function MakePaddingStyle(ByVal pd As Padding) As String
        Dim padding_str As String = ""
        ' A uniform Padding gives one shorthand declaration and otherwise four per-side ones, the
        ' same rule WPCCenteredStaticText applies inline.
        If pd.All <> -1 Then
            padding_str = "padding:" & pd.All & "px;"
        Else
            padding_str = "padding-top:" & pd.Top & "px; padding-left:" & pd.Left & "px; padding-bottom:" & pd.Bottom & "px; padding-right:" & pd.Right & "px;"
        End If
        Return padding_str
    End Function
#End Region

End Class
