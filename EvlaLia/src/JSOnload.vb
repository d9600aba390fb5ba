''' <summary>
''' Collects timer registrations and function calls, then emits them as the body of a JavaScript
''' function named initializePage. The add methods append to two private lists in call order.
''' GenerateJSCode reads both lists without clearing them: all setInterval lines come first, then
''' all function calls. ClearTimers empties only the timer list.
''' </summary>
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

    Private mTimerList As List(Of TimerObj) = New List(Of TimerObj)
    Private mFunctionList As List(Of FunctionObj) = New List(Of FunctionObj)

    Public Sub AddTimerInMilliSeconds(ByVal Name As String, ByVal timerHandler As String, ByVal ms As Integer)
        Dim tObj As TimerObj = New TimerObj
        tObj.Name = Name
        tObj.timerHandler = timerHandler
        tObj.MilliSeconds = ms

        mTimerList.Add(tObj)


	End Sub

    Public Sub AddFunction(ByVal Name As String, ByVal Parms As String)
        Dim fObj As FunctionObj = New FunctionObj
        fObj.Name = Name
        fObj.Parms = Parms
        mFunctionList.Add(fObj)

    End Sub

    Public Sub AddFunctionSet(ByVal Name As String, ByVal Parms As String)

	End Sub

    Public Sub AddGenericJSCode(ByVal code As String)

    End Sub

    Public Sub ClearTimers()
        mTimerList.Clear()
    End Sub

    Public Function GenerateJSCode() As String
        Dim cd As String = ""

        cd = "function initializePage()" + vbCrLf + "{" + vbCrLf
        For Each t As TimerObj In mTimerList
            ' The handler text is inserted unquoted, so it must already be a JavaScript
            ' expression; handler tick with 500 gives setInterval(tick,500);
            cd = cd + "setInterval(" + t.timerHandler + "," + CStr(t.MilliSeconds) + ");" + vbCrLf
        Next

        ' add function calls and so forth

        For Each f As FunctionObj In mFunctionList
            cd = cd + f.Name + "(" + f.Parms + ");" + vbCrLf
        Next


        cd = cd + "}" + vbCrLf

        Return cd

	End Function

End Class
