''' <summary>
''' Declares the contracts that layout zones and zone plugins implement. A plugin gives a display
''' name and its zone type, and creates new zones. A zone that becomes web output returns its
''' styles, markup, script parts and extra files for a given site type, browser-option mask,
''' coordinate converter, file prefix and edit mode.
''' </summary>
Public Interface ILayoutZonePlugin
    Function GetGeneralName() As String
    Function CreateZone() As LayoutZone
    Function GetZoneType() As Type
End Interface

Public Interface IWebsiteCreator
    Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, _
                                    ByVal boptsMask As Integer, _
                                    ByVal cc As CoordConvert, _
                                    ByVal outputFilePrefix As String, _
                                    ByVal EditMode As Boolean) As WebsiteComponents
End Interface

Public Interface IMP500Website
    Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents
End Interface

Public Interface IMP700Website
    Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents

End Interface
