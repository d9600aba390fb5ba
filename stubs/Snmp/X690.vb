' Stands in for the X690 part of the SNMP library behind SNMPCommander: BER (ITU-T X.690) values
' as SNMP v1/v2c messages carry them, with their encoding, decoding and text form.
Namespace X690

    ''' <summary>
    ''' One BER value: its tag and its content bytes. Constructed values (SEQUENCE, PDUs) hold the
    ''' encoding of their items as content.
    ''' </summary>
    Public Class Universal
        Public Tag As Byte
        Public Data As Byte()

        Friend Shared ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

        Public Sub New(ByVal tag As Byte, ByVal data As Byte())
            Me.Tag = tag
            Me.Data = data
        End Sub

        ''' <summary>INTEGER, in the fewest two's complement bytes.</summary>
        Public Sub New(ByVal value As Integer)
            Me.New(2, IntegerBytes(value))
        End Sub

        ''' <summary>OCTET STRING; each character is one byte (ISO-8859-1).</summary>
        Public Sub New(ByVal value As String)
            Me.New(4, Latin1.GetBytes(value))
        End Sub

        ''' <summary>OBJECT IDENTIFIER.</summary>
        Public Sub New(ByVal oid As UInteger())
            Me.New(6, OidBytes(oid))
        End Sub

        ''' <summary>A constructed value made of the given items in order.</summary>
        Public Sub New(ByVal tag As Byte, ByVal ParamArray items As Universal())
            Me.New(tag, items.SelectMany(Function(u) u.Encode()).ToArray())
        End Sub

        Private Shared Function IntegerBytes(ByVal v As Long) As Byte()
            Dim b As New List(Of Byte)
            Do
                b.Insert(0, CByte(v And &HFF))
                v >>= 8
            Loop Until (v = 0 AndAlso (b(0) And &H80) = 0) OrElse (v = -1 AndAlso (b(0) And &H80) <> 0)
            Return b.ToArray()
        End Function

        ' The first two arcs share one number (40 * a + b); each number is written in base 128,
        ' high bit set on all but its last byte.
        Private Shared Function OidBytes(ByVal oid As UInteger()) As Byte()
            Dim b As New List(Of Byte)
            Dim arcs As New List(Of UInteger) From {oid(0) * 40UI + If(oid.Length > 1, oid(1), 0UI)}
            arcs.AddRange(oid.Skip(2))
            For Each v As UInteger In arcs
                Dim chunk As New List(Of Byte) From {CByte(v And &H7FUI)}
                v >>= 7
                While v > 0
                    chunk.Insert(0, CByte((v And &H7FUI) Or &H80UI))
                    v >>= 7
                End While
                b.AddRange(chunk)
            Next
            Return b.ToArray()
        End Function

        ''' <summary>Tag, definite length (short or long form), content.</summary>
        Public Function Encode() As Byte()
            Dim b As New List(Of Byte) From {Tag}
            Dim n As Integer = Data.Length
            If n < &H80 Then
                b.Add(CByte(n))
            Else
                Dim len As Byte() = BitConverter.GetBytes(n).Reverse().SkipWhile(Function(x) x = 0).ToArray()
                b.Add(CByte(&H80 Or len.Length))
                b.AddRange(len)
            End If
            b.AddRange(Data)
            Return b.ToArray()
        End Function

        ''' <summary>Reads one value at pos and moves pos past it.</summary>
        Public Shared Function Decode(ByVal buf As Byte(), ByRef pos As Integer) As Universal
            Dim tag As Byte = buf(pos)
            Dim n As Integer = buf(pos + 1)
            pos += 2
            If n >= &H80 Then
                Dim count As Integer = n And &H7F
                n = 0
                For i As Integer = 1 To count
                    n = (n << 8) Or buf(pos)
                    pos += 1
                Next
            End If
            If pos + n > buf.Length Then Throw New FormatException("BER value runs past the end of the packet")
            Dim data(n - 1) As Byte
            Array.Copy(buf, pos, data, 0, n)
            pos += n
            Return New Universal(tag, data)
        End Function

        ''' <summary>The items of a constructed value.</summary>
        Public Function Items() As List(Of Universal)
            Dim list As New List(Of Universal)
            Dim pos As Integer = 0
            While pos < Data.Length
                list.Add(Decode(Data, pos))
            End While
            Return list
        End Function

        ''' <summary>INTEGER as signed; Counter32, Gauge32, TimeTicks and Counter64 as unsigned.</summary>
        Public Function ToLong() As Long
            Dim v As Long = If(Tag = 2 AndAlso Data.Length > 0 AndAlso Data(0) >= &H80, -1L, 0L)
            For Each x As Byte In Data
                v = (v << 8) Or x
            Next
            Return v
        End Function

        Public Function ToOid() As UInteger()
            Dim arcs As New List(Of UInteger)
            Dim v As UInteger = 0
            For Each x As Byte In Data
                v = (v << 7) Or (x And &H7FUI)
                If (x And &H80) = 0 Then
                    If arcs.Count = 0 Then
                        arcs.Add(Math.Min(v \ 40UI, 2UI))
                        arcs.Add(v - arcs(0) * 40UI)
                    Else
                        arcs.Add(v)
                    End If
                    v = 0
                End If
            Next
            Return arcs.ToArray()
        End Function

        ''' <summary>
        ''' Numbers in decimal, strings as their characters, OIDs dotted, IpAddress as a.b.c.d. The
        ''' v2c exceptions (noSuchObject, noSuchInstance, endOfMibView) read "... unimplemented".
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case Tag
                Case 2, &H41, &H42, &H43, &H46
                    Return ToLong().ToString()
                Case 4
                    Return Latin1.GetString(Data)
                Case 5
                    Return ""
                Case 6
                    Return String.Join(".", ToOid())
                Case &H40
                    Return String.Join(".", Data)
                Case &H80
                    Return "noSuchObject unimplemented"
                Case &H81
                    Return "noSuchInstance unimplemented"
                Case &H82
                    Return "endOfMibView unimplemented"
                Case Else
                    Return BitConverter.ToString(Data)
            End Select
        End Function
    End Class

End Namespace
