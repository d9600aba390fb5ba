' Carries the HTML, styles, script pieces and extra files that one layout zone contributes.
Imports System.Drawing.Drawing2D

Public Class WebsiteComponents
    Public htmlText As String = ""
    Public styles As String = ""
    Public JSComponents As List(Of JSComponent) = New List(Of JSComponent)
    Public AdditionalFiles As List(Of WebFile) = New List(Of WebFile)
End Class
