Option Explicit On
Option Strict On

''' <summary>
''' Cycles a list of images through one img element. At start-up the script preloads every image
''' into an array, and a repeating timer then swaps the element's src to the next preloaded image.
''' </summary>
Public Class WPCSlideShow
    Inherits WebPageComponent

    Private Enum Opts
        image_list
        timer_ms
        resize_image
    End Enum

    ''' <summary>
    ''' The single-cell table at full height centres the image both horizontally and vertically
    ''' inside the positioned div.
    ''' </summary>
    Private Const baseHTMLText As String = "" +
"<div id=""$WPC_NAME$"" style=""width:$WIDTH$px; height:$HEIGHT$px; $BACKGROUND_STYLE$ top: $TOPY$px; left: $LEFTX$px; position: absolute; vertical-align: middle;"" align=""center"">" & vbCrLf &
" <table style=""height: 100%"" border='0' cellpadding='0' cellspacing='0' >" & vbCrLf &
"  <tr><td align=""center"" valign=""middle"">" & vbCrLf &
"   <img id=""$IMAGE_ID$"" alt=""image not found"" src=""$IMAGEFILE$""/>" & vbCrLf &
"  </td></tr>" & vbCrLf &
" </table>" & vbCrLf &
"</div>" & vbCrLf

    ''' <summary>
    ''' The list order is the display order, and the first entry is the image shown before the first
    ''' tick.
    ''' </summary>
    Public Property Image_List() As List(Of String)
        Get
            Return DirectCast(GetOptionValue(Opts.image_list.ToString), List(Of String))
        End Get
        Set(ByVal Value As List(Of String))
            SetOption(Opts.image_list.ToString, Value)
        End Set
    End Property
    Public Property TimerMS() As Integer
        Get
            Return CInt(GetOptionValue(Opts.timer_ms.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.timer_ms.ToString, Value)
        End Set
    End Property
    ''' <summary>
    ''' Copied onto every image entry that GetAdditionalFileList ships.
    ''' </summary>
    Public Property ResizeToFit() As Boolean
        Get
            Return Convert.ToBoolean(GetOptionValue(Opts.resize_image.ToString))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.resize_image.ToString, Value)
        End Set
    End Property
    ''' <summary>
    ''' The defaults are an empty image list, a 20500 ms interval, and resize-to-fit turned on.
    ''' </summary>
    Public Sub New()
        mHTMLText = baseHTMLText
        Dim opt As New WPCOption(Opts.image_list.ToString, "IMAGE_LIST", New List(Of String), New List(Of String))
        AddOption(opt)
        opt = New WPCOption(Opts.timer_ms.ToString, "TIMER_MS", CObj(20500), CObj(20500))
        AddOption(opt)
        opt = New WPCOption(Opts.resize_image.ToString, "", CObj(True), "")
        AddOption(opt)
    End Sub

    ''' <summary>
    ''' The same id is written into the HTML and into the timer script, so both must be built here.
    ''' </summary>
    Private Function GetImageID() As String
        Return "img" & mName
    End Function

    ''' <summary>
    ''' The initial src is the file name of the first image, since the files ship beside the page.
    ''' An empty list leaves the src empty.
    ''' </summary>
    Public Overrides Function GeneratedHTML() As String
        Dim retX As String = HTMLSimpleSubstitution(mHTMLText)
        retX = retX.Replace("$WPC_NAME$", mName)
        retX = retX.Replace("$IMAGE_ID$", GetImageID)
        If Me.BackgroundColor = Color.Transparent Then
            retX = retX.Replace("$BACKGROUND_STYLE$", "")
        Else
            retX = retX.Replace("$BACKGROUND_STYLE$", "background:" & ColorUtils.ColorToHTMLHex(Me.BackgroundColor) & ";")
        End If
        Dim il As List(Of String) = Image_List
        Dim imageFile As String = ""
        If il.Count <> 0 Then
            imageFile = il.Item(0)
            imageFile = System.IO.Path.GetFileName(imageFile)
        End If
        retX = retX.Replace("$IMAGEFILE$", imageFile)
        Return retX
    End Function

    Public Overrides Function GeneratedStyles() As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns a repeating timer, the shared variables, the display and preload functions, and init
    ''' code that starts the preload.
    ''' </summary>
    Public Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)
        Dim retlist As New List(Of JSComponent)
        Dim timer As New JSCTimer
        timer.HandlerName = "timer_" & Name
        timer.TimerMS = TimerMS
        timer.OneTime = False
        retlist.Add(timer)

        Dim sharedVar As New JSCSharedVars
        sharedVar.AddVar("currentImg_" & Name, "0")

        'generate the list of images to preload
        Dim imgListString As String = "["""
        Dim alt As Boolean = True
        For Each imgStr As String In Image_List
            If alt Then
                alt = False
            Else
                imgListString &= ""","""
            End If
            Dim imgFile As String = System.IO.Path.GetFileName(imgStr)
            imgListString &= System.IO.Path.GetFileName(imgStr)
        Next
        imgListString &= """]"
        sharedVar.AddVar("imgList_" & Name, imgListString)
        sharedVar.AddVar("imgArray_" & Name, "new Array")
        retlist.Add(sharedVar)

        Dim timerFunc As New JSCFunctions
        ' The counter is incremented before use, so the first tick shows the second image. It then
        ' wraps by taking the counter modulo the list length, so three images show 1, 2, 0, 1 and
        ' so on.
        timerFunc.AddLine("function timer_" & Name & "()")
        timerFunc.AddLine("{")
        timerFunc.AddLine("  currentImg_" & Name & "++;")
        timerFunc.AddLine("  var tgt = document.getElementById(""" & GetImageID() & """);")
        timerFunc.AddLine("  tgt.src = imgArray_" & Name & "[(currentImg_" & Name & "%imgList_" & Name & ".length)].src;")
        timerFunc.AddLine("}")
        timerFunc.AddLine("")

        ' Each file gets a new Image object, and setting its src starts the download. The objects
        ' are pushed in list order, so indexes in imgArray match imgList.
        Dim code As String = ""
        code &= "function preload_" & Name & "(loadImage, imgArray)" & vbCrLf
        code &= "{" & vbCrLf
        code &= " var oImage = new Image;" & vbCrLf
        code &= " oImage.src = loadImage;" & vbCrLf
        code &= " imgArray.push(oImage);" & vbCrLf
        code &= "}" & vbCrLf
        code &= "" & vbCrLf
        code &= "function ImagePreloader_" & Name & "(files, imgArray)" & vbCrLf
        code &= "{" & vbCrLf
        code &= " for( var i = 0; i < files.length; i++)" & vbCrLf
        code &= "    preload_" & Name & "(files[i], imgArray);" & vbCrLf
        code &= "}" & vbCrLf
        code &= "" & vbCrLf
        code &= "function loadImages_" & Name & "()" & vbCrLf
        code &= "{" & vbCrLf
        code &= " ImagePreloader_" & Name & "(imgList_" & Name & ", imgArray_" & Name & ");" & vbCrLf
        code &= "}" & vbCrLf
        code &= "" & vbCrLf

        timerFunc.AppendCode(code)
        retlist.Add(timerFunc)

        ' Runs the preload once at page start, before the timer needs imgArray.
        Dim initCode As New JSCInitCode
        Dim initcodeStr As String = ""
        initcodeStr = " loadImages_" & Name & "();" & vbCrLf
        initCode.SetCode(initcodeStr)
        retlist.Add(initCode)

        Return retlist
    End Function

    ''' <summary>
    ''' Every image ships with its full path, marked as resizable, and uses the component's
    ''' ResizeToFit setting.
    ''' </summary>
    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim retlist As New List(Of WebComponentFile)
        For Each anImageStr As String In Image_List
            Dim aFile As New WebComponentFile()
            aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
            aFile.FullName = anImageStr
            aFile.ResizeToFit = Me.ResizeToFit
            aFile.IsResizeableImage = True
            retlist.Add(aFile)
        Next
        Return retlist
    End Function

End Class
