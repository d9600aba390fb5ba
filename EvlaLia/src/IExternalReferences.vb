''' <summary>
''' Lets a type list its external file references and replace one reference with a given
''' ExternalFileRef.
''' </summary>
Public Interface IExternalReferences
    Function GetExternalRefs() As List(Of ExternalFileRef)
    Sub SetExternalRef(ByVal efr As ExternalFileRef)
End Interface
