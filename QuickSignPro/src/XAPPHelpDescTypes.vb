#Region "ImportsRegion"

Imports LumiSoft.Net.SMTP.Client
Imports LumiSoft.Net.Mime
Imports CLAppUpdate
Imports DialogBox

#End Region

''' <summary>
''' Implicit values run from 0 to 3 in declaration order, starting with text.
''' </summary>
Friend Enum XAPPHelpDescTypes
    ' If adding new ones, add to the end (actually, even maybe can't do this
    ' -- check the ReadXML function to find out).
    text
    pdf
    chm
    other
End Enum
