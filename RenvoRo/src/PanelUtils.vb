' Converts the string values of a layout description into Windows Forms and GraphicsPanel types:
' padding text to and from Padding, XML character and entity references back to plain characters,
' and font and alignment words to GraphicsPanel enum values. Each method is shared and keeps no
' state, so they can be called in any order. Every word mapping compares without regard to case
' and falls back to a fixed default for any other input, including Nothing.
Option Strict On
Option Explicit On


Public Class PanelUtils
    ''' <summary>
    ''' Parses text in the form PaddingConverter accepts; any failure to convert gives zero padding
    ''' on all sides instead of an exception.
    ''' </summary>
    Public Shared Function ConvertPaddingFromString(ByVal padding_str As String) As Padding
        Dim padconv As New PaddingConverter
        Try
            Return CType(padconv.ConvertFromString(padding_str), Padding)
        Catch ex As Exception
            Return New Padding(0)

        End Try

    End Function
    ''' <summary>
    ''' Uses the same converter as ConvertPaddingFromString, so the text it returns can be read back
    ''' by that method.
    ''' </summary>
    Public Shared Function ConvertPaddingToString(ByVal pd As Padding) As String
        Dim padconv As New PaddingConverter
        Return padconv.ConvertToString(pd)
    End Function
    ''' <summary>
    ''' Decodes decimal numeric references first, then the five predefined named entities; text
    ''' without an ampersand comes back unchanged.
    ''' </summary>
    Public Shared Function ConvertXMLEntityReferences(ByVal instr As String) As String
        Dim i As Integer = instr.IndexOf("&")
        If i = -1 Then
            'If there is no ampersand then there are no definitions in the text string
            Return instr
        End If
        'Look for numeric character references
        i = instr.IndexOf("&#")
        If (i <> -1) Then
            Do
                ' Each pass restarts the search at the first remaining "&#", so the loop stops at
                ' the first reference it cannot convert, and any later references stay as written.
                Dim j As Integer = instr.IndexOf(";", i)
                If j = -1 Then
                    'there is no valid entity reference
                    Exit Do
                Else
                    ' lstr counts the characters between '&' and ';', including '#'. For "&#65;",
                    ' i=0 and j=4, so lstr=3 and ordString is "65".
                    Dim lstr As Integer = j - i - 1
                    ' At most three characters after '#' pass this test, so "&#999;" is the
                    ' largest decimal value decoded.
                    If lstr > 4 Then
                        'That's silly.
                        Exit Do
                    End If
                    Dim reference As String = instr.Substring(i, j - i + 1)
                    Dim ordString As String = instr.Substring(i + 2, lstr - 1)
                    Dim ord As Integer = 0
                    ' Non-decimal forms such as "&#x41;" fail to parse and end the numeric pass.
                    If Not Integer.TryParse(ordString, ord) Then
                        Exit Do
                    End If
                    ' Replace swaps every copy of the same reference at once, for example both
                    ' references in "&#65;&#65;".
                    instr = instr.Replace(reference, CStr(ChrW(ord)))
                    ' Look for the next reference
                    i = instr.IndexOf("&#")
                End If
            Loop While (i >= 0)
        End If
        i = instr.IndexOf("&")
        If (i <> -1) Then
            instr = instr.Replace("&lt;", "<")
            instr = instr.Replace("&gt;", ">")
            instr = instr.Replace("&quot;", Chr(34))
            instr = instr.Replace("&apos;", Chr(39))
            ' &amp; goes last so that "&amp;lt;" becomes the literal text "&lt;" rather than being
            ' decoded a second time into "<".
            instr = instr.Replace("&amp;", "&")
        End If
        Return instr
    End Function
    ''' <summary>
    ''' Only "monospaced" and "serif" change the result; anything else gives SansSerif.
    ''' </summary>
    Public Shared Function ConvertFamily(ByVal familyStr As String) As GraphicsPanel.FontFamilies
        Dim ff As GraphicsPanel.FontFamilies = GraphicsPanel.FontFamilies.SansSerif
        If String.Compare(familyStr, "monospaced", True) = 0 Then
            ff = GraphicsPanel.FontFamilies.Monospace
        ElseIf String.Compare(familyStr, "serif", True) = 0 Then
            ff = GraphicsPanel.FontFamilies.Serif
        Else

        End If
        Return ff
    End Function
    ''' <summary>
    ''' Style is checked before weight, so "italic" together with "bold" gives Italic alone, and
    ''' Bold applies only when the style is not italic.
    ''' </summary>
    Public Shared Function ConvertStyle(ByVal fstyle As String, ByVal fweight As String) As GraphicsPanel.FontStyles
        Dim fs As GraphicsPanel.FontStyles = GraphicsPanel.FontStyles.Normal
        If String.Compare(fstyle, "italic", True) = 0 Then
            fs = GraphicsPanel.FontStyles.Italic
        ElseIf String.Compare(fweight, "bold", True) = 0 Then
            fs = GraphicsPanel.FontStyles.Bold
        Else

        End If
        Return fs
    End Function

    ''' <summary>
    ''' Anything other than left or right gives center; ConvertVerticalAlign likewise defaults to
    ''' middle.
    ''' </summary>
    Public Shared Function ConvertTextAlign(ByVal talign As String) As GraphicsPanel.textHorizontalAlign
        Dim ta As GraphicsPanel.textHorizontalAlign = GraphicsPanel.textHorizontalAlign.center
        If String.Compare(talign, "left", True) = 0 Then
            ta = GraphicsPanel.textHorizontalAlign.left
        ElseIf String.Compare(talign, "right", True) = 0 Then
            ta = GraphicsPanel.textHorizontalAlign.right
        Else

        End If
        Return ta
    End Function
    Public Shared Function ConvertVerticalAlign(ByVal valign As String) As GraphicsPanel.textVerticalAlign
        Dim ta As GraphicsPanel.textVerticalAlign = GraphicsPanel.textVerticalAlign.middle
        If String.Compare(valign, "top", True) = 0 Then
            ta = GraphicsPanel.textVerticalAlign.top
        ElseIf String.Compare(valign, "bottom", True) = 0 Then
            ta = GraphicsPanel.textVerticalAlign.bottom
        Else

        End If
        Return ta

    End Function

End Class
