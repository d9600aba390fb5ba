' Picks a unique name for a new canvas node by collecting the names of same-typed containers on
' the canvas layer and appending the lowest free counter to a base name. A private helper maps two
' container types to default base names.
Imports UMD.HCIL.Piccolo
Imports UMD.HCIL.Piccolo.Nodes
Imports UMD.HCIL.PiccoloX.Components

Public Class NodeNameGenerator
    Public Shared Function GenerateName(ByVal Canvas As PCacheCanvas, ByVal nType As Type, ByVal basename As String) As String
        ' returns a name of the passed Type "video NNN" where NNN is the smallest integer not already in use

        Dim i As Integer
        Dim conflict As Boolean

        ' get list of existing names
        Dim names As New List(Of String)
        For Each n As PNode In Canvas.Layer.ChildrenReference
            If Not IsNothing(n.Tag) Then
                ' Any child that carries a Tag must hold a NodeContainer, or this cast throws.
                Dim thisnc As NodeContainer = CType(n.Tag, NodeContainer)
                ' The runtime type must match exactly, so subclasses of nType never cause a
                ' conflict.
                If nType Is thisnc.GetType Then
                    names.add(thisnc.Name)
                End If
            End If
        Next

        conflict = True
        i = 0
        Dim type_name As [String] = basename
        Dim test_name As [String] = ""
        While conflict
            i += 1
            test_name = [String].Format(type_name & " {0}", i)
            conflict = False
            If names.Contains(test_name) Then
                conflict = True
            End If
            ' avoid runaway loop
            If i > 100 Then
                test_name = "ERROR"
                Exit While
            End If
        End While

        Return test_name
    End Function

    Private Shared Function DefaultBaseName(ByVal nt As Type) As String
        Dim name As String = "unknown"
        If nt Is GetType(NCVideoZone) Then
            name = "Video Zone"
        ElseIf nt Is GetType(NCLayoutPanel) Then
            name = "Assignable Zone"
        End If
        Return name
    End Function

End Class
