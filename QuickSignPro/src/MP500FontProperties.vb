' Turns the font settings stored in the layout database into GDI+ font families, styles and pixel
' sizes, and into CSS font-family lists. Nested StringConverter subclasses provide the lists of
' allowed values that an editor such as a property grid shows. Each empty marker class ties one
' converter to a property through its TypeConverter attribute. The strings each converter offers
' are the ones the Convert functions test for, so the two halves must change together.
Imports System.ComponentModel

Public Class MP500FontProperties

    ''' <summary>
    ''' These empty classes carry no data; each exists only so that its TypeConverter attribute can
    ''' link a property to one of the converters defined below.
    ''' </summary>
    <TypeConverter(GetType(MP500FontFamilyList))> _
    Public Class FontFamilyList
    End Class

    <TypeConverter(GetType(MP500FontSize))> _
    Public Class FontSize
    End Class

    <TypeConverter(GetType(MP500FontStyle))> _
    Public Class FontStyle
    End Class

    <TypeConverter(GetType(MP500FontWeight))> _
    Public Class FontWeight
    End Class

    <TypeConverter(GetType(MP500TextAlign))> _
    Public Class TextAlign
    End Class

    <TypeConverter(GetType(MP500VerticalAlign))> _
    Public Class VerticalAlign
    End Class

    'This routine is used to convert the font family from the value entered in the layout database to the actual value needed for the MP500
    Public Shared Function ConvertFontFamilyProperty(ByVal font_family As String) As FontFamily
        Dim current_font_family As FontFamily

        ' Sans-Serif is tested first because "Sans-Serif" also contains "Serif". The test is
        ' case-sensitive, so "sans-serif", an empty string or "Monospaced (...)" all fall through
        ' to Monospace, and a Nothing argument throws on Contains.
        If font_family.Contains("Sans-Serif") Then
            'Use Windows' default sans serif font for Sans Serif.
            current_font_family = New FontFamily(Drawing.Text.GenericFontFamilies.SansSerif)
        ElseIf font_family.Contains("Serif") Then
            'Use Windows's default serif font if sans serif was not specified.
            current_font_family = New FontFamily(Drawing.Text.GenericFontFamilies.Serif)
        Else
            'Else if serif was not selected, use Windows main monospaced font for everything monospaced
            current_font_family = New FontFamily(Drawing.Text.GenericFontFamilies.Monospace)
        End If

        Return current_font_family
    End Function

    'This routine is used to convert the font style from the value entered in the layout database to the actual value needed for the MP500
    Public Shared Function ConvertFontStyleProperty(ByVal font_style As String, ByVal font_weight As String) As Drawing.FontStyle
        Dim current_font_style As Drawing.FontStyle

        ' Weight is read only when the style is exactly "Normal"; any other style, including
        ' "Italic" paired with "Bold", returns Italic alone, and an unknown weight gives Regular.
        If font_style = "Normal" Then
            If font_weight = "Bold" Then
                current_font_style = Drawing.FontStyle.Bold
            Else
                current_font_style = Drawing.FontStyle.Regular
            End If
        Else
            current_font_style = Drawing.FontStyle.Italic
        End If

        Return current_font_style
    End Function

    'This routine is used to convert the font size from the value entered in the layout database to the actual value needed for the MP500
    Public Shared Function ConvertFontSizeProperty(ByVal font_size As String, ByVal templateHeight As Integer) As Single
        Dim current_font_size As Single = 16
        Dim font_size_number As Integer

        ' Named sizes grow in steps of 2% of the template height, and Math.Round returns a whole
        ' number of pixels; for a template height of 480, Smallest gives round(9.6) = 10, Medium
        ' round(38.4) = 38 and Largest round(67.2) = 67.
        Select Case font_size
            Case "Smallest"
                current_font_size = Math.Round(0.02 * templateHeight)
            Case "Smaller"
                current_font_size = Math.Round(0.04 * templateHeight)
            Case "Small"
                current_font_size = Math.Round(0.06 * templateHeight)
            Case "Medium"
                current_font_size = Math.Round(0.08 * templateHeight)
            Case "Large"
                current_font_size = Math.Round(0.1 * templateHeight)
            Case "Larger"
                current_font_size = Math.Round(0.12 * templateHeight)
            Case "Largest"
                current_font_size = Math.Round(0.14 * templateHeight)
            Case Else
                ' A numeric string is used as an absolute size that does not scale with the
                ' template, so "12" gives 12 at any height, and zero or negative numbers pass
                ' through unchanged; non-numeric or empty text, or Nothing, gets the Medium value
                ' of 8% of the height.
                If Integer.TryParse(font_size, font_size_number) Then
                    current_font_size = font_size_number
                Else
                    ' Set a default
                    current_font_size = Math.Round(0.08 * templateHeight)
                End If
        End Select

        Return current_font_size
    End Function

    'Convert FontFamily information from GDI to CSS/HTML
    Public Shared Function ConvertFontFamilyToCSS(ByVal font_family As String) As String
        ' Uses the same ordering and case-sensitive Contains tests as ConvertFontFamilyProperty,
        ' so the GDI+ family and the CSS list stay matched for the same stored value.
        If font_family.Contains("Sans-Serif") Then
            Return "Helvetica,Verdana,Arial"
        ElseIf font_family.Contains("Serif") Then
            Return "Times,Times New Roman"
        End If

        Return "mono"
    End Function

    Public Class MP500FontFamilyList
        Inherits StringConverter

        ''' <summary>
        ''' Each entry keeps its descriptive text in parentheses, which still works because the
        ''' Convert functions use Contains rather than equality; "Serif (Times New Roman)" matches
        ''' Serif, and the Monospaced entry matches neither test.
        ''' </summary>
        Private FontFamilies() As String = {"Serif (Times New Roman)", "Sans-Serif (Helvetica,Verdana,Arial)", "Monospaced (mono,Courier,Courier New)"}

        ''' <summary>
        ''' Returning True makes the editor offer the list from GetStandardValues instead of only a
        ''' plain text box.
        ''' </summary>
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(FontFamilies)
        End Function


        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

            'True means only the listed values can be chosen
            Return True
        End Function

    End Class

    Public Class MP500FontSize
        Inherits StringConverter

        ''' <summary>
        ''' Lists only the named sizes that ConvertFontSizeProperty maps to percentages of the
        ''' template height.
        ''' </summary>
        Private FontSizes() As String = {"Smallest", "Smaller", "Small", "Medium", "Large", "Larger", "Largest"}

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(FontSizes)
        End Function


        ''' <summary>
        ''' Because the list is not exclusive, a typed number such as "24" is accepted and is then
        ''' parsed as an absolute size by ConvertFontSizeProperty.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

            'True means show a combobox
            'False means can enter any font size
            Return False
        End Function

    End Class

    Public Class MP500FontStyle
        Inherits StringConverter

        ''' <summary>
        ''' These strings must match the "Normal" test in ConvertFontStyleProperty; any other entry
        ''' is treated as Italic.
        ''' </summary>
        Private FontStyles() As String = {"Normal", "Italic"}

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(FontStyles)
        End Function

        ''' <summary>
        ''' Exclusive, so only "Normal" or "Italic" can be stored, which keeps the style inside the
        ''' two cases ConvertFontStyleProperty handles.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

            Return True
        End Function

    End Class

    Public Class MP500FontWeight
        Inherits StringConverter

        ''' <summary>
        ''' "Bold" is the only value that changes the result of ConvertFontStyleProperty, and only
        ''' when the style is "Normal".
        ''' </summary>
        Private FontWeights() As String = {"Normal", "Bold"}

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(FontWeights)
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

            Return True
        End Function

    End Class

    Public Class MP500TextAlign
        Inherits StringConverter

        ''' <summary>
        ''' Holds the horizontal alignment choices despite the field name; no function in this file
        ''' reads them, so the code that uses alignment must match these exact strings.
        ''' </summary>
        Private FontStyles() As String = {"Left", "Center", "Right"}

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(FontStyles)
        End Function

        ''' <summary>
        ''' Exclusive, so only Left, Center or Right can be entered.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

            Return True
        End Function

    End Class

    Public Class MP500VerticalAlign
        Inherits StringConverter

        ''' <summary>
        ''' Vertical alignment choices, offered the same way as the horizontal ones; no conversion
        ''' in this file reads them.
        ''' </summary>
        Private FontStyles() As String = {"Top", "Middle", "Bottom"}

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(FontStyles)
        End Function

        ''' <summary>
        ''' Exclusive, so only Top, Middle or Bottom can be stored.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

            Return True
        End Function

    End Class

End Class
