<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCTemplatePanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCTemplatePanel))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.btnNewTemplate = New System.Windows.Forms.Button
        Me.btnClearAll = New System.Windows.Forms.Button
        Me.btnClearSelected = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnImportSample = New System.Windows.Forms.Button
        Me.btnLayoutDesigner = New System.Windows.Forms.Button
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(21, 52)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(662, 326)
        Me.DataGridView1.TabIndex = 1
        '
        'btnNewTemplate
        '
        Me.btnNewTemplate.AutoSize = True
        Me.btnNewTemplate.Image = CType(resources.GetObject("btnNewTemplate.Image"), System.Drawing.Image)
        Me.btnNewTemplate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNewTemplate.Location = New System.Drawing.Point(21, 13)
        Me.btnNewTemplate.Name = "btnNewTemplate"
        Me.btnNewTemplate.Size = New System.Drawing.Size(103, 33)
        Me.btnNewTemplate.TabIndex = 15
        Me.btnNewTemplate.Text = "New Layout"
        Me.btnNewTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnNewTemplate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnNewTemplate.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.AutoSize = True
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(627, 13)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(56, 33)
        Me.btnClearAll.TabIndex = 17
        Me.btnClearAll.Text = "All"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearSelected.AutoSize = True
        Me.btnClearSelected.Image = CType(resources.GetObject("btnClearSelected.Image"), System.Drawing.Image)
        Me.btnClearSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearSelected.Location = New System.Drawing.Point(529, 13)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(75, 33)
        Me.btnClearSelected.TabIndex = 16
        Me.btnClearSelected.Text = "Selected"
        Me.btnClearSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(304, 13)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 33)
        Me.btnExport.TabIndex = 18
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(219, 13)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 33)
        Me.btnImport.TabIndex = 19
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnImportSample
        '
        Me.btnImportSample.Location = New System.Drawing.Point(389, 13)
        Me.btnImportSample.Name = "btnImportSample"
        Me.btnImportSample.Size = New System.Drawing.Size(75, 33)
        Me.btnImportSample.TabIndex = 20
        Me.btnImportSample.Text = "Get Sample"
        Me.btnImportSample.UseVisualStyleBackColor = True
        '
        'btnLayoutDesigner
        '
        Me.btnLayoutDesigner.Location = New System.Drawing.Point(134, 13)
        Me.btnLayoutDesigner.Name = "btnLayoutDesigner"
        Me.btnLayoutDesigner.Size = New System.Drawing.Size(75, 33)
        Me.btnLayoutDesigner.TabIndex = 21
        Me.btnLayoutDesigner.Text = "Designer"
        Me.btnLayoutDesigner.UseVisualStyleBackColor = True
        '
        'UCTemplatePanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.btnLayoutDesigner)
        Me.Controls.Add(Me.btnNewTemplate)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.btnImportSample)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Name = "UCTemplatePanel"
        Me.Size = New System.Drawing.Size(707, 394)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnNewTemplate As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnImportSample As System.Windows.Forms.Button
    Friend WithEvents btnLayoutDesigner As System.Windows.Forms.Button

End Class
