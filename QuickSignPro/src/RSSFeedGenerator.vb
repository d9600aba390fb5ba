' Builds an RSS 2.0 document as a string from a channel and a list of items, and reads an RSS
' document from a file or string back into the same data classes. GenerateSimpleRSSFile fills only
' the channel title and passes it to PubRss, which writes the XML into memory and returns it as
' text. Both readers let DataSet.ReadXml infer the tables, then copy item titles, item
' descriptions and the first channel title into the caller's RSSDataObj.
Imports System.IO
Imports System.Xml

Public Class RSSFeedGenerator

	Public Class RssChannel
		Public Title As String = String.Empty
		Public Url As String = String.Empty
		Public Desc As String = String.Empty
	End Class

	Public Class RSSItem
		Public TitleText As String = String.Empty
		Public DescriptionText As String = String.Empty
	End Class

	''' <summary>
	''' Filled by the two readers; Items is only appended to, so reusing one object across reads
	''' accumulates items.
	''' </summary>
	Public Class RSSDataObj
		Public Channel As New RssChannel
		Public Items As New List(Of RSSItem)
	End Class

	''' <summary>
	''' Url and Desc stay empty, so PubRss writes a single space for the channel link and
	''' description.
	''' </summary>
	Public Shared Function GenerateSimpleRSSFile(mainTitle As String, items As List(Of RSSItem)) As String
		Dim rc As New RssChannel
		rc.Title = mainTitle
		Return PubRss(rc, items)
	End Function

	''' <summary>
	''' Create an RSS 2.0 feed
	''' </summary>
	''' <param name="oRss"></param>
	''' <param name="items"></param>
	''' <remarks></remarks>
	Public Shared Function PubRss(oRss As RssChannel, items As List(Of RSSItem)) As String
		'memory stream
		Dim output As New System.IO.MemoryStream
		Dim strDs As String

		'Write data to stream
		Dim nowUtc = DateTime.UtcNow
		' Taken once, so every item carries the same pubDate, the current UTC time; invariant
		' culture keeps the day and month names in English.
		strDs = nowUtc.ToString("ddd, d MMM yyyy HH:mm:ss +0000", System.Globalization.CultureInfo.InvariantCulture)
		' The same ASCII encoding is used to turn the stream back into text below, so the returned
		' string matches the bytes written.
		Dim doc As XmlTextWriter = New XmlTextWriter(output, System.Text.Encoding.ASCII)
		doc.Formatting = Formatting.Indented

		doc.WriteStartElement("rss")
		doc.WriteAttributeString("version", "2.0")

		doc.WriteStartElement("channel")

		' An empty value becomes a single space so every element gets text content; the item
		' fields below follow the same rule.
		doc.WriteElementString("title", IIf(oRss.Title = String.Empty, " ", oRss.Title))
		doc.WriteElementString("link", IIf(oRss.Url = String.Empty, " ", oRss.Url))
		doc.WriteElementString("description", IIf(oRss.Desc = String.Empty, " ", oRss.Desc))

		For Each rssx In items
			doc.WriteStartElement("item")
			doc.WriteElementString("title", IIf(rssx.TitleText = String.Empty, " ", rssx.TitleText))
			doc.WriteElementString("link", " ")
			doc.WriteElementString("description", IIf(rssx.DescriptionText = String.Empty, " ", rssx.DescriptionText))
			doc.WriteElementString("pubDate", strDs)
			doc.WriteEndElement()
		Next

		' Closes channel, then rss; Flush pushes buffered output into the memory stream before it
		' is read.
		doc.WriteEndElement()
		doc.WriteEndElement()
		doc.Flush()

		Dim myUTF8Encoding As New System.Text.ASCIIEncoding
		Dim ret = myUTF8Encoding.GetString(output.ToArray)
		Return ret
	End Function

	''' <summary>
	''' rdObj must already exist, since items and the channel title are written into it. On a read
	''' failure errmsg gets the message and False is returned, but any tables already loaded are
	''' still copied.
	''' </summary>
	Public Shared Function ConvertRSSFromFile(filename As String, ByRef rdObj As RSSDataObj, ByRef errmsg As String) As Boolean
		Dim oRetDs As Boolean = True
		Dim ds As New DataSet
		Try
			Using oStreamRead As New StreamReader(filename)
				Dim oReadXML As New XmlTextReader(oStreamRead)
				' Clearing the resolver stops the reader from fetching external DTDs or entities
				' named in the document.
				oReadXML.XmlResolver = Nothing
				ds.ReadXml(oReadXML)
				oReadXML.Close()
				oStreamRead.Close()
			End Using
		Catch myEx As Exception
			errmsg = myEx.Message
			oRetDs = False
		End Try

		' A missing title or description column leaves that field as an empty string.
		For Each dt As System.Data.DataTable In ds.Tables
			Select Case dt.TableName
				Case "item"
					Dim ind_title As Integer = dt.Columns.IndexOf("title")
					Dim ind_description As Integer = dt.Columns.IndexOf("description")
					For Each dr As DataRow In dt.Rows
						Dim ri As New RSSItem
						If ind_title <> -1 Then ri.TitleText = dr(ind_title).ToString()
						If ind_description <> -1 Then ri.DescriptionText = dr(ind_description).ToString()
						rdObj.Items.Add(ri)
					Next
				Case "channel"
					If Not dt.Rows.Count = 0 Then
						Dim ind_title As Integer = dt.Columns.IndexOf("title")
						' When there is more than one channel row, only the first one's title is
						' used.
						If ind_title <> -1 Then rdObj.Channel.Title = dt.Rows(0)(ind_title)
					End If
			End Select
		Next
		Return oRetDs
	End Function

	Public Shared Function ConvertRSSFromXMLString(xml As String, ByRef rdObj As RSSDataObj, ByRef errmsg As String) As Boolean
		Dim oByteSource() As Byte
		Dim utf8Enc As New System.Text.UTF8Encoding
		' UTF-8 bytes match the StreamReader's default encoding, so the text is read back
		' unchanged.
		oByteSource = utf8Enc.GetBytes(xml)
		Dim oMemory As New System.IO.MemoryStream(oByteSource)

		Dim oRetDs As Boolean = True
		Dim ds As New DataSet
		Try
			Dim oStreamRead As New StreamReader(oMemory)
			Dim oReadXML As New XmlTextReader(oStreamRead)
			oReadXML.XmlResolver = Nothing
			ds.ReadXml(oReadXML)
			oReadXML.Close()
			oStreamRead.Close()
		Catch myEx As Exception
			errmsg = myEx.Message
			oRetDs = False
		End Try

		For Each dt As System.Data.DataTable In ds.Tables
			Select Case dt.TableName
				Case "item"
					Dim ind_title As Integer = dt.Columns.IndexOf("title")
					Dim ind_description As Integer = dt.Columns.IndexOf("description")
					For Each dr As DataRow In dt.Rows
						Dim ri As New RSSItem
						If ind_title <> -1 Then ri.TitleText = dr(ind_title).ToString()
						If ind_description <> -1 Then ri.DescriptionText = dr(ind_description).ToString()
						rdObj.Items.Add(ri)
					Next
				Case "channel"
					If Not dt.Rows.Count = 0 Then
						Dim ind_title As Integer = dt.Columns.IndexOf("title")
						If ind_title <> -1 Then rdObj.Channel.Title = dt.Rows(0)(ind_title)
					End If
			End Select

		Next
		Return oRetDs
	End Function


End Class
