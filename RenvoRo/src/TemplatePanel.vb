' Base class for the template panels. It holds the shared geometry (location, size, margin,
' display level), a name, the assembly-qualified type name of the concrete subclass, and a list of
' named options in which subclasses keep their specific settings as strings or string lists.
' GetOption and SetOption search that list linearly by name, and SetOption appends an option the
' first time a name is used, so constructors seed defaults simply by setting them. Rendering,
' activation and external-file methods are overridable no-ops that subclasses replace. Equals
' compares every field and each option in order; Copy deep-copies the option list, whereas Load
' and the ITPanel constructor share it.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization

Public Class TemplatePanel
    Implements ITPanel


    'Property members for all TPanels
    Protected mName As String
    ''' <summary>
    ''' Set by the subclass constructors to their assembly-qualified names; Equals compares it, so
    ''' panels of different subclasses are never equal.
    ''' </summary>
    Protected mTPanelType As String
    ''' <summary>
    ''' An ordered list: Equals compares options by index, so two panels holding the same options
    ''' added in a different order are unequal.
    ''' </summary>
    Protected mTPanelOpts As List(Of TPanelOption)
    Protected mXloc As Integer
    Protected mYloc As Integer
    Protected mWidth As Integer
    Protected mHeight As Integer
    Protected mMargin As System.Windows.Forms.Padding
    Protected mDisplayLevelIndex As Integer

    ''' <summary>
    ''' Keys for the shared colors. The subclasses' own Opts names share this one list, so they must
    ''' not reuse background_color or foreground_color.
    ''' </summary>
    Private Enum Opts As Integer
        background_color = 0
        foreground_color = 1
    End Enum

   
    '********************************************************************
    '* Are all the options the same? The panel properties could change
    '* as the option list grows
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim OtherTPanel As TemplatePanel
        Dim OptsCount As Integer
        ' CType throws InvalidCastException when obj is not a TemplatePanel, and a Nothing obj
        ' fails on the next line, so Equals does not return False in those cases.
        OtherTPanel = CType(obj, TemplatePanel)
        ' String.Equals is ordinal and case-sensitive, and it throws if this panel's Name is
        ' Nothing.
        If Not Me.Name.Equals(OtherTPanel.Name) Then
            Return False
        End If
        If Not Me.TPanelType.Equals(OtherTPanel.TPanelType) Then
            Return False
        End If
        ' The option lists must match in length and then element by element through
        ' TPanelOption.Equals.
        OptsCount = Me.TPanelOpts.Count
        If OptsCount <> OtherTPanel.TPanelOpts.Count Then
            Return False
        End If
        For i As Integer = 0 To OptsCount - 1
            If Not Me.TPanelOpts(i).Equals(OtherTPanel.TPanelOpts(i)) Then
                Return False
            End If
        Next
        If Not Me.XLoc.Equals(OtherTPanel.XLoc) Then
            Return False
        End If
        If Not Me.YLoc.Equals(OtherTPanel.YLoc) Then
            Return False
        End If
        If Not Me.Width.Equals(OtherTPanel.Width) Then
            Return False
        End If
        If Not Me.Height.Equals(OtherTPanel.Height) Then
            Return False
        End If
        ' Padding equality compares all four sides.
        If Not Me.Margin.Equals(OtherTPanel.Margin) Then
            Return False
        End If
        If Not Me.DisplayLevelIndex.Equals(OtherTPanel.DisplayLevelIndex) Then
            Return False
        End If
        Return True

    End Function


    Public Sub New()
        ' Only the option list is created; name and type stay Nothing and geometry stays zero
        ' until they are set or loaded.
        mTPanelOpts = New List(Of TPanelOption)
    End Sub

    ''' <summary>
    ''' Takes the option list by reference, as Load does.
    ''' </summary>
    Public Sub New(ByVal frame As ITPanel)
        mName = frame.Name
        mTPanelType = frame.TPanelType
        ' Because the list is shared, SetOption on either panel changes the options both panels
        ' see.
        mTPanelOpts = frame.TPanelOpts
        mXloc = frame.XLoc
        mYloc = frame.YLoc
        mWidth = frame.Width
        mHeight = frame.Height
        mMargin = frame.Margin
        mDisplayLevelIndex = frame.DisplayLevelIndex
    End Sub

    '*****************************************************************
    'Public properties interface for TPanel
    Public Property Name() As String _
    Implements ITPanel.Name
        Get
            Name = Me.mName
        End Get
        Set(ByVal Value As String)
            Me.mName = Value
        End Set
    End Property

    Public Property TPanelType() As String _
    Implements ITPanel.TPanelType
        Get
            TPanelType = Me.mTPanelType
        End Get
        Set(ByVal Value As String)
            Me.mTPanelType = Value
        End Set
    End Property

    Public Property TPanelOpts() As List(Of TPanelOption) _
    Implements ITPanel.TPanelOpts
        Get
            TPanelOpts = Me.mTPanelOpts
        End Get
        Set(ByVal Value As List(Of TPanelOption))
            Me.mTPanelOpts = Value
        End Set
    End Property

    Public Property Height() As Integer _
        Implements ITPanel.Height
        Get
            Height = Me.mHeight
        End Get
        Set(ByVal Value As Integer)
            Me.mHeight = Value
        End Set
    End Property
   
    Public Property Width() As Integer _
    Implements ITPanel.Width
        Get
            Width = Me.mWidth
        End Get
        Set(ByVal Value As Integer)
            Me.mWidth = Value
        End Set
    End Property

    Public Property XLoc() As Integer _
    Implements ITPanel.XLoc
        Get
            XLoc = Me.mXloc
        End Get
        Set(ByVal Value As Integer)
            Me.mXloc = Value
        End Set
    End Property

    Public Property YLoc() As Integer _
    Implements ITPanel.YLoc
        Get
            YLoc = Me.mYloc
        End Get
        Set(ByVal Value As Integer)
            Me.mYloc = Value
        End Set
    End Property

    Public Property Margin() As System.Windows.Forms.Padding _
    Implements ITPanel.Margin
        Get
            Return Me.mMargin
        End Get
        Set(ByVal value As System.Windows.Forms.Padding)
            Me.mMargin = value
        End Set
    End Property

    Public Property DisplayLevelIndex() As Integer _
    Implements ITPanel.DisplayLevelIndex
        Get
            Return mDisplayLevelIndex
        End Get
        Set(ByVal value As Integer)
            mDisplayLevelIndex = value
        End Set
    End Property

    '** helper function to store background color
    <XmlIgnoreAttribute()> _
    Public Property BackgroundColor() As System.Drawing.Color
        Get
            ' Colors live in the option list as serialized strings, so the XmlIgnore on this
            ' property keeps the serializer from writing the color a second time beside
            ' TPanelOpts.
            Return ColorUtils.DeserializeColor(GetOption(Opts.background_color.ToString()))
        End Get
        Set(ByVal value As System.Drawing.Color)
            Dim colorStr As String
            colorStr = ColorUtils.SerializeColor(value)
            Me.SetOption(Opts.background_color.ToString(), colorStr)
        End Set
    End Property

    ''' <summary>
    ''' Same scheme as BackgroundColor, stored under the foreground_color key.
    ''' </summary>
    <XmlIgnoreAttribute()> _
    Public Property ForegroundColor() As System.Drawing.Color
        Get
            Return ColorUtils.DeserializeColor(GetOption(Opts.foreground_color.ToString()))
        End Get
        Set(ByVal value As System.Drawing.Color)
            Dim colorStr As String
            colorStr = ColorUtils.SerializeColor(value)
            Me.SetOption(Opts.foreground_color.ToString(), colorStr)
        End Set
    End Property


    '*********************************************************
    'Public methods for TPanel

    Public Sub Load(ByVal tpanel As TemplatePanel) _
    Implements ITPanel.Load
        Me.mName = tpanel.Name
        Me.mTPanelType = tpanel.TPanelType
        ' The option list is shared with the source panel, unlike Copy, which clones each option.
        Me.mTPanelOpts = tpanel.TPanelOpts
        Me.mXloc = tpanel.XLoc
        Me.mYloc = tpanel.YLoc
        Me.mWidth = tpanel.Width
        Me.mHeight = tpanel.Height
        Me.mMargin = tpanel.Margin
        Me.mDisplayLevelIndex = tpanel.DisplayLevelIndex

    End Sub

    Public Overridable Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert) _
    Implements ITPanel.AddToForm

    End Sub

    Public Overridable Sub Activate() _
    Implements ITPanel.Activate

    End Sub

    '* Adds TPanel to the web page
    Public Overridable Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, _
            ByVal cc As CoordConvert) _
            Implements ITPanel.AddToWebPage

    End Sub


    '*
    '* Adds the control to the control form - assumes control is already created
    '* by scheduler GUI
    Public Overridable Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert) _
    Implements ITPanel.AddToControl

    End Sub

    Public Overridable Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert) _
    Implements ITPanel.AddToGraphicsPanel

    End Sub
    '********************************************************
    'Public helper functions for TemplatePanel
    '*Get the value of the option with the given name - return blank string if none exists
    Public Function GetOption(ByVal optName As String) As String _
    Implements ITPanel.GetOption

        ' Returns the first match only, so if two options share a name the later ones are never
        ' read; a name that is not found gives an empty string.
        Dim oVal As String = ""
        For Each opt As TPanelOption In mTPanelOpts
            If optName = opt.OptName Then
                oVal = opt.OptData
                Exit For
            End If
        Next
        Return oVal
    End Function

    Public Function GetOptionList(ByVal optName As String) As List(Of String) _
    Implements ITPanel.GetOptionList
        Dim optVal As New List(Of String)
        For Each opt As TPanelOption In mTPanelOpts
            If optName = opt.OptName Then
                ' Returns the stored list itself, so a caller's edits change the panel's option; a
                ' name that is not found gives a new empty list that is not attached to the panel.
                optVal = opt.OptionList
                Exit For
            End If
        Next
        Return optVal
    End Function

    '* Set the value of the given option name
    Public Sub SetOption(ByVal optName As String, ByVal optValue As String) _
    Implements ITPanel.SetOption
        Dim optFound As Boolean = False
        For Each opt As TPanelOption In mTPanelOpts
            If optName = opt.OptName Then
                ' TPanelOption is a class, so assigning through the loop variable updates the
                ' option held in the list.
                opt.OptData = optValue
                optFound = True
                Exit For
            End If
        Next

        'If option not found than append a new option
        If Not optFound Then
            ' The new option is appended at the end, which fixes its position for the index-based
            ' comparison in Equals.
            Dim newOpt As New TPanelOption
            newOpt.OptName = optName
            newOpt.OptData = optValue
            Me.mTPanelOpts.Add(newOpt)
        End If
    End Sub

    Public Sub SetOptionList(ByVal optName As String, ByVal Value As List(Of String)) _
    Implements ITPanel.SetOptionList
        Dim optFound As Boolean = False
        For Each opt As TPanelOption In mTPanelOpts
            If optName = opt.OptName Then
                ' Stores the caller's list object itself, so later changes the caller makes to it
                ' show up in the option.
                opt.OptionList = Value
                optFound = True
                Exit For
            End If
        Next

        'If option not found than append a new option
        If Not optFound Then
            Dim newOpt As New TPanelOption
            newOpt.OptName = optName
            newOpt.OptionList = Value
            Me.mTPanelOpts.Add(newOpt)
        End If
    End Sub


    '****************************************************
    'Protected methods for TemplatePanel

    Protected Function ControlSafeName(ByVal name As String) As String
        Dim safe_name As String
        ' Only spaces are replaced, so "Left Panel (2)" becomes "Left_Panel_(2)".
        safe_name = name.Replace(" ", "_")

        Return safe_name
    End Function

    '* Web safe names cannot have spaces or brackets
    Protected Function WebSafeName(ByVal name As String) As String
        Dim safe_name, trim_name As String
        ' Trimming first makes leading and trailing spaces disappear instead of turning into
        ' underscores, so " Side (A) " becomes "Side_A".
        trim_name = name.Trim()
        safe_name = trim_name.Replace("(", "")
        safe_name = safe_name.Replace(")", "")
        safe_name = safe_name.Replace(" ", "_")

        WebSafeName = safe_name
    End Function

    Public Function Copy() As TemplatePanel
        ' The copy is a plain TemplatePanel, not the subclass, though it carries the same
        ' TPanelType string and options.
        Dim tpanel As New TemplatePanel
        tpanel.Name = Me.mName
        tpanel.TPanelType = Me.mTPanelType
        Dim Opt As TPanelOption
        For Each Opt In TPanelOpts
            ' Each option is cloned with TPanelOption.Copy, so the new panel's options and their
            ' lists are independent of this panel's.
            tpanel.TPanelOpts.Add(Opt.Copy)
        Next
        tpanel.XLoc = Me.mXloc
        tpanel.YLoc = Me.mYloc
        tpanel.Width = Me.mWidth
        tpanel.Height = Me.mHeight
        tpanel.Margin = Me.mMargin
        tpanel.DisplayLevelIndex = Me.mDisplayLevelIndex
        Copy = tpanel

    End Function

    '*******************************************************************
    'Check the external file list - returns empty list for this class
    Public Overridable Function ExternalFileList() As List(Of String) _
    Implements ITPanel.ExternalFileList

        ' A fresh list on each call; the subclasses that keep a background image return that path
        ' instead.
        Return New List(Of String)

    End Function
    ''' <summary>
    ''' No-op in the base; the subclasses that keep a background image replace its path with the
    ''' mapped value when it appears as a key in KeyTable.
    ''' </summary>
    Public Overridable Sub SubsituteExternalReferences(ByVal KeyTable As Dictionary(Of String, String)) _
    Implements ITPanel.SubsituteExternalReferences

    End Sub


End Class


''' <summary>
''' A named option that carries a single string value and a list of strings; the panels shown use
''' either one through GetOption or GetOptionList.
''' </summary>
Public Class TPanelOption
    Public OptName As String
    Public OptData As String
    ''' <summary>
    ''' Starts as an empty list and becomes Nothing only if the setter is given Nothing.
    ''' </summary>
    Private mOptionList As List(Of String)
    Public Sub New()
        Me.OptName = ""
        Me.OptData = ""
        Me.mOptionList = New List(Of String)
    End Sub
    Public Property OptionList() As List(Of String)
        Get
            Return Me.mOptionList
        End Get
        Set(ByVal value As List(Of String))
            Me.mOptionList = value
        End Set
    End Property
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim OtherOpt As TPanelOption
        Dim ListCount As Integer
        ' Same cast behavior as TemplatePanel.Equals: an argument that is not a TPanelOption
        ' throws rather than returning False.
        OtherOpt = CType(obj, TPanelOption)

        If Not Me.OptName.Equals(OtherOpt.OptName) Then
            Return False
        End If
        ' OptData.Equals throws when this option's OptData is Nothing, which is possible because
        ' it is a public field.
        If Not Me.OptData.Equals(OtherOpt.OptData) Then
            Return False
        End If
        ListCount = Me.mOptionList.Count
        If ListCount <> OtherOpt.mOptionList.Count Then
            Return False
        End If
        ' List entries are compared by position with String.Equals, so both order and case matter.
        For i As Integer = 0 To ListCount - 1
            If Not Me.mOptionList(i).Equals(OtherOpt.mOptionList(i)) Then
                Return False
            End If
        Next

        Return True

    End Function

    Public Function Copy() As TPanelOption
        Dim Opt As New TPanelOption

        Opt.OptName = Me.OptName
        Opt.OptData = Me.OptData
        ' ToArray takes a snapshot, and strings are immutable, so the new list is fully
        ' independent of the original.
        Opt.OptionList = New List(Of String)(Me.OptionList.ToArray)
        Copy = Opt

    End Function
End Class
