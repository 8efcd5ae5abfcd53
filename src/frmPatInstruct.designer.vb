<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPatInstruct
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
        Me.bttnOk = New System.Windows.Forms.Button
        Me.chkHideInstructions = New System.Windows.Forms.CheckBox
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'bttnOk
        '
        Me.bttnOk.Location = New System.Drawing.Point(293, 100)
        Me.bttnOk.Name = "bttnOk"
        Me.bttnOk.Size = New System.Drawing.Size(90, 40)
        Me.bttnOk.TabIndex = 0
        Me.bttnOk.Text = "Ok"
        Me.bttnOk.UseVisualStyleBackColor = True
        '
        'chkHideInstructions
        '
        Me.chkHideInstructions.AutoSize = True
        Me.chkHideInstructions.Location = New System.Drawing.Point(19, 114)
        Me.chkHideInstructions.Name = "chkHideInstructions"
        Me.chkHideInstructions.Size = New System.Drawing.Size(205, 17)
        Me.chkHideInstructions.TabIndex = 1
        Me.chkHideInstructions.Text = "Don't show this message in the future."
        Me.chkHideInstructions.UseVisualStyleBackColor = True
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(12, 9)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(371, 88)
        Me.lblInstructions.TabIndex = 2
        Me.lblInstructions.Text = "[Instructions]"
        '
        'frmPatInstruct
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 152)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.chkHideInstructions)
        Me.Controls.Add(Me.bttnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPatInstruct"
        Me.Text = "Activating Patterns"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bttnOk As System.Windows.Forms.Button
    Friend WithEvents chkHideInstructions As System.Windows.Forms.CheckBox
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
End Class
