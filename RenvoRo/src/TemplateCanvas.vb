' Holds a panel layout template: a design size, a displayed size with panel offsets, stored panel
' records and named options. XmlSerializer writes and reads all of these through the public
' properties. To show or inspect panels, each record's TPanelType is resolved to a type,
' CreatePanel builds an ITPanel from it, and Load fills it from the record. The panel then adds
' itself to a form, control, web page or GraphicsPanel through a CoordConvert built from the
' design size and the target size. The remaining methods copy or compare canvases, or rewrite
' panel geometry in place by rescaling, edge snapping or mirroring.
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' A named canvas option that carries a text value and a string list; SetOption fills only the text
''' and SetOptionList only the list.
''' </summary>
Public Class TCanvasOption
    Public OptName As String
    Public OptData As String
    Private mOptionList As List(Of String)

    Public Property OptionList() As List(Of String)
        Get
            Return mOptionList
        End Get
        Set(ByVal value As List(Of String))
            mOptionList = value
        End Set
    End Property

    Public Sub New()
        OptName = ""
        OptData = ""
        mOptionList = New List(Of String)
    End Sub


    ''' <summary>
    ''' Options are equal when name, text value and list match, with list items compared in order;
    ''' obj must be a TCanvasOption, since the cast throws for any other type.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim max As Integer
        Dim counter As Integer
        Dim opt As TCanvasOption = CType(obj, TCanvasOption)
        If Not Me.OptName.Equals(opt.OptName) Then
            Return False
        End If
        If Not Me.OptData.Equals(opt.OptData) Then
            Return False
        End If
        max = Me.mOptionList.Count
        If max <> opt.mOptionList.Count Then
            Return False
        End If
        For counter = 0 To max - 1
            If Not Me.mOptionList(counter).Equals(opt.mOptionList(counter)) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The copy gets its own list filled from an array of the current items, so adding to or
    ''' removing from one list leaves the other unchanged.
    ''' </summary>
    Public Function Copy() As TCanvasOption
        Dim retval As New TCanvasOption
        retval.OptName = OptName
        retval.OptData = OptData
        retval.OptionList = New List(Of String)(OptionList.ToArray)
        Return retval
    End Function

End Class

Public Class TemplateCanvas
    ''' <summary>
    ''' Written into every new canvas as ObjectVersion and compared by Equals.
    ''' </summary>
    Private Const FixedVersion As String = "1000"
    Private mObjectType As String = ""
    Private mObjectVersion As String
    Private mPanelList As List(Of TemplatePanel)
    Private mWidth As Integer = 0
    Private mHeight As Integer = 0
    Private mDisplayedWidth As Integer = 0
    Private mDisplayedHeight As Integer = 0
    Private mPanelXOffset As Integer = 0
    Private mPanelYOffset As Integer = 0
    Private mName As String = ""
    Private mID As String = ""
    Private mTCanvasOpts As List(Of TCanvasOption)


    Public Property ObjectType() As String
        Get
            Return mObjectType
        End Get
        Set(ByVal value As String)
            mObjectType = value
        End Set
    End Property

    Public Property ObjectVersion() As String
        Get
            Return mObjectVersion
        End Get
        Set(ByVal value As String)
            mObjectVersion = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal value As Integer)
            mWidth = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal value As Integer)
            mHeight = value
        End Set
    End Property

    Public Property DisplayedWidth() As Integer
        Get
            Return mDisplayedWidth
        End Get
        Set(ByVal value As Integer)
            mDisplayedWidth = value
        End Set
    End Property

    Public Property DisplayedHeight() As Integer
        Get
            Return mDisplayedHeight
        End Get
        Set(ByVal value As Integer)
            mDisplayedHeight = value
        End Set
    End Property

    Public Property PanelXOffset() As Integer
        Get
            Return mPanelXOffset
        End Get
        Set(ByVal value As Integer)
            mPanelXOffset = value
        End Set
    End Property

    Public Property PanelYOffset() As Integer
        Get
            Return mPanelYOffset
        End Get
        Set(ByVal value As Integer)
            mPanelYOffset = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property

    Public Property TCanvasOpts() As List(Of TCanvasOption)
        Get
            Return mTCanvasOpts
        End Get
        Set(ByVal value As List(Of TCanvasOption))
            mTCanvasOpts = value
        End Set
    End Property


    Public Property PanelList() As List(Of TemplatePanel)
        Get
            Return mPanelList
        End Get
        Set(ByVal value As List(Of TemplatePanel))
            mPanelList = value
        End Set
    End Property

    ''' <summary>
    ''' A new canvas records this class's assembly-qualified name as ObjectType and the fixed
    ''' version, and starts with empty panel and option lists. XmlSerializer also runs this
    ''' constructor before it sets properties from the XML.
    ''' </summary>
    Public Sub New()
        Dim framebase As Type
        mPanelList = New List(Of TemplatePanel)
        framebase = GetType(TemplateCanvas)
        mObjectType = framebase.AssemblyQualifiedName
        mObjectVersion = FixedVersion
        mTCanvasOpts = New List(Of TCanvasOption)
    End Sub

    ''' <summary>
    ''' The live panel is wrapped in a new TemplatePanel record and appended, so it comes last in
    ''' list order.
    ''' </summary>
    Public Sub AddPanel(ByVal frame As ITPanel)
        Dim pf As New TemplatePanel(frame)
        mPanelList.Add(pf)
    End Sub

    ''' <summary>
    ''' Removes only the first panel whose Name matches and does nothing when none does; the removal
    ''' waits until after the loop because changing a List during For Each makes its enumerator
    ''' throw.
    ''' </summary>
    Public Sub RemovePanel(ByVal framename As String)
        Dim tframe As TemplatePanel = Nothing
        For Each pf As TemplatePanel In PanelList
            If pf.Name = framename Then
                tframe = pf
                Exit For
            End If
        Next
        If Not IsNothing(tframe) Then
            PanelList.Remove(tframe)
        End If
    End Sub
    Public Sub ClearPanels()
        mPanelList.Clear()
    End Sub

    ''' <summary>
    ''' Writes the canvas as indented UTF-8 XML with CRLF line breaks into memory, then decodes the
    ''' bytes back to a string. A serialization error is only written to the console, and the text
    ''' produced so far, possibly empty, is returned.
    ''' </summary>
    Public Function Serialize() As String
        Dim stm As MemoryStream = New MemoryStream
        Dim settings As New XmlWriterSettings
        settings.NewLineChars = vbCrLf
        settings.Indent = True
        Dim encoding As New System.Text.UTF8Encoding
        settings.Encoding = encoding

        Dim writer As XmlWriter = XmlWriter.Create(stm, settings)

        Try
            Dim sx As XmlSerializer
            sx = New XmlSerializer(GetType(TemplateCanvas))
            sx.Serialize(writer, CType(Me, TemplateCanvas))
        Catch e As Exception
            Console.WriteLine(e.Message)
        End Try
        Return (UTF8ByteArrayToString(stm.ToArray))
    End Function

    ''' <summary>
    ''' Any XML that fails to deserialize, including an empty string, gives a fresh default canvas
    ''' rather than an exception, so callers see failure only as an empty layout.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal xmlString As String) As TemplateCanvas


        Dim ds As XmlSerializer = New XmlSerializer(GetType(TemplateCanvas))
        Dim sr As StringReader = New StringReader(xmlString)
        Dim com As TemplateCanvas
        Try
            com = CType(ds.Deserialize(sr), TemplateCanvas)
        Catch ex As Exception
            com = New TemplateCanvas
        End Try
        sr.Close()
        Return com


    End Function

    ''' <summary>
    ''' Compares version, type, both sizes and offsets, then panels and options item by item in list
    ''' order. Name and ID are not compared, so two canvases that differ only there are equal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim max As Integer
        Dim counter As Integer
        Dim com As TemplateCanvas = CType(obj, TemplateCanvas)
        If Not Me.mObjectVersion.Equals(com.ObjectVersion) Then
            Return False
        End If
        If Not Me.mObjectType.Equals(com.ObjectType) Then
            Return False
        End If
        If Not Me.mWidth.Equals(com.Width) Then
            Return False
        End If
        If Not Me.mHeight.Equals(com.Height) Then
            Return False
        End If
        If Not Me.mDisplayedHeight.Equals(com.mDisplayedHeight) Then
            Return False
        End If
        If Not Me.mDisplayedWidth.Equals(com.mDisplayedWidth) Then
            Return False
        End If
        If Not Me.mPanelXOffset.Equals(com.mPanelXOffset) Then
            Return False
        End If
        If Not Me.mPanelYOffset.Equals(com.mPanelYOffset) Then
            Return False
        End If

        max = Me.mPanelList.Count
        If max <> com.mPanelList.Count Then
            Return False
        End If
        For counter = 0 To max - 1
            If Not Me.mPanelList.Item(counter).Equals(com.mPanelList.Item(counter)) Then
                Return False
            End If
        Next
        max = Me.TCanvasOpts.Count
        If max <> com.TCanvasOpts.Count Then
            Return False
        End If
        For counter = 0 To max - 1
            If Not Me.TCanvasOpts.Item(counter).Equals(com.TCanvasOpts.Item(counter)) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds every stored panel as a live control on the form in PanelList order, scaling from the
    ''' design size (Width, Height) to the displayed size.
    ''' </summary>
    Public Sub AddPanelsToForm(ByVal form As System.Windows.Forms.Form)
        Dim panelType As Type
        Dim frm As ITPanel
        Dim size As Size = New Size(Me.Width, Me.Height)
        Dim DisplaySize As New Size(Me.DisplayedWidth, Me.DisplayedHeight)
        Dim ptConverter As New CoordConvert(size, DisplaySize)


        For Each pa As TemplatePanel In Me.PanelList
            panelType = Type.GetType(pa.TPanelType)
            frm = CreatePanel(panelType)
            frm.Load(pa)
            frm.AddToForm(form, ptConverter)
        Next
    End Sub
    ''' <summary>
    ''' Works like AddPanelsToForm, except that the page receives the canvas offsets before any
    ''' panel is added.
    ''' </summary>
    Public Sub AddPanelsToWebPage(ByVal webPage As ZENVAFENWebPage)
        Dim panelType As Type
        Dim frm As ITPanel
        Dim size As Size = New Size(Me.Width, Me.Height)
        Dim DisplaySize As New Size(Me.DisplayedWidth, Me.DisplayedHeight)
        Dim ptConverter As New CoordConvert(size, DisplaySize)
        webPage.XOffset = PanelXOffset
        webPage.YOffset = PanelYOffset

        For Each pa As TemplatePanel In PanelList
            panelType = Type.GetType(pa.TPanelType)
            frm = CreatePanel(panelType)
            frm.Load(pa)
            frm.AddToWebPage(webPage, ptConverter)
        Next
    End Sub

    ''' <summary>
    ''' Scales from the design size to the control's current Width and Height rather than to the
    ''' displayed size, so the layout fits whatever size the control has now.
    ''' </summary>
    Public Sub AddPanelsToControl(ByVal ctrl As System.Windows.Forms.Control)
        Dim panelType As Type
        Dim frm As ITPanel
        Dim size As Size = New Size(Me.Width, Me.Height)
        Dim displaysize As New Size(ctrl.Width, ctrl.Height)

        Dim ptConverter As New CoordConvert(size, displaysize)


        For Each pa As TemplatePanel In Me.PanelList
            panelType = Type.GetType(pa.TPanelType)
            frm = CreatePanel(panelType)
            frm.Load(pa)
            frm.AddToControl(ctrl, ptConverter)
        Next
    End Sub

    ''' <summary>
    ''' Throws InvalidCastException carrying the type name when the type does not implement ITPanel,
    ''' and the type needs a parameterless constructor for Activator.CreateInstance. A TPanelType
    ''' that Type.GetType cannot resolve arrives as Nothing, skips the check, and makes
    ''' Activator.CreateInstance throw ArgumentNullException.
    ''' </summary>
    Private Shared Function CreatePanel(ByVal panelType As Type) As ITPanel
        If panelType IsNot Nothing AndAlso Not GetType(ITPanel).IsAssignableFrom(panelType) Then
            Throw New InvalidCastException(panelType.FullName)
        End If
        Return CType(Activator.CreateInstance(panelType), ITPanel)
    End Function

    Private Function UTF8ByteArrayToString(ByVal characters As Byte()) As String
        Dim encoding As New System.Text.UTF8Encoding()
        Dim constructedString As String = encoding.GetString(characters)
        Return (constructedString)
    End Function

    Private Function StringToUTF8ByteArray(ByVal pXmlString As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding()
        Dim byteArray As Byte() = encoding.GetBytes(pXmlString)
        Return byteArray
    End Function

    ''' <summary>
    ''' Panels and options are added to the new canvas as the results of their own Copy methods
    ''' rather than shared, so editing one canvas's lists leaves the other's alone.
    ''' </summary>
    Public Function Copy() As TemplateCanvas
        Dim retval As New TemplateCanvas

        retval.mObjectType = mObjectType
        retval.mObjectVersion = mObjectVersion
        For Each pa As TemplatePanel In Me.mPanelList
            retval.PanelList.Add(pa.Copy)
        Next
        For Each opt As TCanvasOption In Me.TCanvasOpts
            retval.TCanvasOpts.Add(opt.Copy)
        Next

        retval.mWidth = Me.mWidth
        retval.mHeight = Me.mHeight
        retval.mDisplayedWidth = Me.mDisplayedWidth
        retval.mDisplayedHeight = Me.mDisplayedHeight
        retval.mPanelXOffset = Me.mPanelXOffset
        retval.mPanelYOffset = Me.mPanelYOffset
        retval.mName = Me.mName
        retval.mID = Me.mID

        Return retval
    End Function

    ''' <summary>
    ''' Loads each record into a fresh panel object and collects the file names it reports, in panel
    ''' order; repeats are kept here and removed by MakeExportable.
    ''' </summary>
    Public Function GetExternalFileList() As List(Of String)
        Dim retval As New Generic.List(Of String)
        Dim panelType As Type
        Dim frm As ITPanel

        For Each pa As TemplatePanel In Me.PanelList
            panelType = Type.GetType(pa.TPanelType)
            frm = CreatePanel(panelType)
            frm.Load(pa)
            retval.AddRange(frm.ExternalFileList())

        Next
        Return retval
    End Function

    ''' <summary>
    ''' Numbers the distinct external files in first-seen order with keys "0", "1" and so on. For
    ''' the list a.png, b.png, a.png the result is {"0": a.png, "1": b.png}, and the second a.png
    ''' gets no new key.
    ''' </summary>
    Public Function MakeExportable() As Generic.Dictionary(Of String, String)
        Dim RefList As Generic.List(Of String) = GetExternalFileList()
        Dim count As Integer
        Dim retval As New Generic.Dictionary(Of String, String)
        Dim reverse As New Generic.Dictionary(Of String, String)

        count = 0
        For Each filepath As String In RefList
            If Not retval.ContainsValue(filepath) Then
                retval.Add(count.ToString, filepath)
                reverse.Add(filepath, count.ToString)
                count = count + 1
            End If
        Next filepath
        Return retval

    End Function

    ''' <summary>
    ''' Loads each stored record into a newly created panel object and hands that object the key
    ''' table for its external file references.
    ''' </summary>
    Public Sub SubsituteExternalReferences(ByVal KeyTable As Generic.Dictionary(Of String, String))
        Dim RefList As New Generic.List(Of String)
        Dim panelType As Type
        Dim frm As ITPanel

        For Each pa As TemplatePanel In Me.PanelList
            panelType = Type.GetType(pa.TPanelType)
            frm = CreatePanel(panelType)
            frm.Load(pa)

            frm.SubsituteExternalReferences(KeyTable)

        Next

    End Sub

    Public Enum GPTextOpts
        NoText
        PanelName
        OrderNumber
    End Enum

    ''' <summary>
    ''' Draws the panels onto gp, scaled from the design size to gp's size. With UseDisplayIndex
    ''' they are drawn in ascending DisplayLevelIndex order, and any TextOpt other than NoText adds
    ''' a text label over each panel.
    ''' </summary>
    Public Sub AddPanelsToGraphicsPanel(ByVal gp As GraphicsPanel, Optional ByVal UseDisplayIndex As Boolean = False, _
                                        Optional ByVal TextOpt As GPTextOpts = GPTextOpts.NoText, _
                                        Optional ByVal FontSize As Integer = 0)
        Dim panelType As Type
        Dim frm As ITPanel
        Dim size As Size = New Size(Me.Width, Me.Height)
        Dim displaysize As New Size(gp.Width, gp.Height)

        Dim ptConverter As New CoordConvert(size, displaysize)
        ' Sorting a copy keeps the stored PanelList order unchanged.
        Dim plist As New List(Of TemplatePanel)
        plist.AddRange(PanelList)
        If UseDisplayIndex Then
            plist.Sort(New PanelDisplayIndexComparer)

        End If
        For Each pa As TemplatePanel In plist

            panelType = Type.GetType(pa.TPanelType)
            frm = CreatePanel(panelType)
            frm.Load(pa)
            frm.AddToGraphicsPanel(gp, ptConverter)

        Next
        ' Background panels get no label and take no number. For a background followed by panels A
        ' and B, the labels are 1 and 2, or A's and B's names with PanelName.
        If TextOpt <> GPTextOpts.NoText Then
            Dim pnl As TPStaticText
            Dim txtNum As Integer = 1
            For Each pa As TemplatePanel In plist
                If (GetType(TPBackground) Is Type.GetType(pa.TPanelType)) Then
                    Continue For
                End If
                pnl = New TPStaticText
                If TextOpt = GPTextOpts.PanelName Then
                    pnl.Text = pa.Name
                Else
                    pnl.Text = CStr(txtNum)
                End If
                txtNum = txtNum + 1
                ' A FontSize of 0, the default, means 40.
                If FontSize = 0 Then
                    pnl.FontSize = 40
                Else
                    pnl.FontSize = FontSize
                End If
                pnl.XLoc = pa.XLoc
                pnl.YLoc = pa.YLoc
                pnl.Width = pa.Width
                pnl.Height = pa.Height
                ' The label covers the panel's rectangle in the panel's background color, and its
                ' text color is whichever of black or white GetContrastingColor picks for that
                ' background.
                pnl.ForegroundColor = ColorUtils.GetContrastingColor(pa.BackgroundColor, Color.Black, Color.White)
                pnl.BackgroundColor = pa.BackgroundColor
                pnl.AddToGraphicsPanel(gp, ptConverter)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the text of the first option with this name, or an empty string when none exists.
    ''' </summary>
    Public Function GetOption(ByVal optName As String) As String
        Dim retval As String = ""

        For Each opt As TCanvasOption In mTCanvasOpts
            If optName = opt.OptName Then
                retval = opt.OptData
                Exit For
            End If
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Returns the stored list itself, so changes to it change the option; when the name is
    ''' missing, the result is a new empty list that belongs to no option.
    ''' </summary>
    Public Function GetOptionList(ByVal optName As String) As List(Of String)
        Dim retval As New List(Of String)

        For Each opt As TCanvasOption In mTCanvasOpts
            If optName = opt.OptName Then
                retval = opt.OptionList
                Exit For
            End If
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Updates the first option with this name, or appends a new one with an empty list, so this
    ''' method adds a given name at most once.
    ''' </summary>
    Public Sub SetOption(ByVal optName As String, ByVal optValue As String)
        Dim foundIt As Boolean = False
        For Each opt As TCanvasOption In mTCanvasOpts
            If optName = opt.OptName Then
                opt.OptData = optValue
                foundIt = True
                Exit For
            End If
        Next
        If Not foundIt Then
            Dim newopt As New TCanvasOption
            newopt.OptName = optName
            newopt.OptData = optValue
            mTCanvasOpts.Add(newopt)
        End If
    End Sub
    ''' <summary>
    ''' Stores the caller's list object, not a copy, so later changes the caller makes to it show up
    ''' in the option.
    ''' </summary>
    Public Sub SetOptionList(ByVal optName As String, ByVal Value As List(Of String))
        Dim foundIt As Boolean = False
        For Each opt As TCanvasOption In mTCanvasOpts
            If optName = opt.OptName Then
                opt.OptionList = Value
                foundIt = True
                Exit For
            End If
        Next
        If Not foundIt Then
            Dim newopt As New TCanvasOption
            newopt.OptName = optName
            newopt.OptionList = Value
            mTCanvasOpts.Add(newopt)
        End If

    End Sub
    ''' <summary>
    ''' Rescales every panel's position, size and margin from the design size to the displayed size,
    ''' then adopts the displayed size as the design size, after which Width equals DisplayedWidth
    ''' and Height equals DisplayedHeight.
    ''' </summary>
    Public Sub ConvertSizeToDisplayedSize()
        Dim size As Size = New Size(Me.Width, Me.Height)
        Dim DisplaySize As New Size(Me.DisplayedWidth, Me.DisplayedHeight)
        Dim ptConverter As New CoordConvert(size, DisplaySize)
        For Each pa As TemplatePanel In PanelList
            pa.Height = ptConverter.ConvertHeight(pa.Height)
            pa.Width = ptConverter.ConvertWidth(pa.Width)
            pa.XLoc = ptConverter.ConvertX(pa.XLoc)
            pa.YLoc = ptConverter.ConvertY(pa.YLoc)
            pa.Margin = ptConverter.ConvertPadding(pa.Margin)
        Next
        Width = DisplayedWidth
        Height = DisplayedHeight

    End Sub
    ''' <summary>
    ''' Orders panels by ascending DisplayLevelIndex; List.Sort is not stable, so panels with equal
    ''' indexes can come out in any order.
    ''' </summary>
    Private Class PanelDisplayIndexComparer
        Implements IComparer(Of TemplatePanel)
        Public Function Compare(ByVal tp1 As TemplatePanel, ByVal tp2 As TemplatePanel) As Integer Implements System.Collections.Generic.IComparer(Of RenvoRo.TemplatePanel).Compare
            Dim retval As Integer
            retval = CInt(tp1.DisplayLevelIndex.CompareTo(tp2.DisplayLevelIndex))
            Return retval

        End Function

    End Class
    ''' <summary>
    ''' Working copy of a panel's rectangle. Each Locked flag marks an edge already snapped so later
    ''' passes leave it alone, and id lets a rectangle skip comparing with itself.
    ''' </summary>
    Private Class Zrect
        Public id As Integer
        Public X As Integer
        Public Y As Integer
        Public Width As Integer
        Public Height As Integer
        Public RightLocked As Boolean = False
        Public LeftLocked As Boolean = False
        Public TopLocked As Boolean = False
        Public BottomLocked As Boolean = False
        Public panel As TemplatePanel
    End Class

    ''' <summary>
    ''' Snaps panel edges that lie within tolerance units of the canvas border or of another panel's
    ''' edge, skipping background panels. The snapping runs only when pnlOrderByName is Nothing; for
    ''' any other list zlist stays empty and no panel changes.
    ''' </summary>
    Public Sub AdjustZoneDimensions(ByVal pnlOrderByName As List(Of String), ByVal tolerance As Integer)
        Dim height As Integer = Me.Height
        Dim width As Integer = Me.Width
        Dim tol As Integer = tolerance
        Dim zlist As New List(Of Zrect)
        Dim rbound As Integer
        Dim tbound As Integer

        'Build an Z-rect list to maintain change information to vertices
        If IsNothing(pnlOrderByName) Then
            Dim id As Integer = 0
            For Each pnl As TemplatePanel In PanelList
                If GetType(TPBackground) Is Type.GetType(pnl.TPanelType) Then
                    Continue For
                End If
                Dim newz As New Zrect
                newz.id = id
                id = id + 1
                newz.Width = pnl.Width
                newz.Height = pnl.Height
                newz.X = pnl.XLoc
                newz.Y = pnl.YLoc
                newz.panel = pnl
                ' Canvas borders are snapped first, with Y fixed before Height so the bottom test
                ' uses the snapped top: with tolerance 5 on a canvas 100 high, Y=3 and Height=95
                ' become Y=0 and Height=100.
                If Math.Abs(newz.X - 0) <= tol Then
                    newz.X = 0
                    newz.LeftLocked = True
                End If
                If Math.Abs(newz.Y - 0) <= tol Then
                    newz.Y = 0
                    newz.TopLocked = True
                End If
                If Math.Abs((newz.Y + newz.Height) - height) <= tol Then
                    newz.Height = height - newz.Y
                    newz.BottomLocked = True
                End If
                If Math.Abs((newz.X + newz.Width) - width) <= tol Then
                    newz.Width = width - newz.X
                    newz.RightLocked = True
                End If

                zlist.Add(newz)
            Next
            ' Each rectangle in turn serves as a reference whose edges pull the unlocked edges of
            ' all the others; because an edge locks once snapped, the first reference in list
            ' order wins.
            For Each zr1 As Zrect In zlist
                rbound = zr1.X + zr1.Width
                For Each zr2 As Zrect In zlist
                    If zr2.id <> zr1.id Then
                        If Not zr2.LeftLocked Then
                            ' A left edge near the reference's right edge moves onto it while the
                            ' right edge stays put: with tolerance 5, a reference at X=0 with
                            ' Width=48 turns a panel at X=50 with Width=50 into X=48 with
                            ' Width=52.
                            If Math.Abs(zr2.X - rbound) <= tol Then
                                zr2.LeftLocked = True
                                zr2.Width = zr2.Width + (zr2.X - rbound)
                                zr2.X = rbound
                            End If
                        End If
                    End If
                Next
                tbound = zr1.Y + zr1.Height
                For Each zr2 As Zrect In zlist
                    If zr2.id <> zr1.id Then
                        If Not zr2.TopLocked Then
                            ' A top edge near the reference's bottom moves onto it, and Height
                            ' changes by the same amount so the bottom edge stays fixed.
                            If Math.Abs(zr2.Y - tbound) <= tol Then
                                zr2.TopLocked = True
                                zr2.Height = zr2.Height + (zr2.Y - tbound)
                                zr2.Y = tbound
                            End If
                        End If
                    End If
                Next
                tbound = zr1.Y
                For Each zr2 As Zrect In zlist
                    If zr2.id <> zr1.id Then
                        If Not zr2.BottomLocked Then
                            ' A bottom edge near the reference's top is pulled onto it by changing
                            ' Height only; Y stays.
                            If Math.Abs((zr2.Y + zr2.Height) - tbound) <= tol Then
                                zr2.Height = tbound - zr2.Y
                                zr2.BottomLocked = True
                            End If
                        End If
                    End If
                Next
                rbound = zr1.X
                For Each zr2 As Zrect In zlist
                    If zr2.id <> zr1.id Then
                        If Not zr2.RightLocked Then
                            ' A right edge near the reference's left edge is pulled onto it by
                            ' changing Width only.
                            If Math.Abs(zr2.X + zr2.Width - rbound) <= tol Then
                                zr2.Width = rbound - zr2.X
                                zr2.RightLocked = True
                            End If
                        End If
                    End If
                Next

            Next
        End If


        ' Results are written back to the panels only after all snapping, so every comparison
        ' above uses the working rectangles.
        For Each zr As Zrect In zlist
            zr.panel.Width = zr.Width
            zr.panel.Height = zr.Height
            zr.panel.XLoc = zr.X
            zr.panel.YLoc = zr.Y
        Next
    End Sub


    ''' <summary>
    ''' Mirrors panel positions within the canvas without changing sizes: with Width 100, a panel at
    ''' X=10 with Width=30 moves to X=60, keeping its 10-unit gap on the opposite side.
    ''' </summary>
    Public Sub ConvertOrientation(ByVal lo As LayoutOrientations)
        Dim fix As Integer

        If lo <> LayoutOrientations.normal Then
            fix = 1
            For Each pa As TemplatePanel In PanelList

                If lo = LayoutOrientations.flip_horz Then
                    pa.XLoc = Width - (pa.Width + pa.XLoc)
                ElseIf lo = LayoutOrientations.flip_vert Then
                    pa.YLoc = Height - (pa.Height + pa.YLoc)
                ElseIf lo = LayoutOrientations.flip_horz_and_vert Then
                    pa.XLoc = Width - (pa.Width + pa.XLoc)
                    pa.YLoc = Height - (pa.Height + pa.YLoc)
                End If
            Next
        End If
    End Sub
    Public Enum LayoutOrientations
        normal
        flip_horz
        flip_vert
        flip_horz_and_vert
    End Enum

End Class
