' $Workfile: WPCHeader.vb $
' $Revision: 1 $
' $Date: 8/19/09 11:05a $
''' <summary>
''' Emits the page head and the start of the body. baseHTMLText ends with the body and the
''' sandbox div still open, so markup written after it must close both.
''' </summary>
Public Class WPCHeader : Inherits WebPageComponent

    ''' <summary>
    ''' Each $NAME$ marker except $BODY_ATTRIBUTES$ matches a placeholder name registered in New;
    ''' GeneratedHTML fills $BODY_ATTRIBUTES$ itself. The two margins position the sandbox div by
    ''' XOffset and YOffset.
    ''' </summary>
    Const baseHTMLText As String = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & _
"<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf & _
"<head>" & vbCrLf & _
" <title>$MYTITLE$</title>" & vbCrLf & _
" <style type=""text/css"">" & vbCrLf & _
" <!--" & vbCrLf & _
"$INSERTED_STYLES$" & vbCrLf & _
" -->" & vbCrLf & _
" </style>" & vbCrLf & _
" <script language=""javascript"" type=""text/javascript"">" & vbCrLf & _
"$INSERTED_JAVASCRIPT$" & vbCrLf & _
" </script>" & vbCrLf & _
"</head>" & vbCrLf & _
"<body $BODY_ATTRIBUTES$ >" & vbCrLf & _
"<div id=""sandbox"" style=""position: absolute; margin-left:$LEFTMARGIN$px; margin-top:$TOPMARGIN$px;"">" & vbCrLf

    ''' <summary>
    ''' Member names become option keys through ToString, so renaming one changes the key used by
    ''' both the properties and New.
    ''' </summary>
    Private Enum Opts
        title
        styles
        jscode
        xoffset
        yoffset
    End Enum

    Public Property Title() As String
        Get
            Return System.Convert.ToString(GetOptionValue(Opts.title.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.title.ToString(), value)
        End Set
    End Property

    Public Property Styles() As String
        Get
            Return System.Convert.ToString(GetOptionValue(Opts.styles.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.styles.ToString(), value)
        End Set
    End Property

    Public Property JSCode() As String
        Get
            Return System.Convert.ToString(GetOptionValue(Opts.jscode.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.jscode.ToString(), value)
        End Set
    End Property

    Public Property XOffset() As Integer
        Get
            ' The stored value is parsed back to Int32; both offset options start at "0".
            Return System.Convert.ToInt32(GetOptionValue(Opts.xoffset.ToString()))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.xoffset.ToString(), value)
        End Set
    End Property

    Public Property YOffset() As Integer
        Get
            Return System.Convert.ToInt32(GetOptionValue(Opts.yoffset.ToString()))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.yoffset.ToString(), value)
        End Set
    End Property

    ''' <summary>
    ''' Holds a script function name without parentheses; an empty value leaves out the onload
    ''' attribute.
    ''' </summary>
    Private mOnloadFunc As String = ""
    Public Property onloadFunction() As String
        Get
            Return mOnloadFunc
        End Get
        Set(ByVal value As String)
            mOnloadFunc = value
        End Set

    End Property

    Private mOnunloadFunc As String = ""
    Public Property onunloadFunction() As String
        Get
            Return mOnunloadFunc
        End Get
        Set(ByVal value As String)
            mOnunloadFunc = value
        End Set
    End Property

    ''' <summary>
    ''' The default page size is 1018 × 762, stored as strings like the other option values.
    ''' </summary>
    Public Sub New()

        Dim opt1 As WebPageComponent.WPCOption

        mHTMLText = baseHTMLText

        SetOption(BuiltInOpts.width.ToString(), System.Convert.ToString(1018))
        SetOption(BuiltInOpts.height.ToString(), System.Convert.ToString(762))

        opt1 = New WPCOption(Opts.title.ToString(), "MYTITLE", "", "")
        AddOption(opt1)

        opt1 = New WPCOption(Opts.styles.ToString(), "INSERTED_STYLES", "", "")
        AddOption(opt1)

        opt1 = New WPCOption(Opts.jscode.ToString(), "INSERTED_JAVASCRIPT", "", "")
        AddOption(opt1)

        opt1 = New WPCOption(Opts.xoffset.ToString(), "LEFTMARGIN", "0", "0")
        AddOption(opt1)

        opt1 = New WPCOption(Opts.yoffset.ToString(), "TOPMARGIN", "0", "0")
        AddOption(opt1)


    End Sub


    ''' <summary>
    ''' Option markers are substituted first, then the body attributes are built from the two
    ''' handler names. For example, onloadFunction "start" with an empty onunloadFunction gives
    ''' onload='start();' followed by a space, and no unload attribute.
    ''' </summary>
    Public Overrides Function GeneratedHTML() As String
        Dim html As String = HTMLSimpleSubstitution(mHTMLText)

        Dim body_attrs As String = ""
        If mOnloadFunc.Length <> 0 Then
            body_attrs = body_attrs + "onload='" & mOnloadFunc & "();' "
        End If

        If mOnunloadFunc.Length <> 0 Then
            body_attrs = body_attrs + "onunload='" & mOnunloadFunc & "();' "
        End If

        html = html.Replace("$BODY_ATTRIBUTES$", body_attrs)

        Return html

    End Function
End Class
