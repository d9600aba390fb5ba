' Holds a media player's grid settings: the background colour, whether to use an existing MP500
' playlist, that playlist's name, and a list of media files. Values live in the base class's named
' entries. The constructor seeds each key so the Boolean and list getters always find stored text
' or a list to read. PLList limits the playlist name to five fixed choices.
Imports EvlaLia

Public Class PropNCMediaPlayer
    Inherits PropNCBase

    Public Sub New(ByVal nc As NodeContainer)
        MyBase.New(nc)
        SetProperty("Background Color", ColorUtils.ColorToHex(Color.White))
        ' False is stored as the text "False", which Convert.ToBoolean in UseExistingPlaylist
        ' turns back into False.
        SetProperty("Use Existing Playlist", False)
        ' "H1" agrees with the DefaultValue attribute on PlaylistName and with the first name
        ' PLList offers.
        SetProperty("Playlist Name", "H1")
        SetPropertyList("Media Playlist", New List(Of String))
    End Sub

    <System.ComponentModel.Description("Background color.")> _
    <System.ComponentModel.DisplayName("Background Color")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property BackgroundColor() As Drawing.Color
        Get
            Return ColorUtils.HexToColor(GetProperty("Background Color"))
        End Get
        Set(ByVal value As Drawing.Color)
            SetProperty("Background Color", ColorUtils.ColorToHex(value))
        End Set
    End Property

    <System.ComponentModel.Category("Playlist")> _
      <System.ComponentModel.DisplayName("Use Existing Playlist")> _
    <System.ComponentModel.Description("True to use a pre-loaded MP500 playlist.")> _
    Public Property UseExistingPlaylist() As Boolean
        Get
            Return Convert.ToBoolean(GetProperty("Use Existing Playlist"))
        End Get
        Set(ByVal value As Boolean)
            SetProperty("Use Existing Playlist", value)
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(PLList))> _
    <System.ComponentModel.Category("Playlist")> _
   <System.ComponentModel.DefaultValue("H1")> _
     <System.ComponentModel.DisplayName("Playlist Name")> _
    <System.ComponentModel.Description("MP500 playlist name.")> _
    Public Property PlaylistName() As String
        Get
            Return GetProperty("Playlist Name")
        End Get
        Set(ByVal value As String)
            SetProperty("Playlist Name", value)
        End Set
    End Property


    Private mFileList As New List(Of String)

    <System.ComponentModel.Editor(GetType(PlayListEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Category("Playlist")> _
    <System.ComponentModel.DisplayName("Media Playlist")> _
      <System.ComponentModel.Description("Playlist of videos to be played by the media player.")> _
    Public Property MediaPlaylist() As PlaylistFiles
        Get
            ' Each read wraps the stored list in a new PlaylistFiles. Edits reach storage only
            ' when the grid assigns the property, and the setter then stores value.Value under the
            ' same key.
            Return New PlaylistFiles(GetPropertyList("Media Playlist"))
        End Get
        Set(ByVal value As PlaylistFiles)
            SetPropertyList("Media Playlist", value.Value)
        End Set
    End Property

End Class

''' <summary>
''' Gives PlaylistName a drop-down of the five names H1 to H5. Returning True from
''' GetStandardValuesExclusive makes the grid reject any other text.
''' </summary>
Public Class PLList
    Inherits System.ComponentModel.StringConverter

    Private PastaNames As String() = New String(4) {"H1", "H2", "H3", "H4", "H5"}

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(PastaNames)
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
