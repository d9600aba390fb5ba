Imports System.Drawing

''' <summary>
''' Every property only stores and returns its field, with no checks. IsString, IsBitmap and
''' IsResizeableImage are independent flags, and nothing keeps them consistent with each other or
''' with StringData and BitmapObject.
''' </summary>
Public Class OLDWebComponentFile
    ''' <summary>
    ''' The explicit numbers keep each member's value if members are reordered. The default is
    ''' browser.
    ''' </summary>
    Public Enum MP500FileTypes
        browser = 0
        video = 1
        playlist = 2
        image = 3
    End Enum
    Private mIsString As Boolean = False
    Private mFullname As String = ""
    Private mFileType As MP500FileTypes = MP500FileTypes.browser
    Private mStringData As String = ""
    ''' <summary>
    ''' ResizeToFit is a separate flag from IsResizeableImage, and neither is tied here to the
    ''' stored width and height.
    ''' </summary>
    Private mResizeToFit As Boolean = False
    Private mResizeableImage As Boolean = False
    Private mIsBitmap As Boolean = False
    ''' <summary>
    ''' Starts as Nothing, so BitmapObject returns Nothing until a bitmap is assigned.
    ''' </summary>
    Private mBitmap As Bitmap = Nothing
    ''' <summary>
    ''' Zero means no size has been set.
    ''' </summary>
    Private mResizeHeight As Integer = 0
    ''' <summary>
    ''' Width and height are stored separately, so setting one leaves the other at its current
    ''' value, which is zero by default.
    ''' </summary>
    Private mResizeWidth As Integer = 0
    Private mOutputName As String = ""

    ''' <summary>
    ''' Setting this to True changes only this flag, and StringData keeps whatever it held.
    ''' </summary>
    Public Property IsString() As Boolean
        Get
            Return mIsString
        End Get
        Set(ByVal value As Boolean)
            mIsString = value
        End Set
    End Property
    ''' <summary>
    ''' Any value is stored as given, including an empty string or Nothing, with no path check.
    ''' </summary>
    Public Property FullName() As String
        Get
            Return mFullname
        End Get
        Set(ByVal value As String)
            mFullname = value
        End Set
    End Property
    Public Property MP500FileType() As MP500FileTypes
        Get
            Return mFileType
        End Get
        Set(ByVal value As MP500FileTypes)
            mFileType = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty string, so the getter returns Nothing only after Nothing has been
    ''' assigned.
    ''' </summary>
    Public Property StringData() As String
        Get
            Return mStringData
        End Get
        Set(ByVal value As String)
            mStringData = value
        End Set
    End Property
    Public Property ResizeToFit() As Boolean
        Get
            Return mResizeToFit
        End Get
        Set(ByVal value As Boolean)
            mResizeToFit = value
        End Set
    End Property
    Public Property IsResizeableImage() As Boolean
        Get
            Return mResizeableImage
        End Get
        Set(ByVal value As Boolean)
            mResizeableImage = value
        End Set
    End Property
    Public Property IsBitmap() As Boolean
        Get
            Return mIsBitmap
        End Get
        Set(ByVal value As Boolean)
            mIsBitmap = value
        End Set
    End Property
    ''' <summary>
    ''' The setter keeps a reference to the caller's Bitmap, not a copy, so disposing that bitmap
    ''' elsewhere also affects what the getter returns.
    ''' </summary>
    Public Property BitmapObject() As Bitmap
        Get
            Return mBitmap
        End Get
        Set(ByVal value As Bitmap)
            mBitmap = value
        End Set
    End Property
    ''' <summary>
    ''' Negative numbers are stored unchanged, and no range is enforced.
    ''' </summary>
    Public Property ResizeWidth() As Integer
        Get
            Return mResizeWidth
        End Get
        Set(ByVal value As Integer)
            mResizeWidth = value
        End Set
    End Property
    Public Property ResizeHeight() As Integer
        Get
            Return mResizeHeight
        End Get
        Set(ByVal value As Integer)
            mResizeHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from FullName, so changing one never updates the other.
    ''' </summary>
    Public Property OutputFileName() As String
        Get
            Return mOutputName
        End Get
        Set(ByVal value As String)
            mOutputName = value
        End Set
    End Property
End Class
