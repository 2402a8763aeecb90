<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormP
    Inherits System.Windows.Forms.Form

    'Form écrase la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormP))
        Me.PanelTools = New System.Windows.Forms.Panel()
        Me.ToolBase = New System.Windows.Forms.ToolStrip()
        Me.BtnAddElement = New System.Windows.Forms.ToolStripButton()
        Me.BtnColor = New System.Windows.Forms.ToolStripButton()
        Me.BtnBackImage = New System.Windows.Forms.ToolStripButton()
        Me.BtnTitle = New System.Windows.Forms.ToolStripButton()
        Me.BtnOverview = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FichierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OuvrirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnregistrerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ecran = New System.Windows.Forms.PictureBox()
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel()
        Me.TimerRedessine = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFilePlan = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFilePlan = New System.Windows.Forms.OpenFileDialog()
        Me.TimerDessine = New System.Windows.Forms.Timer(Me.components)
        Me.PanelTitle = New System.Windows.Forms.Panel()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.LabelTitreText = New System.Windows.Forms.Label()
        Me.BtnValidEditTitle = New System.Windows.Forms.Button()
        Me.ScriptObj = New System.Windows.Forms.TextBox()
        Me.TextObj = New System.Windows.Forms.TextBox()
        Me.LabelScript = New System.Windows.Forms.Label()
        Me.LabelTitre = New System.Windows.Forms.Label()
        Me.ProgressBarPlan = New System.Windows.Forms.ProgressBar()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LorbeRelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolExportHtml = New System.Windows.Forms.ToolStripButton()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PanelTools.SuspendLayout()
        Me.ToolBase.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.Ecran, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTools
        '
        Me.PanelTools.BackColor = System.Drawing.SystemColors.Control
        Me.PanelTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTools.Controls.Add(Me.ToolBase)
        Me.PanelTools.Controls.Add(Me.MenuStrip1)
        Me.PanelTools.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTools.Location = New System.Drawing.Point(0, 0)
        Me.PanelTools.Name = "PanelTools"
        Me.PanelTools.Size = New System.Drawing.Size(556, 91)
        Me.PanelTools.TabIndex = 0
        '
        'ToolBase
        '
        Me.ToolBase.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnAddElement, Me.BtnColor, Me.BtnBackImage, Me.BtnTitle, Me.BtnOverview, Me.ToolExportHtml})
        Me.ToolBase.Location = New System.Drawing.Point(0, 24)
        Me.ToolBase.Name = "ToolBase"
        Me.ToolBase.Size = New System.Drawing.Size(554, 60)
        Me.ToolBase.TabIndex = 1
        Me.ToolBase.Text = "ToolStrip1"
        '
        'BtnAddElement
        '
        Me.BtnAddElement.Image = CType(resources.GetObject("BtnAddElement.Image"), System.Drawing.Image)
        Me.BtnAddElement.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnAddElement.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAddElement.Name = "BtnAddElement"
        Me.BtnAddElement.Size = New System.Drawing.Size(49, 57)
        Me.BtnAddElement.Text = "Clip"
        Me.BtnAddElement.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'BtnColor
        '
        Me.BtnColor.Image = CType(resources.GetObject("BtnColor.Image"), System.Drawing.Image)
        Me.BtnColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnColor.Name = "BtnColor"
        Me.BtnColor.Size = New System.Drawing.Size(107, 57)
        Me.BtnColor.Text = "Background Color"
        Me.BtnColor.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'BtnBackImage
        '
        Me.BtnBackImage.Image = CType(resources.GetObject("BtnBackImage.Image"), System.Drawing.Image)
        Me.BtnBackImage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnBackImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnBackImage.Name = "BtnBackImage"
        Me.BtnBackImage.Size = New System.Drawing.Size(49, 57)
        Me.BtnBackImage.Text = "Image"
        Me.BtnBackImage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'BtnTitle
        '
        Me.BtnTitle.Image = CType(resources.GetObject("BtnTitle.Image"), System.Drawing.Image)
        Me.BtnTitle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnTitle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnTitle.Name = "BtnTitle"
        Me.BtnTitle.Size = New System.Drawing.Size(63, 57)
        Me.BtnTitle.Text = "Insert title"
        Me.BtnTitle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'BtnOverview
        '
        Me.BtnOverview.Image = CType(resources.GetObject("BtnOverview.Image"), System.Drawing.Image)
        Me.BtnOverview.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOverview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOverview.Name = "BtnOverview"
        Me.BtnOverview.Size = New System.Drawing.Size(60, 57)
        Me.BtnOverview.Text = "Overview"
        Me.BtnOverview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FichierToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(554, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FichierToolStripMenuItem
        '
        Me.FichierToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OuvrirToolStripMenuItem, Me.EnregistrerToolStripMenuItem, Me.LanguageToolStripMenuItem})
        Me.FichierToolStripMenuItem.Name = "FichierToolStripMenuItem"
        Me.FichierToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FichierToolStripMenuItem.Text = "File"
        '
        'OuvrirToolStripMenuItem
        '
        Me.OuvrirToolStripMenuItem.Name = "OuvrirToolStripMenuItem"
        Me.OuvrirToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OuvrirToolStripMenuItem.Text = "Open"
        '
        'EnregistrerToolStripMenuItem
        '
        Me.EnregistrerToolStripMenuItem.Name = "EnregistrerToolStripMenuItem"
        Me.EnregistrerToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EnregistrerToolStripMenuItem.Text = "Save"
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LanguageToolStripMenuItem.Text = "Language"
        '
        'Ecran
        '
        Me.Ecran.BackColor = System.Drawing.Color.LightGray
        Me.Ecran.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ecran.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.Ecran.Location = New System.Drawing.Point(24, 111)
        Me.Ecran.Name = "Ecran"
        Me.Ecran.Size = New System.Drawing.Size(502, 392)
        Me.Ecran.TabIndex = 1
        Me.Ecran.TabStop = False
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'ContentPanel
        '
        Me.ContentPanel.Size = New System.Drawing.Size(101, 35)
        '
        'TimerRedessine
        '
        Me.TimerRedessine.Enabled = True
        Me.TimerRedessine.Interval = 1000
        '
        'SaveFilePlan
        '
        Me.SaveFilePlan.Filter = "Seldevik (*.seldevik)|*.seldevik"
        '
        'OpenFilePlan
        '
        Me.OpenFilePlan.Filter = "Seldevik (*.seldevik)|*.seldevik"
        '
        'TimerDessine
        '
        Me.TimerDessine.Enabled = True
        Me.TimerDessine.Interval = 20
        '
        'PanelTitle
        '
        Me.PanelTitle.BackColor = System.Drawing.Color.Silver
        Me.PanelTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTitle.Controls.Add(Me.BtnClose)
        Me.PanelTitle.Controls.Add(Me.LabelTitreText)
        Me.PanelTitle.Controls.Add(Me.BtnValidEditTitle)
        Me.PanelTitle.Controls.Add(Me.ScriptObj)
        Me.PanelTitle.Controls.Add(Me.TextObj)
        Me.PanelTitle.Controls.Add(Me.LabelScript)
        Me.PanelTitle.Controls.Add(Me.LabelTitre)
        Me.PanelTitle.Location = New System.Drawing.Point(47, 107)
        Me.PanelTitle.Name = "PanelTitle"
        Me.PanelTitle.Size = New System.Drawing.Size(267, 121)
        Me.PanelTitle.TabIndex = 2
        Me.PanelTitle.Visible = False
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(106, 92)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(79, 23)
        Me.BtnClose.TabIndex = 6
        Me.BtnClose.Text = "Close"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'LabelTitreText
        '
        Me.LabelTitreText.BackColor = System.Drawing.Color.SaddleBrown
        Me.LabelTitreText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitreText.ForeColor = System.Drawing.Color.White
        Me.LabelTitreText.Location = New System.Drawing.Point(-1, -1)
        Me.LabelTitreText.Name = "LabelTitreText"
        Me.LabelTitreText.Padding = New System.Windows.Forms.Padding(5)
        Me.LabelTitreText.Size = New System.Drawing.Size(267, 30)
        Me.LabelTitreText.TabIndex = 5
        Me.LabelTitreText.Text = "Edit object"
        Me.LabelTitreText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnValidEditTitle
        '
        Me.BtnValidEditTitle.Location = New System.Drawing.Point(191, 92)
        Me.BtnValidEditTitle.Name = "BtnValidEditTitle"
        Me.BtnValidEditTitle.Size = New System.Drawing.Size(52, 23)
        Me.BtnValidEditTitle.TabIndex = 4
        Me.BtnValidEditTitle.Text = "OK"
        Me.BtnValidEditTitle.UseVisualStyleBackColor = True
        '
        'ScriptObj
        '
        Me.ScriptObj.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScriptObj.Location = New System.Drawing.Point(87, 63)
        Me.ScriptObj.Name = "ScriptObj"
        Me.ScriptObj.Size = New System.Drawing.Size(156, 26)
        Me.ScriptObj.TabIndex = 3
        '
        'TextObj
        '
        Me.TextObj.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextObj.Location = New System.Drawing.Point(87, 33)
        Me.TextObj.Name = "TextObj"
        Me.TextObj.Size = New System.Drawing.Size(156, 26)
        Me.TextObj.TabIndex = 2
        '
        'LabelScript
        '
        Me.LabelScript.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelScript.Location = New System.Drawing.Point(7, 66)
        Me.LabelScript.Name = "LabelScript"
        Me.LabelScript.Size = New System.Drawing.Size(74, 19)
        Me.LabelScript.TabIndex = 1
        Me.LabelScript.Text = "Script :"
        Me.LabelScript.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelTitre
        '
        Me.LabelTitre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitre.Location = New System.Drawing.Point(7, 37)
        Me.LabelTitre.Name = "LabelTitre"
        Me.LabelTitre.Size = New System.Drawing.Size(74, 19)
        Me.LabelTitre.TabIndex = 0
        Me.LabelTitre.Text = "Text :"
        Me.LabelTitre.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProgressBarPlan
        '
        Me.ProgressBarPlan.Location = New System.Drawing.Point(12, 598)
        Me.ProgressBarPlan.Name = "ProgressBarPlan"
        Me.ProgressBarPlan.Size = New System.Drawing.Size(117, 23)
        Me.ProgressBarPlan.TabIndex = 3
        Me.ProgressBarPlan.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IndexToolStripMenuItem, Me.LorbeRelToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.IndexToolStripMenuItem.Text = "Index"
        '
        'LorbeRelToolStripMenuItem
        '
        Me.LorbeRelToolStripMenuItem.Name = "LorbeRelToolStripMenuItem"
        Me.LorbeRelToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.LorbeRelToolStripMenuItem.Text = "Nord Studio"
        '
        'ToolExportHtml
        '
        Me.ToolExportHtml.Image = CType(resources.GetObject("ToolExportHtml.Image"), System.Drawing.Image)
        Me.ToolExportHtml.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolExportHtml.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolExportHtml.Name = "ToolExportHtml"
        Me.ToolExportHtml.Size = New System.Drawing.Size(80, 57)
        Me.ToolExportHtml.Text = "Export HTML"
        Me.ToolExportHtml.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'FormP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(556, 633)
        Me.Controls.Add(Me.ProgressBarPlan)
        Me.Controls.Add(Me.PanelTitle)
        Me.Controls.Add(Me.PanelTools)
        Me.Controls.Add(Me.Ecran)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FormP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ludi-Plan Version 1"
        Me.PanelTools.ResumeLayout(False)
        Me.PanelTools.PerformLayout()
        Me.ToolBase.ResumeLayout(False)
        Me.ToolBase.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.Ecran, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTitle.ResumeLayout(False)
        Me.PanelTitle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTools As System.Windows.Forms.Panel
    Friend WithEvents Ecran As System.Windows.Forms.PictureBox
    Friend WithEvents ToolBase As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnAddElement As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FichierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents TimerRedessine As System.Windows.Forms.Timer
    Friend WithEvents OuvrirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnregistrerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFilePlan As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFilePlan As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BtnOverview As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents TimerDessine As System.Windows.Forms.Timer
    Friend WithEvents BtnTitle As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelTitle As System.Windows.Forms.Panel
    Friend WithEvents BtnValidEditTitle As System.Windows.Forms.Button
    Friend WithEvents ScriptObj As System.Windows.Forms.TextBox
    Friend WithEvents TextObj As System.Windows.Forms.TextBox
    Friend WithEvents LabelScript As System.Windows.Forms.Label
    Friend WithEvents LabelTitre As System.Windows.Forms.Label
    Friend WithEvents LabelTitreText As System.Windows.Forms.Label
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents BtnBackImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBarPlan As System.Windows.Forms.ProgressBar
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LorbeRelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolExportHtml As System.Windows.Forms.ToolStripButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

End Class
