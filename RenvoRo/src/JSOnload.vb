' Gathers timers and function calls and writes them into the text of a JavaScript function named
' initializePage. All timers come first and then all calls, each group in insertion order. With
' nothing added, the result is still the function with an empty body.
Imports System.Collections.Generic

Public Class JSOnload

    Private Class TimerObj
        Public Name As String
        Public timerHandler As String
        Public MilliSeconds As Integer
    End Class

    Private Class FunctionObj
        Public Name As String
        Public Parms As String
    End Class

    Private mTimerList As New List(Of TimerObj)
    Private mFunctionList As New List(Of FunctionObj)

    Public Sub AddTimerInMilliSeconds(ByVal Name As String, ByVal timerHandler As String, ByVal ms As Integer)
        Dim str As TimerObj = New TimerObj()
        str.Name = Name
        str.timerHandler = timerHandler
        str.MilliSeconds = ms
        mTimerList.Add(str)
    End Sub

    Public Sub AddFunction(ByVal Name As String, ByVal Parms As String)
        Dim funcx As FunctionObj = New FunctionObj()
        funcx.Name = Name
        funcx.Parms = Parms
        mFunctionList.Add(funcx)
    End Sub


    Public Sub AddFunctionSet(ByVal Name As String, ByVal Parms As String)

    End Sub

    Public Sub AddGenericJSCode(ByVal code As String)

    End Sub


    ''' <summary>
    ''' Clears only timers; queued function calls remain.
    ''' </summary>
    Public Sub ClearTimers()
        mTimerList.Clear()
    End Sub

    Public Function GenerateJSCode() As String
        Dim resultcode As String = ""

        resultcode = "function initializePage()" + vbCrLf
        resultcode += "{" + vbCrLf

        Dim tobj As TimerObj
        For Each tobj In mTimerList
            ' Every timer is written as a repeating setInterval, and its Name is not emitted;
            ' handler poll at 1000 ms gives setInterval(poll,1000);.
            resultcode += "setInterval(" & tobj.timerHandler & "," & tobj.MilliSeconds & ");" & vbCrLf
        Next

        Dim fobj As FunctionObj
        For Each fobj In mFunctionList
            ' Parms goes between the parentheses verbatim, so several arguments must already be
            ' comma-separated.
            resultcode += fobj.Name & "(" & fobj.Parms & ");" & vbCrLf
        Next

        resultcode += "}" + vbCrLf

        Return resultcode

    End Function

End Class
