' Declares what a panel type must provide: a name, type string, option list, position, size and
' margin; loading from a TemplatePanel; placement onto a form, control, web page or graphics
' panel; activation with a display level index; named string options and option lists; and listing
' and replacing its external file references. The interface itself sets no order of calls.
Imports System.Windows.Forms

Public Interface ITPanel
#Region "Data"
#Region "Properties"
    Property Name() As String
    Property TPanelType() As String
    Property TPanelOpts() As List(Of TPanelOption)

    Property XLoc() As Integer
    Property YLoc() As Integer
    Property Width() As Integer
    Property Height() As Integer

    Property Margin() As Padding

#End Region
#Region "Methods"
    Sub Load(ByVal tp As TemplatePanel)
#End Region
#End Region
#Region "Views"
#Region "Add2"
    ''' <summary>
    ''' Each placement member takes a CoordConvert with its target, and the interface fixes no
    ''' coordinate space of its own.
    ''' </summary>
    Sub AddToForm(ByVal form As Form, ByVal cc As CoordConvert)
    Sub AddToControl(ByVal ctrl As Control, ByVal cc As CoordConvert)
    Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
    Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
#End Region

#End Region
#Region "Interactions"
    Sub Activate()

#Region "Level By Level Display"
    Property DisplayLevelIndex() As Integer
#End Region
#End Region
#Region "Option Handling"
    Sub SetOption(ByVal optName As String, ByVal optValue As String)
    Function GetOption(ByVal optName As String) As String
    Sub SetOptionList(ByVal optName As String, ByVal list As List(Of String))
    Function GetOptionList(ByVal optName As String) As List(Of String)
#End Region
#Region "Serialization"
    ''' <summary>
    ''' ExternalFileList returns file names as strings, and SubsituteExternalReferences takes a
    ''' string-to-string KeyTable to replace references.
    ''' </summary>
    Function ExternalFileList() As List(Of String)
    Sub SubsituteExternalReferences(ByVal KeyTable As Dictionary(Of String, String))
#End Region
End Interface
