' Name-value pair of strings, both initialised to the text "0".
Imports System.Xml.Serialization

Public Class LayoutOption
    Public Name As String = CStr(0)
    Public Value As String = CStr(0)

End Class
