''' <summary>
''' Collects variable definitions in the order they are added and renders each one as a JavaScript
''' var declaration.
''' </summary>
Public Class JSCSharedVars
  Inherits JSComponent

  Private mvarList As New List(Of VarDef)
  Public Class VarDef
    Public varName As String = ""
    Public defaultVal As String = ""
    Public Sub New(ByVal name As String, ByVal val As String)
      varName = name
      defaultVal = val
    End Sub
  End Class
  Public Sub New()
    MyBase.New()
    myType = jscType.jsc_variable
  End Sub
  Public Sub AddVar(ByVal varName As String, ByVal defaultVal As String)
    mvarList.Add(New VarDef(varName, defaultVal))
  End Sub
  Public Sub AddVar(ByVal vd As VarDef)
    mvarList.Add(vd)
  End Sub
  Public Overrides Function MakeJSCode() As String
    Dim b As String = ""
    For Each vd As VarDef In mvarList
      ' The default is inserted verbatim, so AddVar("count", "0") gives var count = 0; while a
      ' string default needs its own quotes.
      b &= "var " & vd.varName & " = " & vd.defaultVal & ";" & vbCrLf
    Next
    Return b
  End Function
End Class
