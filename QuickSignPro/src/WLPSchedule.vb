' Holds one playlist schedule entry that is written to and read from XML: a start and end moment,
' an enable flag for each weekday, and a block of trigger text for each weekday. Trigger text is a
' set of newline-separated lines of the form "mode, time", where mode is start, on, stop or off.
' ParseTriggerLine checks one line and uses TimeParser to turn its time into seconds after
' midnight. SortTriggerData and ValidateTriggerData work on raw text before SetTriggers stores it.
' GetTriggerLineObjects and GetAllTriggerLineObjectsForEnabledDays read stored text back into
' TriggerLineObj records, and TriggerComparer can order those records by day and then by time.
Imports System
Imports System.Xml.Serialization
Imports CelabsAPI

''' <summary>
''' The XmlElement and XmlAttribute names on the public fields define the stored layout, so renaming
''' any of them breaks reading of schedules that were already saved.
''' </summary>
Public Class WLPSchedule
    <XmlElement("plname")> _
    Public playlist_name As String = ""
    <XmlElement("layout_name")> _
    Public layout_name As String = ""
    <XmlAttribute("start")> _
    Public start_time As DateTime
    <XmlAttribute("end")> _
    Public end_time As DateTime
    <XmlElement("daily_enabled")> _
    Public daily_enabled As Boolean = False
    ''' <summary>
    ''' The day flags are stored as attributes named su, m, tu, w, th, f and sa. These are the same
    ''' codes that MakeEnabledDaysString emits.
    ''' </summary>
    <XmlAttribute("su")> _
    Public sunday As Boolean = False
    <XmlAttribute("m")> _
    Public monday As Boolean = False
    <XmlAttribute("tu")> _
    Public tuesday As Boolean = False
    <XmlAttribute("w")> _
    Public wednesday As Boolean = False
    <XmlAttribute("th")> _
    Public thursday As Boolean = False
    <XmlAttribute("f")> _
    Public friday As Boolean = False
    <XmlAttribute("sa")> _
    Public saturday As Boolean = False
    ''' <summary>
    ''' Each day's trigger text is stored in t0 to t6, numbered like DayOfWeek with Sunday = 0.
    ''' SetTriggers and GetTriggers map a DayOfWeek onto these fields.
    ''' </summary>
    <XmlElement("t0")> _
    Public SundayTriggers As String = ""
    <XmlElement("t1")> _
    Public MondayTriggers As String = ""
    <XmlElement("t2")> _
    Public TuesdayTriggers As String = ""
    <XmlElement("t3")> _
    Public WednesDayTriggers As String = ""
    <XmlElement("t4")> _
    Public ThursdayTriggers As String = ""
    <XmlElement("t5")> _
    Public FridayTriggers As String = ""
    <XmlElement("t6")> _
    Public SaturdayTriggers As String = ""

    ''' <summary>
    ''' Hands the whole object to EvlaLia.ObjectSerializer with "WLPSchedule" as the name.
    ''' DeSerialize uses the same helper for the reverse direction.
    ''' </summary>
    Public Function Serialize() As String
        Return EvlaLia.ObjectSerializer.Serialize(Me, "WLPSchedule")
    End Function
    Public Shared Function DeSerialize(ByVal xmlString As String) As WLPSchedule
        Return EvlaLia.ObjectSerializer.DeSerialize(GetType(WLPSchedule), xmlString)
    End Function
    ''' <summary>
    ''' Replaces one day's trigger text as given, without checking it, so run ValidateTriggerData or
    ''' SortTriggerData first if the text must parse. A value outside Sunday to Saturday matches no
    ''' case and changes nothing.
    ''' </summary>
    Public Sub SetTriggers(ByVal day As DayOfWeek, ByVal triggerString As String)
        Select Case day
            Case DayOfWeek.Sunday
                SundayTriggers = triggerString
            Case DayOfWeek.Monday
                MondayTriggers = triggerString
            Case DayOfWeek.Tuesday
                TuesdayTriggers = triggerString
            Case DayOfWeek.Wednesday
                WednesDayTriggers = triggerString
            Case DayOfWeek.Thursday
                ThursdayTriggers = triggerString
            Case DayOfWeek.Friday
                FridayTriggers = triggerString
            Case DayOfWeek.Saturday
                SaturdayTriggers = triggerString
        End Select
    End Sub
    ''' <summary>
    ''' Returns the stored text for the day, or an empty string for a value outside the seven
    ''' DayOfWeek members.
    ''' </summary>
    Public Function GetTriggers(ByVal day As DayOfWeek) As String
        Dim ts As String = ""
        Select Case day
            Case DayOfWeek.Sunday
                ts = SundayTriggers
            Case DayOfWeek.Monday
                ts = MondayTriggers
            Case DayOfWeek.Tuesday
                ts = TuesdayTriggers
            Case DayOfWeek.Wednesday
                ts = WednesDayTriggers
            Case DayOfWeek.Thursday
                ts = ThursdayTriggers
            Case DayOfWeek.Friday
                ts = FridayTriggers
            Case DayOfWeek.Saturday
                ts = SaturdayTriggers
        End Select
        Return ts
    End Function
    ''' <summary>
    ''' Parses every non-blank line, then returns the lines ordered by time of day and rejoined with
    ''' CR LF. On the first bad line it sets errMsg to "line N, reason" and returns an empty string.
    ''' For example, "stop, 17:00" and "start, 9am" come back as "start, 9am" then "stop, 17:00",
    ''' because 9am is 32400 seconds and 17:00 is 61200.
    ''' </summary>
    Public Shared Function SortTriggerData(ByVal triggerString As String, ByRef errMsg As String) As String
        Dim ts As String = triggerString
        ' Splits on LF only; any CR left over from CR LF input is removed by the Trim below, so
        ' text this method produced can be fed back in.
        Dim t() As String = ts.Split(New Char() {Chr(&HA)})

        ' Counts only non-blank lines, so N in the error message is the line's position among
        ' non-blank lines, not its raw line number.
        Dim linecount As Integer = 1
        ' Never assigned, so every record gets day 0 and the sort orders by seconds alone.
        Dim day As Integer
        Dim seconds As Integer

        Dim errString As String = ""

        Dim retList As List(Of TriggerLineObj) = New List(Of TriggerLineObj)

        Dim line As String
        Dim onBefore As Boolean = False

        For Each line In t
            line = line.Trim
            If line.Length = 0 Then
                Continue For
            End If

            If (Not ParseTriggerLine(line, onBefore, seconds, errString)) Then
                errMsg = "line " & linecount.ToString() & ", " & errString
                Return ""
            End If

            retList.Add(New TriggerLineObj(day, seconds, line, CInt(onBefore)))

            linecount += 1
        Next


        Dim triggercomp As TriggerComparer = New TriggerComparer
        ' List.Sort is not stable, so two lines with the same time may come out in either order.
        retList.Sort(triggercomp)

        Dim lines As New List(Of String)

        ' build the string back up
        For Each tlo As TriggerLineObj In retList
            lines.Add(tlo.Line)
        Next
        Return String.Join(Chr(&HD) + Chr(&HA), lines.ToArray())
    End Function
    ''' <summary>
    ''' Returns True only when SortTriggerData produced text. Empty or all-blank input also gives
    ''' False, and in that case errMsg is left as it was.
    ''' </summary>
    Public Shared Function ValidateTriggerData(ByVal triggerString As String, ByRef errMsg As String) As Boolean
        Return (SortTriggerData(triggerString, errMsg).Length <> 0)
    End Function
    ''' <summary>
    ''' Converts a clock string to seconds after midnight, or returns -1 when it cannot be read.
    ''' Digits and colons form the hour and minute part, and they must all come before any of the
    ''' letters a, p, m or spaces; any other character fails. Accepts hh:mm, h:mm, hhmm and hmm,
    ''' read as 24-hour time when no letters are present and as 12-hour time when an a or p appears.
    ''' </summary>
    Public Shared Function TimeParser(ByVal timeString As String) As Integer
        Dim validchars As String = "0123456789:"
        Dim amvalidchars As String = "aApPMm "

        Dim foundam As Boolean = False

        Dim HMString As String = ""
        Dim AMStrubg As String = ""

        For Each c As Char In timeString
            If validchars.IndexOf(c) > -1 Then
                If (AMStrubg.Length > 0) Then
                    'hmm invalid, this is junk in the middle of the string
                    Return -1
                End If
                HMString += c

            ElseIf amvalidchars.IndexOf(c) > -1 Then
                AMStrubg += c
            Else
                'hmm bad char, fail
                Return -1
            End If
        Next


        Dim hm As Integer = -1
        Dim min As Integer = -1

        ' Five characters must split into exactly two parts at a colon: "13:05" gives 13 and 5,
        ' while "13050" has no colon and fails.
        If HMString.Length = 5 Then
            'in hh:mm format
            Dim tparts() As String = HMString.Split(New Char() {CChar(":")})
            If (tparts.Length = 2) Then
                If (Not Integer.TryParse(tparts(0), hm)) Then
                    Return -1
                End If
                If (Not Integer.TryParse(tparts(1), min)) Then
                    Return -1
                End If
            Else
                Return -1
            End If
        ElseIf HMString.Length = 4 Then
            'h:mm or hhmm format
            Dim tparts() As String = HMString.Split(New Char() {CChar(":")})
            ' With one colon the parts are the hour and the minute, so "7:45" gives 7 and 45. With
            ' no colon the first two digits are the hour and the last two are the minute, so
            ' "0930" gives 9 and 30.
            If (tparts.Length = 2) Then
                If (Not Integer.TryParse(tparts(0), hm)) Then
                    Return -1
                End If
                If (Not Integer.TryParse(tparts(1), min)) Then
                    Return -1
                End If
            Else
                ' hmm
                If (Not Integer.TryParse(HMString.Substring(2), min)) Then
                    Return -1
                End If
                If (Not Integer.TryParse(HMString.Substring(0, 2), hm)) Then
                    Return -1
                End If
            End If
        ElseIf HMString.Length = 3 Then
            ' Three characters are read as one hour digit followed by two minute digits, so "930"
            ' is 9:30, and "9:3" fails because ":3" does not parse.
            If (Not Integer.TryParse(HMString.Substring(1), min)) Then
                Return -1
            End If
            If (Not Integer.TryParse(HMString.Substring(0, 1), hm)) Then
                Return -1
            End If
        Else
            ' hmm
            Return -1
        End If

        'validate min, hm numbers
        Dim trimmedam As String
        trimmedam = AMStrubg.Trim()
        ' The mode is decided only by whether the letters contain an a or a p; m is optional and
        ' letter order is not checked. Letters that contain neither a nor p, such as "m" alone,
        ' end at the final Return -1.
        If trimmedam.Length = 0 Then
            ' no AM, valid values are 0 - 23 hours, min 0-59
            If (hm > 23) Then Return -1
            If (min > 59) Then Return -1
            ' ok
            Return hm * 3600 + min * 60
        ElseIf AMStrubg.Contains("a") OrElse AMStrubg.Contains("A") Then
            ' AM, valid hours are 0 - 12, min 0-59, 12 AM is midnight
            If (hm <= 11 AndAlso min <= 59) Then Return hm * 3600 + min * 60
            ' 12 AM maps to midnight, so "12:15am" gives 15 * 60 = 900.
            If (hm = 12 AndAlso min <= 59) Then Return min * 60
            Return -1
        ElseIf AMStrubg.Contains("p") OrElse AMStrubg.Contains("P") Then
            ' PM, valid is 1-12 then min 0-59
            If (hm > 12) Then Return -1
            If (hm <= 0) Then Return -1
            If (min > 59) Then Return -1
            ' ok
            If hm = 12 Then
                ' 12 PM is noon and stays at 12 hours, while other PM hours add 12 hours, so
                ' "7:30pm" gives 7*3600 + 30*60 + 43200 = 70200.
                Return hm * 3600 + min * 60
            End If
            Return hm * 3600 + min * 60 + 12 * 3600
        End If
        Return -1

    End Function
    ''' <summary>
    ''' Checks one "mode, time" line: it needs exactly one comma, a mode of start, stop, on or off
    ''' in any letter case, and a time that TimeParser accepts. On success OnMode is 1 for start or
    ''' on and 0 for stop or off, and Seconds holds the time. On failure errMsg names the reason,
    ''' and OnMode may already have been set.
    ''' </summary>
    Public Shared Function ParseTriggerLine(ByVal line As String, ByRef OnMode As Integer, ByRef Seconds As Integer, ByRef errMsg As String) As Boolean
        ' A time that contains a comma, or a line with extra fields, gives a part count other than
        ' two and is rejected here.
        Dim parts() As String = line.Split(New Char() {CChar(",")})
        If (parts.Length <> 2) Then
            errMsg = "invalid parameter count"
            Return False
        End If
        Dim t1 As String = parts(0).Trim()
        Dim t2 As String = parts(1).Trim()
        Dim s As String

        Dim validmodes() As String = New String() {"start", "stop", "on", "off"}

        Dim failedmode As Boolean = True

        For Each s In validmodes
            If (String.Compare(t1, s, True) = 0) Then
                If (s = "on" OrElse s = "start") Then
                    OnMode = 1
                Else
                    OnMode = 0
                End If
                failedmode = False
                Exit For
            End If
        Next

        If (failedmode) Then
            errMsg = "invalid mode"
            Return False
        End If
        Seconds = TimeParser(t2)
        If (Seconds = -1) Then
            errMsg = "invalid time"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Turns seconds after midnight into h:mm, padding minutes to two digits and dropping leftover
    ''' seconds: 70200 gives "19:30" and 34200 gives "9:30". The / operator divides as Double, and
    ''' Truncate brings the result back to a whole number.
    ''' </summary>
    Public Shared Function FormatTimeOfDaySeconds(ByVal seconds As Integer) As String
        Dim hours As Integer = Math.Truncate(seconds / 3600)
        Dim minutes As Integer = Math.Truncate((seconds - hours * 3600) / 60)
        Return String.Format("{0}:{1}", hours.ToString(), minutes.ToString("D2"))
    End Function
    ''' <summary>
    ''' Parses one day's stored text and appends one record per non-blank line to the caller's list,
    ''' which must already exist and is not cleared first. On a bad line it returns False with
    ''' errMsg set to "line N, reason", and records added before that line stay in the list. When
    ''' sort is True, the whole list, including any earlier entries, is ordered by day and then by
    ''' time.
    ''' </summary>
    Public Function GetTriggerLineObjects(ByVal day As DayOfWeek, ByVal sort As Boolean, ByRef triggers As List(Of TriggerLineObj), ByRef errMsg As String) As Boolean
        Dim s As String = GetTriggers(day)

        'iterate thru all triggers lines
        'parse line
        'add to return object

        Dim t() As String = s.Split(New Char() {Chr(&HA)})

        Dim linecount As Integer = 1
        Dim time As Integer
        Dim onmode As Integer
        Dim errString As String = ""

        Dim retList As List(Of TriggerLineObj) = triggers

        Dim line As String
        For Each line In t
            line = line.Trim
            If line.Length = 0 Then
                Continue For
            End If

            If Not ParseTriggerLine(line, onmode, time, errString) Then
                errMsg = "line " & linecount.ToString() & ", " & errString
                Return False
            End If

            ' The day is stored as its DayOfWeek number, from Sunday = 0 through Saturday = 6.
            retList.Add(New TriggerLineObj(CInt(day), time, line, onmode))

            linecount += 1
        Next

        If (sort) Then
            Dim triggercomp As TriggerComparer = New TriggerComparer
            retList.Sort(triggercomp)
        End If
        Return True
    End Function


    ''' <summary>
    ''' Orders records by Day and then by Seconds, both ascending; records with the same day and
    ''' time compare as 0.
    ''' </summary>
    Private Class TriggerComparer
        Implements IComparer(Of TriggerLineObj)

        Public Function Compare(ByVal line1 As TriggerLineObj, ByVal line2 As TriggerLineObj) As Integer Implements System.Collections.Generic.IComparer(Of TriggerLineObj).Compare
            If line1.Day < line2.Day Then
                Return -1
            ElseIf line1.Day = line2.Day Then
                If line1.Seconds < line2.Seconds Then
                    Return -1
                ElseIf line1.Seconds = line2.Seconds Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                Return 1
            End If
        End Function
    End Class

    ''' <summary>
    ''' One parsed trigger line: the day number, the seconds after midnight, the trimmed source
    ''' text, and OnMode as passed in by the caller (1 for start or on and 0 for stop or off when it
    ''' comes from ParseTriggerLine).
    ''' </summary>
    Public Class TriggerLineObj
        Sub New(ByVal day As Integer, ByVal seconds As Integer, ByVal line As String, ByVal mode As Integer)
            Me.Day = day
            Me.Seconds = seconds
            Me.Line = line
            Me.OnMode = mode
        End Sub
        Public Day As Integer = 0
        Public Seconds As Integer = 0
        Public Line As String = ""
        Public OnMode As Integer = 0
    End Class

    ''' <summary>
    ''' Builds a comma-separated list of the enabled day codes in Sunday-to-Saturday order, using
    ''' the XML attribute codes. With Monday and Friday enabled it gives "m,f", and with no days
    ''' enabled it gives an empty string.
    ''' </summary>
    Public Function MakeEnabledDaysString() As String
        Dim ret As String = ""

        If sunday Then
            ret = "su"
        End If

        If monday Then
            If ret.Length() <> 0 Then
                ret &= ",m"
            Else
                ret = "m"
            End If
        End If

        If tuesday Then
            If ret.Length() <> 0 Then
                ret &= ",tu"
            Else
                ret = "tu"
            End If
        End If

        If wednesday Then
            If ret.Length() <> 0 Then
                ret &= ",w"
            Else
                ret = "w"
            End If
        End If

        If thursday Then
            If ret.Length() <> 0 Then
                ret &= ",th"
            Else
                ret = "th"
            End If
        End If

        If friday Then
            If ret.Length() <> 0 Then
                ret &= ",f"
            Else
                ret = "f"
            End If
        End If

        If saturday Then
            If ret.Length() <> 0 Then
                ret &= ",sa"
            Else
                ret = "sa"
            End If
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Works like GetTriggerLineObjects across every day whose flag is set, appending to the
    ''' caller's list and stopping at the first bad line. With sort set, the result runs in week
    ''' order starting from Sunday at 00:00.
    ''' </summary>
    Public Function GetAllTriggerLineObjectsForEnabledDays(ByVal sort As Boolean, ByRef triggers As List(Of TriggerLineObj), ByRef errMsg As String) As Boolean

        Dim retList As List(Of TriggerLineObj) = triggers
        ' The index order matches DayOfWeek numbering, so i can be cast to DayOfWeek and also
        ' stored as the record's day.
        Dim days() As Boolean = {sunday, monday, tuesday, wednesday, thursday, friday, saturday}
        Dim t() As String
        Dim i As Integer

        For i = 0 To 6 Step 1
            If Not days(i) Then
                Continue For
            End If

            Dim s As String = GetTriggers(CType(i, DayOfWeek))


            t = s.Split(New Char() {Chr(&HA)})

            ' Reset for each day, so the line number in an error is counted within that day's
            ' text, and the message does not say which day the line came from.
            Dim linecount As Integer = 1
            Dim time As Integer
            Dim onmode As Integer
            Dim errString As String = ""


            Dim line As String
            For Each line In t
                line = line.Trim
                If line.Length = 0 Then
                    Continue For
                End If

                If Not ParseTriggerLine(line, onmode, time, errString) Then
                    errMsg = "line " & linecount.ToString() & ", " & errString
                    Return False
                End If

                retList.Add(New TriggerLineObj(i, time, line, onmode))

                linecount += 1
            Next

        Next

        If (sort) Then
            Dim triggercomp As TriggerComparer = New TriggerComparer
            retList.Sort(triggercomp)
        End If
        Return True
    End Function


End Class
