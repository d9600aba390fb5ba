' Declares DrawTemplate, which accepts a TemplateCanvas and does no work.
Imports System.Windows.Forms
Imports System.Xml.Serialization

Public Class TemplateDraw


    '**************************************************************
    Public Function DrawTemplate(ByVal tc As TemplateCanvas)

    End Function


End Class
