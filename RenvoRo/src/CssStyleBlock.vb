''' <summary>
''' Builds the text of one CSS rule: a selector made from a tag plus either a class or an id,
''' followed by a brace block of name: value declarations kept in a dictionary. SetOption and the
''' typed properties such as width all share that dictionary, and StyleBlock renders the current
''' state each time it is read. SetClass and SetID each switch which suffix is used, so the last one
''' called decides the selector while the other name stays stored.
''' </summary>
Public Class CssStyleBlock
    Dim mTag As String = ""
    ''' <summary>
    ''' Declarations keyed by CSS property name; each key appears once, so setting it again replaces
    ''' its value.
    ''' </summary>
    Dim mOpts As New Generic.Dictionary(Of String, String)
    Dim mIsClass As Boolean = False
    Dim mClassName As String = ""
    Dim mId As String = ""
    Public Sub New()

    End Sub
    Public Sub New(ByVal tag As String)
        mTag = tag
    End Sub
    Public Sub SetTag(ByVal tag As String)
        mTag = tag
    End Sub
    Public Sub SetClass(ByVal className As String)
        mClassName = className
        mIsClass = True
    End Sub
    Public Sub SetID(ByVal id As String)
        mId = id
        mIsClass = False
    End Sub
    ''' <summary>
    ''' An existing name is overwritten in place. Assigning an empty string keeps the key, so it
    ''' still renders as "name: ;" until ClearOption removes it.
    ''' </summary>
    Public Sub SetOption(ByVal name As String, ByVal value As String)
        If mOpts.ContainsKey(name) Then
            mOpts(name) = value
        Else
            mOpts.Add(name, value)
        End If
    End Sub
    Public Sub ClearOption(ByVal name As String)
        mOpts.Remove(name)
    End Sub
    Public Sub ClearAllOptions()
        mOpts.Clear()
    End Sub
    ''' <summary>
    ''' Example: tag "div", SetClass("box") and width "10px" give "div.box", then "{", " width:
    ''' 10px;" and "}" on separate lines with CRLF breaks and no break after the closing brace. An
    ''' empty class or id name falls back to the bare tag.
    ''' </summary>
    Public ReadOnly Property StyleBlock() As String
        Get
            Dim sRet As String = ""
            If mIsClass Then
                If mClassName.Length <> 0 Then
                    sRet = mTag + "." + mClassName + vbCrLf + "{" + vbCrLf
                Else
                    sRet = mTag + vbCrLf + "{" + vbCrLf
                End If
            Else
                If mId.Length <> 0 Then
                    sRet = mTag + "#" + mId + vbCrLf + "{" + vbCrLf
                Else
                    sRet = mTag + vbCrLf + "{" + vbCrLf
                End If
            End If
            Dim sKey As String
            For Each sKey In mOpts.Keys
                sRet += " " + sKey + ": " + mOpts(sKey) + ";" + vbCrLf
            Next
            sRet += "}"
            Return sRet
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty string when width is unset, so an unset option and an empty value read the
    ''' same here.
    ''' </summary>
    Public Property width() As String
        Get
            If mOpts.ContainsKey("width") Then
                Return mOpts("width")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetOption("width", Value)
        End Set
    End Property
    Public Property height() As String
        Get
            If mOpts.ContainsKey("height") Then
                Return mOpts("height")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetOption("height", Value)
        End Set
    End Property
    Public Property top() As String
        Get
            If mOpts.ContainsKey("top") Then
                Return mOpts("top")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetOption("top", Value)
        End Set
    End Property
    Public Property left() As String
        Get
            If mOpts.ContainsKey("left") Then
                Return mOpts("left")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetOption("left", Value)
        End Set
    End Property
    Public Property position() As String
        Get
            If mOpts.ContainsKey("position") Then
                Return mOpts("position")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            SetOption("position", Value)
        End Set
    End Property
End Class
