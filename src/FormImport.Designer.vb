<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImport))
        Me.BtnImage = New System.Windows.Forms.Button
        Me.BtnCAD = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.OpenFileDxf = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'BtnImage
        '
        Me.BtnImage.BackColor = System.Drawing.Color.OldLace
        Me.BtnImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnImage.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnImage.Image = CType(resources.GetObject("BtnImage.Image"), System.Drawing.Image)
        Me.BtnImage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnImage.Location = New System.Drawing.Point(12, 12)
        Me.BtnImage.Name = "BtnImage"
        Me.BtnImage.Size = New System.Drawing.Size(219, 109)
        Me.BtnImage.TabIndex = 0
        Me.BtnImage.Text = "Import image"
        Me.BtnImage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnImage.UseVisualStyleBackColor = False
        '
        'BtnCAD
        '
        Me.BtnCAD.BackColor = System.Drawing.Color.OldLace
        Me.BtnCAD.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnCAD.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnCAD.Image = CType(resources.GetObject("BtnCAD.Image"), System.Drawing.Image)
        Me.BtnCAD.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnCAD.Location = New System.Drawing.Point(12, 127)
        Me.BtnCAD.Name = "BtnCAD"
        Me.BtnCAD.Size = New System.Drawing.Size(219, 109)
        Me.BtnCAD.TabIndex = 1
        Me.BtnCAD.Text = "Import CAD DXF"
        Me.BtnCAD.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnCAD.UseVisualStyleBackColor = False
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(156, 242)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'OpenFileDxf
        '
        Me.OpenFileDxf.Filter = "Fichiers DXF|*.dxf"
        '
        'FormImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(243, 272)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnCAD)
        Me.Controls.Add(Me.BtnImage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnImage As System.Windows.Forms.Button
    Friend WithEvents BtnCAD As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents OpenFileDxf As System.Windows.Forms.OpenFileDialog
End Class
