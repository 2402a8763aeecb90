<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AccessBiblio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccessBiblio))
        Me.ListeFolder = New System.Windows.Forms.ListBox
        Me.Panel_Images = New System.Windows.Forms.Panel
        Me.NumericPourcent = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.NumericPourcent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListeFolder
        '
        Me.ListeFolder.FormattingEnabled = True
        Me.ListeFolder.Location = New System.Drawing.Point(5, 12)
        Me.ListeFolder.Name = "ListeFolder"
        Me.ListeFolder.Size = New System.Drawing.Size(160, 407)
        Me.ListeFolder.TabIndex = 0
        '
        'Panel_Images
        '
        Me.Panel_Images.AutoScroll = True
        Me.Panel_Images.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Images.Location = New System.Drawing.Point(170, 12)
        Me.Panel_Images.Name = "Panel_Images"
        Me.Panel_Images.Size = New System.Drawing.Size(404, 433)
        Me.Panel_Images.TabIndex = 1
        '
        'NumericPourcent
        '
        Me.NumericPourcent.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericPourcent.Location = New System.Drawing.Point(51, 425)
        Me.NumericPourcent.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericPourcent.Name = "NumericPourcent"
        Me.NumericPourcent.Size = New System.Drawing.Size(44, 20)
        Me.NumericPourcent.TabIndex = 2
        Me.NumericPourcent.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 428)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Size :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(101, 428)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "%"
        '
        'AccessBiblio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 452)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NumericPourcent)
        Me.Controls.Add(Me.Panel_Images)
        Me.Controls.Add(Me.ListeFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AccessBiblio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Choix Item"
        Me.TopMost = True
        CType(Me.NumericPourcent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListeFolder As System.Windows.Forms.ListBox
    Friend WithEvents Panel_Images As System.Windows.Forms.Panel
    Friend WithEvents NumericPourcent As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
