<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImportDxf
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImportDxf))
        Me.BtnImportCalque = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ListeCalques = New System.Windows.Forms.CheckedListBox()
        Me.PictureOverview = New System.Windows.Forms.PictureBox()
        Me.BtnInstamap = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureColor = New System.Windows.Forms.PictureBox()
        CType(Me.PictureOverview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnImportCalque
        '
        Me.BtnImportCalque.Location = New System.Drawing.Point(78, 330)
        Me.BtnImportCalque.Name = "BtnImportCalque"
        Me.BtnImportCalque.Size = New System.Drawing.Size(114, 30)
        Me.BtnImportCalque.TabIndex = 8
        Me.BtnImportCalque.Text = "Import Layers"
        Me.BtnImportCalque.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 10)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(180, 19)
        Me.ProgressBar1.TabIndex = 16
        '
        'ListeCalques
        '
        Me.ListeCalques.FormattingEnabled = True
        Me.ListeCalques.Location = New System.Drawing.Point(12, 35)
        Me.ListeCalques.Name = "ListeCalques"
        Me.ListeCalques.Size = New System.Drawing.Size(180, 289)
        Me.ListeCalques.TabIndex = 19
        '
        'PictureOverview
        '
        Me.PictureOverview.BackColor = System.Drawing.Color.Black
        Me.PictureOverview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureOverview.Location = New System.Drawing.Point(198, 12)
        Me.PictureOverview.Name = "PictureOverview"
        Me.PictureOverview.Size = New System.Drawing.Size(424, 312)
        Me.PictureOverview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureOverview.TabIndex = 20
        Me.PictureOverview.TabStop = False
        '
        'BtnInstamap
        '
        Me.BtnInstamap.Enabled = False
        Me.BtnInstamap.Location = New System.Drawing.Point(503, 330)
        Me.BtnInstamap.Name = "BtnInstamap"
        Me.BtnInstamap.Size = New System.Drawing.Size(119, 30)
        Me.BtnInstamap.TabIndex = 21
        Me.BtnInstamap.Text = "Import on instamap"
        Me.BtnInstamap.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(198, 330)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 30)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "background-color :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureColor
        '
        Me.PictureColor.BackColor = System.Drawing.Color.Black
        Me.PictureColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureColor.Location = New System.Drawing.Point(321, 330)
        Me.PictureColor.Name = "PictureColor"
        Me.PictureColor.Size = New System.Drawing.Size(30, 30)
        Me.PictureColor.TabIndex = 23
        Me.PictureColor.TabStop = False
        '
        'FormImportDxf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 370)
        Me.Controls.Add(Me.PictureColor)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnInstamap)
        Me.Controls.Add(Me.PictureOverview)
        Me.Controls.Add(Me.ListeCalques)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.BtnImportCalque)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImportDxf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import CAD DXF"
        Me.TopMost = True
        CType(Me.PictureOverview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnImportCalque As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ListeCalques As System.Windows.Forms.CheckedListBox
    Friend WithEvents PictureOverview As System.Windows.Forms.PictureBox
    Friend WithEvents BtnInstamap As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureColor As System.Windows.Forms.PictureBox
End Class
