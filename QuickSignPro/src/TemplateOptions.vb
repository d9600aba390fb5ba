' Keeps a list of template file names and turns it into indented XML text and back, and defines
' option objects that are edited in a property grid. TemplateList.Serialize writes the instance
' through XmlSerializer into memory and decodes the bytes as UTF-8, and DeSerialize reverses this.
' TemplateOptions keeps its background color as a Color for the grid and also exposes it as a hex
' string, because the serializer ignores the Color property. LayoutOrientationConvertor offers a
' fixed drop-down of orientation strings but still accepts typed text.
Imports System.Drawing.Design
Imports System.ComponentModel


Public Class TemplateList

    Private mList As New List(Of String)

    Public Property TemplateFileNames() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal value As List(Of String))
            ' The setter replaces the list reference, so a caller still holding the old list no
            ' longer sees changes made through this object.
            mList = value
        End Set
    End Property

    Public Function Serialize() As String
        Dim ms As New IO.MemoryStream

        Dim settings As New Xml.XmlWriterSettings

        settings.NewLineChars = vbCrLf
        settings.Indent = True
        ' The default UTF8Encoding constructor emits no byte order mark, so the decoded string
        ' begins directly with the XML declaration.
        Dim myEncoder As New System.Text.UTF8Encoding
        settings.Encoding = myEncoder

        Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(ms, settings)
        Try
            Dim x As New Xml.Serialization.XmlSerializer(GetType(TemplateList))
            x.Serialize(writer, Me)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Return UTF8ByteArrayToString(ms.ToArray)
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As TemplateList

        Dim result As TemplateList

        Dim xmlS As New Xml.Serialization.XmlSerializer(GetType(TemplateList))

        Dim strRead As New System.IO.StringReader(xmlString)

        Try

            ' Malformed or non-matching XML throws here, and the catch substitutes a new
            ' TemplateList with an empty list, so a bad string yields an empty result instead of
            ' an exception.
            result = DirectCast(xmlS.Deserialize(strRead), TemplateList)
        Catch ex As Exception
            Dim newo As New TemplateList
            result = newo
        End Try

        strRead.Close()

        Return result

    End Function

    Private Function UTF8ByteArrayToString(ByVal characters As Byte()) As String

        Dim encoding As New System.Text.UTF8Encoding()
        Dim constructedString As String = encoding.GetString(characters)
        Return (constructedString)

    End Function

    Private Function StringToUTF8ByteArray(ByVal pXmlString As String) As Byte()

        Dim encoding As New System.Text.UTF8Encoding()
        Dim byteArray() As Byte = encoding.GetBytes(pXmlString)
        Return byteArray

    End Function

End Class

Public Class TemplateObj

    Private mBrowserFiles As CCMServerLib.SmartFileList

   End Class

Public Class TemplateOptions
    Private mBackgroundColor As Color = Color.Black
    Private mName As String = ""
    Private mImageFile As String = ""
    Private mAdditionalOrientations As String = "none"

    <Category("Appearance"), _
        Xml.Serialization.XmlIgnore(), _
    Description("Background color."), _
    DisplayName("Background Color")> _
    Public Property BackgroundColor() As Color
        Get
            Return mBackgroundColor
        End Get
        Set(ByVal Value As Color)
            mBackgroundColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid, this string is what XmlSerializer writes and reads for the background
    ''' color, and it converts through the hex helpers on every access.
    ''' </summary>
    <Browsable(False)> _
    Public Property XMLBackgroundColor() As String
        Get
            Return EvlaLia.ColorUtils.ColorToHex(mBackgroundColor)
        End Get
        Set(ByVal value As String)
            mBackgroundColor = EvlaLia.ColorUtils.HexToColor(value)
        End Set
    End Property

    ''' <summary>
    ''' ReadOnly only blocks editing in the property grid, so code can still assign the name through
    ''' the setter.
    ''' </summary>
    <Description("Canvas user defined name."), _
            DisplayName("Name"), Category("Misc"), _
            [ReadOnly](True)> _
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    <Description("Background Image."), _
            DisplayName("Background Image"), _
            Editor(GetType(SingleImageFileEditor), _
                GetType(UITypeEditor)), _
        Category("Misc")> Public Property BackgroundImage() As String
        Get
            Return mImageFile
        End Get
        Set(ByVal value As String)
            mImageFile = value
        End Set
    End Property
End Class

Public Class LayoutOrientationConvertor

    Inherits StringConverter

    ''' <summary>
    ''' These four strings become the drop-down entries, in the order listed.
    ''' </summary>
    Private Orientations As String() = New String() {"none", "flip horizontal", "flip vertical", "flip horizontal and vertical"}

    ' Indicates that a list of standard values is supported
    Public Overrides Function GetStandardValuesSupported( _
       ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ' Yields the list of values to display
    Public Overrides Function GetStandardValues( _
       ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(Orientations)
    End Function

    ' Reports that you can enter a custom value
    Public Overrides Function GetStandardValuesExclusive( _
       ByVal context As ITypeDescriptorContext) As Boolean
        ' Returning False lets the grid accept typed values outside the list, so consumers may
        ' receive strings other than these four.
        Return False
    End Function

End Class
