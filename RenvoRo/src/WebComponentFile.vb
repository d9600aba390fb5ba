''' <summary>
''' Carries the description of one extra file that a web page component needs alongside its HTML: a
''' full path, a category from MP500FileTypes, resize flags and target sizes, and alternative
''' payloads held as string data or a Bitmap with their own flags. It holds data only and runs no
''' logic, so the rules about which fields matter belong to whatever reads the list. WPCBackground,
''' WPCCenteredStaticImage and WPCCenteredStaticText each create one per image in
''' GetAdditionalFileList. They set FullName, the browser category and the resize flags, and leave
''' the string, bitmap and size fields at their defaults.
''' </summary>
Public Class WebComponentFile

    Public Enum MP500FileTypes
        browser
        video
        playlist
        image
    End Enum

#Region "Properties"
    Private mIsString As Boolean = False
    Public Property IsString() As Boolean
        Get
            Return mIsString
        End Get
        Set(ByVal value As Boolean)
            mIsString = value
        End Set
    End Property

    Private mFullname As String = ""
    ''' <summary>
    ''' The full path name to the file.
    ''' </summary>
    Public Property FullName() As String
        Get
            Return mFullname
        End Get
        Set(ByVal value As String)
            mFullname = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to browser, the same category each of the three components also sets explicitly.
    ''' </summary>
    Private mFileType As MP500FileTypes = MP500FileTypes.browser
    ''' <summary>
    ''' The type of file this is.  
    ''' This determines in what part of the SmartBook the file resides.
    ''' </summary>
    Public Property MP500FileType() As MP500FileTypes
        Get
            Return mFileType
        End Get
        Set(ByVal value As MP500FileTypes)
            mFileType = value
        End Set
    End Property

    Private mStringData As String = ""
    ''' <summary>
    ''' If IsString is true, the contents of the file are held in this member
    ''' </summary>
    Public Property StringData() As String
        Get
            Return mStringData
        End Get
        Set(ByVal value As String)
            mStringData = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. WPCBackground and WPCCenteredStaticText set it True, while
    ''' WPCCenteredStaticImage copies its own ResizeToFit option.
    ''' </summary>
    Private mResizeToFit As Boolean = False
    Public Property ResizeToFit() As Boolean
        Get
            Return mResizeToFit
        End Get
        Set(ByVal value As Boolean)
            mResizeToFit = value
        End Set
    End Property

    Private mResizeableImage As Boolean = False
    Public Property IsResizeableImage() As Boolean
        Get
            Return mResizeableImage
        End Get
        Set(ByVal value As Boolean)
            mResizeableImage = value
        End Set
    End Property

    Private mIsBitmap As Boolean = False
    Public Property IsBitmap() As Boolean
        Get
            Return mIsBitmap
        End Get
        Set(ByVal value As Boolean)
            mIsBitmap = value
        End Set
    End Property

    Private mBitmap As Bitmap = Nothing
    Public Property BitmapObject() As Bitmap
        Get
            Return mBitmap
        End Get
        Set(ByVal value As Bitmap)
            mBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' ResizeWidth and ResizeHeight start at 0, and none of the three components sets them.
    ''' </summary>
    Private mResizeWidth As Integer = 0
    Public Property ResizeWidth() As Integer
        Get
            Return mResizeWidth
        End Get
        Set(ByVal value As Integer)
            mResizeWidth = value
        End Set
    End Property

    Private mResizeHeight As Integer = 0
    Public Property ResizeHeight() As Integer
        Get
            Return mResizeHeight
        End Get
        Set(ByVal value As Integer)
            mResizeHeight = value
        End Set
    End Property
#End Region

End Class
