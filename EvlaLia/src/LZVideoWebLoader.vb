''' <summary>
''' Video Web Loader Zone - for MP700imx
''' </summary>
Public Class LZVideoWebLoader
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences


    Public Sub New()
    End Sub


#Region "IExternalFileRefs"
    ''' <summary>
    ''' contains additional file links, e.g. none for this zone
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        ' This returns Nothing rather than an empty list, so callers must check for Nothing before
        ' iterating.
        Return Nothing
    End Function

    ''' <summary>
    ''' This zone holds no file references, so every reference is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
    End Sub
#End Region

    ''' <summary>
    ''' convert zone to html div statements, storing file references for later
    ''' copying to website directory
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As EvlaLia.MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As EvlaLia.MP500Website.WebsiteComponents Implements EvlaLia.IMP500Website.GetWebsiteComponents
        ' This zone contributes no website components. Callers receive Nothing.
        Return Nothing

    End Function


End Class
