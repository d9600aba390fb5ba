''' <summary>
''' Emits the fixed closing div, body and html tags that end a page, both as stored HTML text and as
''' generated HTML.
''' </summary>
Public Class WPCEnder
    Inherits WebPageComponent

    Private Const baseHTMLText As String = "</div>" + vbCrLf + _
                                           "</body>" + vbCrLf + _
                                           "</html>" + vbCrLf

    Public Sub New()
        mHTMLText = baseHTMLText
    End Sub

    Public Overrides Function GeneratedHTML() As String
        Return baseHTMLText
    End Function


End Class
