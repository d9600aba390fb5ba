' Provides a modal editor for the column layout of a menu board list: up to four columns, each
' with a width percentage and two sets of text settings, one for the first row and one for the
' other rows, chosen from combo boxes. A single shared instance of the form is reused. The shared
' Edit function copies an incoming MenuBoardListProperties into the controls, shows the form, and
' on OK builds a new MenuBoardListProperties from the controls. The column-count radio buttons
' drive EnableColumns, which enables the matching group boxes and, when Auto Width is checked, has
' SetAutoWidth refill the width boxes.
Imports System.Windows.Forms
Imports EvlaLia.LZMenuBoard


Public Class DialogMenuBoardListProperty
    ''' <summary>
    ''' The one instance lives for the life of the program, so control values left by one Edit call
    ''' are still there when the next call shows the form, including when Edit is passed Nothing.
    ''' </summary>
    Private Shared DLG As New DialogMenuBoardListProperty
    ''' <summary>
    ''' Each of the four width boxes must parse as an integer from 0 to 100, including boxes of
    ''' disabled columns. One failure shows a message and keeps the dialog open. Edit later reads
    ''' all four boxes with CType, relying on this check having passed.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim errStr As String = ""
        Dim err1 As Boolean = False
        Dim width As Integer
        If Not Integer.TryParse(Me.tbWidthCol1.Text, width) Then
            err1 = True
        Else
            If width < 0 OrElse width > 100 Then
                err1 = True
            End If
        End If
        Dim err2 As Boolean = False
        If Not Integer.TryParse(Me.tbWidthCol2.Text, width) Then
            err2 = True
        Else
            If width < 0 OrElse width > 100 Then
                err2 = True
            End If
        End If
        Dim err3 As Boolean = False
        If Not Integer.TryParse(Me.tbWidthCol3.Text, width) Then
            err3 = True
        Else
            If width < 0 OrElse width > 100 Then
                err3 = True
            End If
        End If
        Dim err4 As Boolean = False
        If Not Integer.TryParse(Me.tbWidthCol4.Text, width) Then
            err4 = True
        Else
            If width < 0 OrElse width > 100 Then
                err4 = True
            End If
        End If
        If err1 OrElse err2 OrElse err3 OrElse err4 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter valid width percentages from 0 to 100.", "")
            Exit Sub
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills each column's combo boxes with fixed choices and sets the defaults Center, Verdana,
    ''' Normal and Normal for both the first row and the other rows.
    ''' </summary>
    Sub New()
        colcombos2 = New ComboBox(3)() {}
        colcombos2(0) = New ComboBox() {Me.cbCol1R1TextAlign, Me.cbCol1R1FontFamily, Me.cbCol1R1FontStyle, Me.cbCol1R1FontWeight, Me.cbCol1TextAlign, Me.cbCol1FontFamily, Me.cbCol1FontStyle, Me.cbCol1FontWeight}
        colcombos2(1) = New ComboBox() {Me.cbCol2R1TextAlign, Me.cbCol2R1FontFamily, Me.cbCol2R1FontStyle, Me.cbCol2R1FontWeight, Me.cbCol2TextAlign, Me.cbCol2FontFamily, Me.cbCol2FontStyle, Me.cbCol2FontWeight}
        colcombos2(2) = New ComboBox() {Me.cbCol3R1TextAlign, Me.cbCol3R1FontFamily, Me.cbCol3R1FontStyle, Me.cbCol3R1FontWeight, Me.cbCol3TextAlign, Me.cbCol3FontFamily, Me.cbCol3FontStyle, Me.cbCol3FontWeight}
        colcombos2(3) = New ComboBox() {Me.cbCol4R1TextAlign, Me.cbCol4R1FontFamily, Me.cbCol4R1FontStyle, Me.cbCol4R1FontWeight, Me.cbCol4TextAlign, Me.cbCol4FontFamily, Me.cbCol4FontStyle, Me.cbCol4FontWeight}

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mColCom = New ComboBox(3)() {}

        ' Per column, indexes 0 to 3 hold the first-row alignment, family, style and weight, and
        ' indexes 4 to 7 hold the other-rows settings in the same order. Edit and
        ' chkbRow1Same_CheckedChanged index by this order.
        mColCom(0) = New ComboBox() {Me.cbCol1R1TextAlign, Me.cbCol1R1FontFamily, Me.cbCol1R1FontStyle, Me.cbCol1R1FontWeight, Me.cbCol1TextAlign, Me.cbCol1FontFamily, Me.cbCol1FontStyle, Me.cbCol1FontWeight}
        mColCom(1) = New ComboBox() {Me.cbCol2R1TextAlign, Me.cbCol2R1FontFamily, Me.cbCol2R1FontStyle, Me.cbCol2R1FontWeight, Me.cbCol2TextAlign, Me.cbCol2FontFamily, Me.cbCol2FontStyle, Me.cbCol2FontWeight}
        mColCom(2) = New ComboBox() {Me.cbCol3R1TextAlign, Me.cbCol3R1FontFamily, Me.cbCol3R1FontStyle, Me.cbCol3R1FontWeight, Me.cbCol3TextAlign, Me.cbCol3FontFamily, Me.cbCol3FontStyle, Me.cbCol3FontWeight}
        mColCom(3) = New ComboBox() {Me.cbCol4R1TextAlign, Me.cbCol4R1FontFamily, Me.cbCol4R1FontStyle, Me.cbCol4R1FontWeight, Me.cbCol4TextAlign, Me.cbCol4FontFamily, Me.cbCol4FontStyle, Me.cbCol4FontWeight}
        For Each aa As ComboBox() In mColCom
            aa(0).Items.Add("Left")
            aa(0).Items.Add("Center")
            aa(0).Items.Add("Right")
            aa(0).Text = "Center"
            aa(1).Items.Add("Verdana")
            aa(1).Items.Add("Times New Roman")
            aa(1).Items.Add("Courier")
            aa(1).Text = "Verdana"
            aa(2).Items.Add("Normal")
            aa(2).Items.Add("Italic")
            aa(2).Text = "Normal"
            aa(3).Items.Add("Normal")
            aa(3).Items.Add("Bold")
            aa(3).Text = "Normal"

            aa(4).Items.Add("Left")
            aa(4).Items.Add("Center")
            aa(4).Items.Add("Right")
            aa(4).Text = "Center"
            aa(5).Items.Add("Verdana")
            aa(5).Items.Add("Times New Roman")
            aa(5).Items.Add("Courier")
            aa(5).Text = "Verdana"
            aa(6).Items.Add("Normal")
            aa(6).Items.Add("Italic")
            aa(6).Text = "Normal"
            aa(7).Items.Add("Normal")
            aa(7).Items.Add("Bold")
            aa(7).Text = "Normal"

        Next
        ' Two columns is the starting column count, and row 1 starts with its own settings.
        rb2Col.Checked = True
        chkbRow1Same.Checked = False

    End Sub

    ''' <summary>
    ''' Maps generic family names, compared without regard to case, to the names offered in the
    ''' family combo boxes. For example, "serif" gives "Times New Roman", while any other value such
    ''' as "Arial" passes through and is shown as typed text.
    ''' </summary>
    Private Function ConvertFontFamilyToFriendlyName(ByVal font_family As String)
        If String.Compare(font_family, "Sans-Serif", True) = 0 Then
            Return "Verdana"
        ElseIf String.Compare(font_family, "Serif", True) = 0 Then
            Return "Times New Roman"
        ElseIf String.Compare(font_family, "monospaced", True) = 0 Then
            Return "Courier"
        End If
        Return font_family
    End Function

    ''' <summary>
    ''' Returns the combo text unchanged, so a saved family is the shown name, such as "Verdana",
    ''' even when it was loaded from a generic name like "Sans-Serif".
    ''' </summary>
    Private Function ConvertFontFamilyFromFriendlyName(ByVal font_family As String) As String
        Return font_family
    End Function


    Private Sub DialogMenuBoardListProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub



    Private colcombos2 As ComboBox()()
    ''' <summary>
    ''' Four arrays of eight combo boxes, one per column. It is filled after InitializeComponent, so
    ''' its entries refer to the created controls.
    ''' </summary>
    Private mColCom As ComboBox()()

    ''' <summary>
    ''' On OK it returns a newly built MenuBoardListProperties. On Cancel it returns InputValue
    ''' itself, which may be Nothing.
    ''' </summary>
    Public Shared Function Edit(ByVal InputValue As MenuBoardListProperties, ByVal Title As String) As MenuBoardListProperties

        If Not IsNothing(InputValue) Then
            Dim mlp As ListFormatProperties = InputValue.Value
            Dim c As Integer = 0
            ' c counts 0 to 3 in step with mColCom to pick col1 to col4. A column that is Nothing
            ' leaves its width box and combo boxes holding whatever they last held.
            For Each aa As ComboBox() In DLG.mColCom
                Dim colt As ColumnTextProperties = Nothing
                Select Case c
                    Case 0
                        colt = mlp.col1
                        If Not IsNothing(colt) Then DLG.tbWidthCol1.Text = colt.WidthPercent
                    Case 1
                        colt = mlp.col2
                        If Not IsNothing(colt) Then DLG.tbWidthCol2.Text = colt.WidthPercent
                    Case 2
                        colt = mlp.col3
                        If Not IsNothing(colt) Then DLG.tbWidthCol3.Text = colt.WidthPercent
                    Case 3
                        colt = mlp.col4
                        If Not IsNothing(colt) Then DLG.tbWidthCol4.Text = colt.WidthPercent
                End Select

                c += 1
                ' Style and weight go through ConvertFirstCharToUpper so that stored text lines up
                ' with combo items such as "Italic". Saving lowers them again with ToLower.
                If Not IsNothing(colt) Then
                    aa(0).Text = ZoneProperties.ConvertHorizontalAlignment(colt.Row1TextProperties.AlignHoriz)
                    aa(1).Text = DLG.ConvertFontFamilyToFriendlyName(colt.Row1TextProperties.FontFamily)

                    aa(2).Text = ZoneProperties.ConvertFirstCharToUpper(colt.Row1TextProperties.FontStyle)
                    aa(3).Text = ZoneProperties.ConvertFirstCharToUpper(colt.Row1TextProperties.FontWeight)

                    aa(4).Text = ZoneProperties.ConvertHorizontalAlignment(colt.OtherRowsTextProperties.AlignHoriz)
                    aa(5).Text = DLG.ConvertFontFamilyToFriendlyName(colt.OtherRowsTextProperties.FontFamily)
                    aa(6).Text = ZoneProperties.ConvertFirstCharToUpper(colt.OtherRowsTextProperties.FontStyle)
                    aa(7).Text = ZoneProperties.ConvertFirstCharToUpper(colt.OtherRowsTextProperties.FontWeight)
                End If

            Next
            ' Auto Width is cleared so the loaded widths are not replaced by even splits.
            DLG.chkbAutoWidth.Checked = False
            ' A numOfCol outside 1 to 4 leaves checked whichever radio button was checked on the
            ' last use.
            Select Case mlp.numOfCol
                Case 1
                    DLG.rb1Col.Checked = True
                Case 2
                    DLG.rb2Col.Checked = True
                Case 3
                    DLG.rb3Col.Checked = True
                Case 4
                    DLG.rb4Col.Checked = True
            End Select
            ' Checking a radio button that is already checked raises no CheckedChanged event, so
            ' EnableColumns is called here to bring the group boxes in line with the loaded count.
            DLG.EnableColumns()
        End If

        Dim res As DialogResult = DLG.ShowDialog()
        If res = Windows.Forms.DialogResult.OK Then
            ' All four columns are always built and stored, whatever the column count, and every
            ' width comes from its box.
            Dim mlbp As New MenuBoardListProperties
            Dim res2 As New ListFormatProperties
            Dim c As Integer = 0
            For Each aa As ComboBox() In DLG.mColCom
                Dim mc As New ColumnTextProperties
                ' With chkbRow1Same checked, the first row takes the other-rows combos (4 to 7),
                ' so the disabled first-row boxes are ignored.
                If Not DLG.chkbRow1Same.Checked Then
                    mc.Row1TextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(aa(0).Text)
                    mc.Row1TextProperties.FontFamily = DLG.ConvertFontFamilyFromFriendlyName(aa(1).Text)
                    mc.Row1TextProperties.FontStyle = aa(2).Text.ToLower()
                    mc.Row1TextProperties.FontWeight = aa(3).Text.ToLower()
                Else
                    mc.Row1TextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(aa(4).Text)
                    mc.Row1TextProperties.FontFamily = DLG.ConvertFontFamilyFromFriendlyName(aa(5).Text)
                    mc.Row1TextProperties.FontStyle = aa(6).Text.ToLower()
                    mc.Row1TextProperties.FontWeight = aa(7).Text.ToLower()
                End If

                mc.OtherRowsTextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(aa(4).Text)
                mc.OtherRowsTextProperties.FontFamily = DLG.ConvertFontFamilyFromFriendlyName(aa(5).Text)
                mc.OtherRowsTextProperties.FontStyle = aa(6).Text.ToLower()
                mc.OtherRowsTextProperties.FontWeight = aa(7).Text.ToLower()
                Select Case c
                    Case 0
                        mc.WidthPercent = CType(DLG.tbWidthCol1.Text, Integer)
                        res2.col1 = mc
                    Case 1
                        mc.WidthPercent = CType(DLG.tbWidthCol2.Text, Integer)
                        res2.col2 = mc
                    Case 2
                        mc.WidthPercent = CType(DLG.tbWidthCol3.Text, Integer)
                        res2.col3 = mc
                    Case 3
                        mc.WidthPercent = CType(DLG.tbWidthCol4.Text, Integer)
                        res2.col4 = mc
                End Select


                c += 1
            Next
            ' If no column radio button is checked, numOfCol is saved as 0.
            Dim num As Integer = 0
            If DLG.rb1Col.Checked Then
                num = 1
            ElseIf DLG.rb2Col.Checked Then
                num = 2
            ElseIf DLG.rb3Col.Checked Then
                num = 3
            ElseIf DLG.rb4Col.Checked Then
                num = 4
            End If
            res2.numOfCol = num
            mlbp.Value = res2
            Return mlbp
        End If
        Return InputValue
    End Function

    ''' <summary>
    ''' Only the first-row combos (0 to 3) of each column are toggled. The other-rows combos stay
    ''' enabled.
    ''' </summary>
    Private Sub chkbRow1Same_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbRow1Same.CheckedChanged
        Dim enable As Boolean = (Not chkbRow1Same.Checked)
        For Each aa As ComboBox() In mColCom
            aa(0).Enabled = enable
            aa(1).Enabled = enable
            aa(2).Enabled = enable
            aa(3).Enabled = enable
        Next
    End Sub

    Private Sub rb1Col_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1Col.CheckedChanged
        If rb1Col.Checked Then
            EnableColumns()
        End If
    End Sub

    Private Sub rb2Col_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb2Col.CheckedChanged
        If rb2Col.Checked Then
            EnableColumns()
        End If
    End Sub

    Private Sub rb3Col_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb3Col.CheckedChanged
        If rb3Col.Checked Then
            EnableColumns()
        End If
    End Sub

    Private Sub rb4Col_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb4Col.CheckedChanged
        If rb4Col.Checked Then
            EnableColumns()
        End If
    End Sub
    ''' <summary>
    ''' Enabling cascades downward, with aa recording that a higher column is already on. For
    ''' example, with three columns gboxCol3, gboxCol2 and gboxCol1 are enabled and gboxCol4 stays
    ''' disabled.
    ''' </summary>
    Private Sub EnableColumns()
        Dim aa As Boolean = False
        gboxCol1.Enabled = False
        gboxCol2.Enabled = False
        gboxCol3.Enabled = False
        gboxCol4.Enabled = False
        If rb4Col.Checked Then
            gboxCol4.Enabled = True
            aa = True
        End If
        If rb3Col.Checked OrElse aa Then
            gboxCol3.Enabled = True
            aa = True
        End If
        If rb2Col.Checked OrElse aa Then
            gboxCol2.Enabled = True
            aa = True
        End If
        If rb1Col.Checked OrElse aa Then
            gboxCol1.Enabled = True
        End If
        ' A change of column count refills the widths when Auto Width is checked.
        SetAutoWidth()
    End Sub

    Private Sub chkbAutoWidth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbAutoWidth.CheckedChanged
        SetAutoWidth()
    End Sub

    ''' <summary>
    ''' Writes even shares only into the boxes of active columns, and boxes of higher columns keep
    ''' their old values. With three columns each box gets 33, so the total is 99, not 100. The
    ''' integers are converted to strings on assignment to Text.
    ''' </summary>
    Private Sub SetAutoWidth()
        If chkbAutoWidth.Checked Then
            If Me.rb1Col.Checked Then
                Me.tbWidthCol1.Text = 100
            ElseIf Me.rb2Col.Checked Then
                Me.tbWidthCol1.Text = 50
                Me.tbWidthCol2.Text = 50
            ElseIf Me.rb3Col.Checked Then
                Me.tbWidthCol1.Text = 33
                Me.tbWidthCol2.Text = 33
                Me.tbWidthCol3.Text = 33
            ElseIf Me.rb4Col.Checked Then
                Me.tbWidthCol1.Text = 25
                Me.tbWidthCol2.Text = 25
                Me.tbWidthCol3.Text = 25
                Me.tbWidthCol4.Text = 25
            End If
        End If
    End Sub

End Class
