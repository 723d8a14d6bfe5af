<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrorsDialog))
        Me.messagesTxt = New System.Windows.Forms.TextBox()
        Me.messageLbl = New System.Windows.Forms.Label()
        Me.okBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'messagesTxt
        '
        Me.messagesTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.messagesTxt.Location = New System.Drawing.Point(12, 34)
        Me.messagesTxt.MaxLength = 131072
        Me.messagesTxt.Multiline = True
        Me.messagesTxt.Name = "messagesTxt"
        Me.messagesTxt.ReadOnly = True
        Me.messagesTxt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.messagesTxt.Size = New System.Drawing.Size(523, 235)
        Me.messagesTxt.TabIndex = 1
        '
        'messageLbl
        '
        Me.messageLbl.Location = New System.Drawing.Point(12, 13)
        Me.messageLbl.Name = "messageLbl"
        Me.messageLbl.Size = New System.Drawing.Size(523, 18)
        Me.messageLbl.TabIndex = 2
        Me.messageLbl.Text = "Label1"
        '
        'okBtn
        '
        Me.okBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okBtn.Location = New System.Drawing.Point(460, 280)
        Me.okBtn.Name = "okBtn"
        Me.okBtn.Size = New System.Drawing.Size(75, 23)
        Me.okBtn.TabIndex = 3
        Me.okBtn.Text = "Ok"
        Me.okBtn.UseVisualStyleBackColor = True
        '
        'ErrorsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(547, 315)
        Me.Controls.Add(Me.okBtn)
        Me.Controls.Add(Me.messageLbl)
        Me.Controls.Add(Me.messagesTxt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "ErrorsDialog"
        Me.Text = "Error Dialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents messagesTxt As System.Windows.Forms.TextBox
    Friend WithEvents messageLbl As System.Windows.Forms.Label
    Friend WithEvents okBtn As System.Windows.Forms.Button
End Class
