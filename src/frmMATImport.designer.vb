<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMATImport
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
        Me.bttnCancel = New System.Windows.Forms.Button
        Me.bttnOk = New System.Windows.Forms.Button
        Me.txtFileSummary = New System.Windows.Forms.TextBox
        Me.LabelPreview = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.radioResampleSmooth = New System.Windows.Forms.RadioButton
        Me.radioResampleSize = New System.Windows.Forms.RadioButton
        Me.txtImportSampeRate = New System.Windows.Forms.TextBox
        Me.cmboSampleRate = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'bttnCancel
        '
        Me.bttnCancel.Location = New System.Drawing.Point(189, 228)
        Me.bttnCancel.Name = "bttnCancel"
        Me.bttnCancel.Size = New System.Drawing.Size(84, 34)
        Me.bttnCancel.TabIndex = 27
        Me.bttnCancel.Text = "Cancel"
        Me.bttnCancel.UseVisualStyleBackColor = True
        '
        'bttnOk
        '
        Me.bttnOk.Location = New System.Drawing.Point(99, 228)
        Me.bttnOk.Name = "bttnOk"
        Me.bttnOk.Size = New System.Drawing.Size(84, 34)
        Me.bttnOk.TabIndex = 26
        Me.bttnOk.Text = "Ok"
        Me.bttnOk.UseVisualStyleBackColor = True
        '
        'txtFileSummary
        '
        Me.txtFileSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFileSummary.Location = New System.Drawing.Point(12, 25)
        Me.txtFileSummary.MaxLength = 6
        Me.txtFileSummary.Multiline = True
        Me.txtFileSummary.Name = "txtFileSummary"
        Me.txtFileSummary.ReadOnly = True
        Me.txtFileSummary.Size = New System.Drawing.Size(261, 95)
        Me.txtFileSummary.TabIndex = 35
        Me.txtFileSummary.WordWrap = False
        '
        'LabelPreview
        '
        Me.LabelPreview.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.LabelPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelPreview.Location = New System.Drawing.Point(12, 7)
        Me.LabelPreview.Name = "LabelPreview"
        Me.LabelPreview.Size = New System.Drawing.Size(261, 17)
        Me.LabelPreview.TabIndex = 37
        Me.LabelPreview.Text = "Import File Summary"
        Me.LabelPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.radioResampleSmooth)
        Me.GroupBox3.Controls.Add(Me.radioResampleSize)
        Me.GroupBox3.Controls.Add(Me.txtImportSampeRate)
        Me.GroupBox3.Controls.Add(Me.cmboSampleRate)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(20, 130)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(243, 89)
        Me.GroupBox3.TabIndex = 38
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sample Rate Adjustment"
        '
        'radioResampleSmooth
        '
        Me.radioResampleSmooth.AutoSize = True
        Me.radioResampleSmooth.Location = New System.Drawing.Point(109, 66)
        Me.radioResampleSmooth.Name = "radioResampleSmooth"
        Me.radioResampleSmooth.Size = New System.Drawing.Size(120, 17)
        Me.radioResampleSmooth.TabIndex = 23
        Me.radioResampleSmooth.TabStop = True
        Me.radioResampleSmooth.Text = "Smoothest transition"
        Me.radioResampleSmooth.UseVisualStyleBackColor = True
        '
        'radioResampleSize
        '
        Me.radioResampleSize.AutoSize = True
        Me.radioResampleSize.Location = New System.Drawing.Point(18, 66)
        Me.radioResampleSize.Name = "radioResampleSize"
        Me.radioResampleSize.Size = New System.Drawing.Size(80, 17)
        Me.radioResampleSize.TabIndex = 22
        Me.radioResampleSize.TabStop = True
        Me.radioResampleSize.Text = "Smallest file"
        Me.radioResampleSize.UseVisualStyleBackColor = True
        '
        'txtImportSampeRate
        '
        Me.txtImportSampeRate.Location = New System.Drawing.Point(161, 18)
        Me.txtImportSampeRate.MaxLength = 6
        Me.txtImportSampeRate.Name = "txtImportSampeRate"
        Me.txtImportSampeRate.Size = New System.Drawing.Size(76, 20)
        Me.txtImportSampeRate.TabIndex = 17
        Me.txtImportSampeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmboSampleRate
        '
        Me.cmboSampleRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboSampleRate.FormattingEnabled = True
        Me.cmboSampleRate.Items.AddRange(New Object() {"1.625 MHz", "6.25 MHz", "12.5 MHz"})
        Me.cmboSampleRate.Location = New System.Drawing.Point(161, 41)
        Me.cmboSampleRate.Name = "cmboSampleRate"
        Me.cmboSampleRate.Size = New System.Drawing.Size(76, 21)
        Me.cmboSampleRate.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Import file sample rate (MHz):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Output file sample rate:"
        '
        'frmMATImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(285, 270)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.LabelPreview)
        Me.Controls.Add(Me.txtFileSummary)
        Me.Controls.Add(Me.bttnCancel)
        Me.Controls.Add(Me.bttnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMATImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " MATLAB File Import"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bttnCancel As System.Windows.Forms.Button
    Friend WithEvents bttnOk As System.Windows.Forms.Button
    Friend WithEvents txtFileSummary As System.Windows.Forms.TextBox
    Friend WithEvents LabelPreview As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents radioResampleSmooth As System.Windows.Forms.RadioButton
    Friend WithEvents radioResampleSize As System.Windows.Forms.RadioButton
    Friend WithEvents txtImportSampeRate As System.Windows.Forms.TextBox
    Friend WithEvents cmboSampleRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
