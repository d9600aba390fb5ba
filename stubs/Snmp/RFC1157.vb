' Stands in for the RFC1157 part of the SNMP library behind SNMPCommander: the MIB tree read from
' SMI text files, turning names into OIDs and OIDs back into names.
Imports System.Text.RegularExpressions

Namespace RFC1157

    ''' <summary>One node of the MIB tree. names holds the children by name (case-insensitive).</summary>
    Public Class Def
        Public name As String
        Public parentname As String
        Public num As UInteger
        Public parent As Def
        Public names As New SortedList(StringComparer.OrdinalIgnoreCase)
    End Class

    ''' <summary>
    ''' The MIB tree: the standard nodes from iso down to enterprises, plus every
    ''' "name OBJECT IDENTIFIER | OBJECT-TYPE | MODULE-IDENTITY | ... ::= { parent n }" of the files
    ''' read. Names are matched without regard to case. def is the node named as the root (e.g.
    ''' "private"); Lookup gives names relative to it.
    ''' </summary>
    Public Class Mgmt
        Private Shared ReadOnly DefPattern As New Regex(
            "([A-Za-z][\w-]*)\s+(?:OBJECT\s+IDENTIFIER|OBJECT-TYPE|MODULE-IDENTITY|OBJECT-IDENTITY|NOTIFICATION-TYPE|OBJECT-GROUP|NOTIFICATION-GROUP|MODULE-COMPLIANCE)\b" &
            "(?:(?!::=)[\s\S])*::=\s*\{\s*([A-Za-z][\w-]*)\s+(\d+)\s*\}")
        Private mAll As New Dictionary(Of String, Def)(StringComparer.OrdinalIgnoreCase)
        Private mPending As New List(Of String())
        Private mRoot As String
        Public def As Def

        ''' <summary>Reads every file of dir matching pattern; throws if dir cannot be read.</summary>
        Public Sub New(ByVal dir As String, ByVal pattern As String, ByVal root As String)
            Me.New(root)
            For Each f As String In IO.Directory.GetFiles(dir, pattern)
                Load(f)
            Next
        End Sub

        Protected Sub New(ByVal root As String)
            For Each s As String In "iso,,1 org,iso,3 dod,org,6 internet,dod,1 directory,internet,1 mgmt,internet,2 mib-2,mgmt,1 experimental,internet,3 private,internet,4 enterprises,private,1".Split(" "c)
                Dim p As String() = s.Split(","c)
                Add(p(0), p(1), CUInt(p(2)))
            Next
            mRoot = root
            def = mAll(root)
        End Sub

        ''' <summary>Adds the definitions of one MIB file. A node whose parent is not known yet waits for a later file.</summary>
        Protected Sub Load(ByVal path As String)
            Dim text As String = IO.File.ReadAllText(path)
            text = Regex.Replace(text, "--[^\r\n]*", "")
            text = Regex.Replace(text, "\bIMPORTS\b[\s\S]*?;", "")
            For Each m As Match In DefPattern.Matches(text)
                mPending.Add({m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value})
            Next
            Dim placed As Boolean = True
            While placed
                placed = False
                For Each p As String() In mPending.ToArray()
                    If mAll.ContainsKey(p(1)) Then
                        Add(p(0), p(1), UInteger.Parse(p(2)))
                        mPending.Remove(p)
                        placed = True
                    End If
                Next
            End While
        End Sub

        Private Sub Add(ByVal name As String, ByVal parentname As String, ByVal num As UInteger)
            Dim d As New Def With {.name = name, .parentname = parentname, .num = num}
            If mAll.TryGetValue(parentname, d.parent) Then d.parent.names(name) = d
            mAll(name) = d
        End Sub

        Private Shared Function Child(ByVal d As Def, ByVal num As UInteger) As Def
            If d Is Nothing Then Return Nothing
            Return d.names.Values.Cast(Of Def)().FirstOrDefault(Function(c) c.num = num)
        End Function

        ''' <summary>
        ''' "enterprises.technovare.tnet300.media.freeSpace.0" or "1.3.6.1.4.1.27276.3.0" to numbers.
        ''' The first part may be any known node, later parts are its children or numbers. Throws
        ''' ArgumentException for an unknown name.
        ''' </summary>
        Public Function OID(ByVal name As String) As UInteger()
            Dim parts As String() = name.Trim("."c).Split("."c)
            Dim result As New List(Of UInteger)
            Dim d As Def = Nothing
            For i As Integer = 0 To parts.Length - 1
                Dim n As UInteger
                If UInteger.TryParse(parts(i), n) Then
                    result.Add(n)
                    d = If(i > 0, Child(d, n), If(n = 1, mAll("iso"), Nothing))
                ElseIf i = 0 AndAlso mAll.TryGetValue(parts(0), d) Then
                    Dim up As Def = d
                    While up IsNot Nothing
                        result.Insert(0, up.num)
                        up = up.parent
                    End While
                ElseIf d IsNot Nothing AndAlso d.names.ContainsKey(parts(i)) Then
                    d = CType(d.names(parts(i)), Def)
                    result.Add(d.num)
                Else
                    Throw New ArgumentException("Unknown MIB name '" & parts(i) & "' in " & name)
                End If
            Next
            Return result.ToArray()
        End Function

        ''' <summary>
        ''' Numbers to "name.name...", relative to the root node when the OID lies below it; numbers
        ''' past the last known node are kept as numbers.
        ''' </summary>
        Public Function Lookup(ByVal oid As UInteger()) As String
            Dim names As New List(Of String)
            Dim d As Def = If(oid.Length > 0 AndAlso oid(0) = 1, mAll("iso"), Nothing)
            Dim i As Integer = If(d Is Nothing, 0, 1)
            If d IsNot Nothing Then names.Add(d.name)
            While i < oid.Length AndAlso Child(d, oid(i)) IsNot Nothing
                d = Child(d, oid(i))
                names.Add(d.name)
                i += 1
            End While
            Dim r As Integer = names.IndexOf(mRoot)
            If r >= 0 Then names.RemoveRange(0, r + 1)
            names.AddRange(oid.Skip(i).Select(Function(x) x.ToString()))
            Return String.Join(".", names)
        End Function
    End Class

End Namespace
