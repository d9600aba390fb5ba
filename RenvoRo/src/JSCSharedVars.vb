' Collects variable name and default-value pairs and renders them as JavaScript var declarations,
' one per line in insertion order. The constructor tags the component as the variable kind through
' the inherited myType.
Imports System.Collections.Generic

Public Class JSCSharedVars
    Inherits JSComponent

    Public Class VarDef
        Public varName As String = ""
        Public defaultVal As String = ""

        Public Sub New(ByVal name As String, ByVal val As String)
            varName = name
            defaultVal = val
        End Sub
    End Class


    Public Sub New()
        myType = jscType.jsc_variable
    End Sub

    Private mvarList As List(Of VarDef) = New List(Of VarDef)

    Public Sub AddVar(ByVal varName As String, ByVal defaultVal As String)
        mvarList.Add(New VarDef(varName, defaultVal))
    End Sub

    Public Sub AddVar(ByVal vd As VarDef)
        mvarList.Add(vd)
    End Sub


    Public Overrides Function MakeJSCode() As String
        Dim resultStr As String = ""

        Dim vd As VarDef

        For Each vd In mvarList
            ' defaultVal is pasted unquoted, so ("n", "0") gives var n = 0; and string defaults
            ' need their own quotes. An empty list yields an empty string.
            resultStr += "var " + vd.varName + " = " + vd.defaultVal + ";" + vbCrLf
        Next

        Return resultStr
    End Function

End Class
