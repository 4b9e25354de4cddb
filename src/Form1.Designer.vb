<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.cbVCDDrives = New System.Windows.Forms.ComboBox()
        Me.btInsert = New System.Windows.Forms.Button()
        Me.btEject = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btMMode = New System.Windows.Forms.Button()
        Me.checkShowPhysical = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cbVCDDrives
        '
        Me.cbVCDDrives.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVCDDrives.FormattingEnabled = True
        Me.cbVCDDrives.Location = New System.Drawing.Point(51, 5)
        Me.cbVCDDrives.Name = "cbVCDDrives"
        Me.cbVCDDrives.Size = New System.Drawing.Size(363, 21)
        Me.cbVCDDrives.TabIndex = 0
        '
        'btInsert
        '
        Me.btInsert.Location = New System.Drawing.Point(258, 32)
        Me.btInsert.Name = "btInsert"
        Me.btInsert.Size = New System.Drawing.Size(75, 23)
        Me.btInsert.TabIndex = 1
        Me.btInsert.Text = "&Insert"
        Me.btInsert.UseVisualStyleBackColor = True
        '
        'btEject
        '
        Me.btEject.Location = New System.Drawing.Point(339, 32)
        Me.btEject.Name = "btEject"
        Me.btEject.Size = New System.Drawing.Size(75, 23)
        Me.btEject.TabIndex = 2
        Me.btEject.Text = "&Eject"
        Me.btEject.UseVisualStyleBackColor = True
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(339, 71)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 3
        Me.btClose.Text = "&Close"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&Drive :"
        '
        'btMMode
        '
        Me.btMMode.Location = New System.Drawing.Point(177, 32)
        Me.btMMode.Name = "btMMode"
        Me.btMMode.Size = New System.Drawing.Size(75, 23)
        Me.btMMode.TabIndex = 4
        Me.btMMode.Text = "&Music Mode"
        Me.btMMode.UseVisualStyleBackColor = True
        '
        'checkShowPhysical
        '
        Me.checkShowPhysical.AutoSize = True
        Me.checkShowPhysical.Location = New System.Drawing.Point(51, 38)
        Me.checkShowPhysical.Name = "checkShowPhysical"
        Me.checkShowPhysical.Size = New System.Drawing.Size(125, 17)
        Me.checkShowPhysical.TabIndex = 5
        Me.checkShowPhysical.Text = "Show physical drives"
        Me.checkShowPhysical.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 100)
        Me.Controls.Add(Me.checkShowPhysical)
        Me.Controls.Add(Me.btMMode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btEject)
        Me.Controls.Add(Me.btInsert)
        Me.Controls.Add(Me.cbVCDDrives)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "Virtual CD API Test"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbVCDDrives As System.Windows.Forms.ComboBox
    Friend WithEvents btInsert As System.Windows.Forms.Button
    Friend WithEvents btEject As System.Windows.Forms.Button
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btMMode As System.Windows.Forms.Button
    Friend WithEvents checkShowPhysical As System.Windows.Forms.CheckBox

End Class
