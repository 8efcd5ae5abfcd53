<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAaciiImport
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
        Me.txtSkipLines = New System.Windows.Forms.TextBox
        Me.pnlPreview = New System.Windows.Forms.Panel
        Me.lblVpR = New System.Windows.Forms.Label
        Me.txtValuesperRecord = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.radioIQCRLF = New System.Windows.Forms.RadioButton
        Me.radioIQSemicolon = New System.Windows.Forms.RadioButton
        Me.radioIQLF = New System.Windows.Forms.RadioButton
        Me.radioIQDot = New System.Windows.Forms.RadioButton
        Me.radioIQComma = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radioRecordCRLF = New System.Windows.Forms.RadioButton
        Me.radioRecordSemicolon = New System.Windows.Forms.RadioButton
        Me.radioRecordLF = New System.Windows.Forms.RadioButton
        Me.chkSkipTop = New System.Windows.Forms.CheckBox
        Me.radioRecordDot = New System.Windows.Forms.RadioButton
        Me.radioRecordComma = New System.Windows.Forms.RadioButton
        Me.bttnOk = New System.Windows.Forms.Button
        Me.bttnCancel = New System.Windows.Forms.Button
        Me.LabelPreview = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtImportSampeRate = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmboSampleRate = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.radioResampleSmooth = New System.Windows.Forms.RadioButton
        Me.radioResampleSize = New System.Windows.Forms.RadioButton
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSkipLines
        '
        Me.txtSkipLines.Enabled = False
        Me.txtSkipLines.Location = New System.Drawing.Point(115, 65)
        Me.txtSkipLines.MaxLength = 3
        Me.txtSkipLines.Name = "txtSkipLines"
        Me.txtSkipLines.Size = New System.Drawing.Size(42, 20)
        Me.txtSkipLines.TabIndex = 0
        Me.txtSkipLines.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.White
        Me.pnlPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPreview.Location = New System.Drawing.Point(12, 28)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(250, 323)
        Me.pnlPreview.TabIndex = 1
        '
        'lblVpR
        '
        Me.lblVpR.AutoSize = True
        Me.lblVpR.Enabled = False
        Me.lblVpR.Location = New System.Drawing.Point(29, 94)
        Me.lblVpR.Name = "lblVpR"
        Me.lblVpR.Size = New System.Drawing.Size(82, 13)
        Me.lblVpR.TabIndex = 4
        Me.lblVpR.Text = "Values/Record:"
        '
        'txtValuesperRecord
        '
        Me.txtValuesperRecord.Enabled = False
        Me.txtValuesperRecord.Location = New System.Drawing.Point(115, 91)
        Me.txtValuesperRecord.MaxLength = 2
        Me.txtValuesperRecord.Name = "txtValuesperRecord"
        Me.txtValuesperRecord.Size = New System.Drawing.Size(40, 20)
        Me.txtValuesperRecord.TabIndex = 3
        Me.txtValuesperRecord.Text = "2"
        Me.txtValuesperRecord.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.radioIQCRLF)
        Me.GroupBox2.Controls.Add(Me.radioIQSemicolon)
        Me.GroupBox2.Controls.Add(Me.radioIQLF)
        Me.GroupBox2.Controls.Add(Me.radioIQDot)
        Me.GroupBox2.Controls.Add(Me.radioIQComma)
        Me.GroupBox2.Location = New System.Drawing.Point(283, 143)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(243, 66)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "I/Q Value Separater"
        '
        'radioIQCRLF
        '
        Me.radioIQCRLF.AutoSize = True
        Me.radioIQCRLF.Location = New System.Drawing.Point(92, 43)
        Me.radioIQCRLF.Name = "radioIQCRLF"
        Me.radioIQCRLF.Size = New System.Drawing.Size(143, 17)
        Me.radioIQCRLF.TabIndex = 4
        Me.radioIQCRLF.Text = "Carriage return/Line feed"
        Me.radioIQCRLF.UseVisualStyleBackColor = True
        '
        'radioIQSemicolon
        '
        Me.radioIQSemicolon.AutoSize = True
        Me.radioIQSemicolon.Location = New System.Drawing.Point(92, 20)
        Me.radioIQSemicolon.Name = "radioIQSemicolon"
        Me.radioIQSemicolon.Size = New System.Drawing.Size(77, 17)
        Me.radioIQSemicolon.TabIndex = 3
        Me.radioIQSemicolon.Text = "Semi-colon"
        Me.radioIQSemicolon.UseVisualStyleBackColor = True
        '
        'radioIQLF
        '
        Me.radioIQLF.AutoSize = True
        Me.radioIQLF.Location = New System.Drawing.Point(10, 43)
        Me.radioIQLF.Name = "radioIQLF"
        Me.radioIQLF.Size = New System.Drawing.Size(69, 17)
        Me.radioIQLF.TabIndex = 2
        Me.radioIQLF.Text = "Line feed"
        Me.radioIQLF.UseVisualStyleBackColor = True
        '
        'radioIQDot
        '
        Me.radioIQDot.AutoSize = True
        Me.radioIQDot.Location = New System.Drawing.Point(187, 20)
        Me.radioIQDot.Name = "radioIQDot"
        Me.radioIQDot.Size = New System.Drawing.Size(42, 17)
        Me.radioIQDot.TabIndex = 1
        Me.radioIQDot.Text = "Dot"
        Me.radioIQDot.UseVisualStyleBackColor = True
        '
        'radioIQComma
        '
        Me.radioIQComma.AutoSize = True
        Me.radioIQComma.Checked = True
        Me.radioIQComma.Location = New System.Drawing.Point(10, 20)
        Me.radioIQComma.Name = "radioIQComma"
        Me.radioIQComma.Size = New System.Drawing.Size(60, 17)
        Me.radioIQComma.TabIndex = 0
        Me.radioIQComma.TabStop = True
        Me.radioIQComma.Text = "Comma"
        Me.radioIQComma.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtValuesperRecord)
        Me.GroupBox1.Controls.Add(Me.radioRecordCRLF)
        Me.GroupBox1.Controls.Add(Me.txtSkipLines)
        Me.GroupBox1.Controls.Add(Me.radioRecordSemicolon)
        Me.GroupBox1.Controls.Add(Me.lblVpR)
        Me.GroupBox1.Controls.Add(Me.radioRecordLF)
        Me.GroupBox1.Controls.Add(Me.chkSkipTop)
        Me.GroupBox1.Controls.Add(Me.radioRecordDot)
        Me.GroupBox1.Controls.Add(Me.radioRecordComma)
        Me.GroupBox1.Location = New System.Drawing.Point(281, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(243, 117)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Record Separater"
        '
        'radioRecordCRLF
        '
        Me.radioRecordCRLF.AutoSize = True
        Me.radioRecordCRLF.Location = New System.Drawing.Point(92, 43)
        Me.radioRecordCRLF.Name = "radioRecordCRLF"
        Me.radioRecordCRLF.Size = New System.Drawing.Size(143, 17)
        Me.radioRecordCRLF.TabIndex = 4
        Me.radioRecordCRLF.Text = "Carriage return/Line feed"
        Me.radioRecordCRLF.UseVisualStyleBackColor = True
        '
        'radioRecordSemicolon
        '
        Me.radioRecordSemicolon.AutoSize = True
        Me.radioRecordSemicolon.Location = New System.Drawing.Point(92, 20)
        Me.radioRecordSemicolon.Name = "radioRecordSemicolon"
        Me.radioRecordSemicolon.Size = New System.Drawing.Size(77, 17)
        Me.radioRecordSemicolon.TabIndex = 3
        Me.radioRecordSemicolon.Text = "Semi-colon"
        Me.radioRecordSemicolon.UseVisualStyleBackColor = True
        '
        'radioRecordLF
        '
        Me.radioRecordLF.AutoSize = True
        Me.radioRecordLF.Checked = True
        Me.radioRecordLF.Location = New System.Drawing.Point(10, 43)
        Me.radioRecordLF.Name = "radioRecordLF"
        Me.radioRecordLF.Size = New System.Drawing.Size(69, 17)
        Me.radioRecordLF.TabIndex = 2
        Me.radioRecordLF.TabStop = True
        Me.radioRecordLF.Text = "Line feed"
        Me.radioRecordLF.UseVisualStyleBackColor = True
        '
        'chkSkipTop
        '
        Me.chkSkipTop.AutoSize = True
        Me.chkSkipTop.Location = New System.Drawing.Point(22, 68)
        Me.chkSkipTop.Name = "chkSkipTop"
        Me.chkSkipTop.Size = New System.Drawing.Size(92, 17)
        Me.chkSkipTop.TabIndex = 15
        Me.chkSkipTop.Text = "Skip top lines:"
        Me.chkSkipTop.UseVisualStyleBackColor = True
        '
        'radioRecordDot
        '
        Me.radioRecordDot.AutoSize = True
        Me.radioRecordDot.Location = New System.Drawing.Point(187, 20)
        Me.radioRecordDot.Name = "radioRecordDot"
        Me.radioRecordDot.Size = New System.Drawing.Size(42, 17)
        Me.radioRecordDot.TabIndex = 1
        Me.radioRecordDot.Text = "Dot"
        Me.radioRecordDot.UseVisualStyleBackColor = True
        '
        'radioRecordComma
        '
        Me.radioRecordComma.AutoSize = True
        Me.radioRecordComma.Location = New System.Drawing.Point(10, 20)
        Me.radioRecordComma.Name = "radioRecordComma"
        Me.radioRecordComma.Size = New System.Drawing.Size(60, 17)
        Me.radioRecordComma.TabIndex = 0
        Me.radioRecordComma.Text = "Comma"
        Me.radioRecordComma.UseVisualStyleBackColor = True
        '
        'bttnOk
        '
        Me.bttnOk.Location = New System.Drawing.Point(342, 317)
        Me.bttnOk.Name = "bttnOk"
        Me.bttnOk.Size = New System.Drawing.Size(84, 34)
        Me.bttnOk.TabIndex = 12
        Me.bttnOk.Text = "Ok"
        Me.bttnOk.UseVisualStyleBackColor = True
        '
        'bttnCancel
        '
        Me.bttnCancel.Location = New System.Drawing.Point(432, 317)
        Me.bttnCancel.Name = "bttnCancel"
        Me.bttnCancel.Size = New System.Drawing.Size(84, 34)
        Me.bttnCancel.TabIndex = 13
        Me.bttnCancel.Text = "Cancel"
        Me.bttnCancel.UseVisualStyleBackColor = True
        '
        'LabelPreview
        '
        Me.LabelPreview.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.LabelPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelPreview.Location = New System.Drawing.Point(12, 10)
        Me.LabelPreview.Name = "LabelPreview"
        Me.LabelPreview.Size = New System.Drawing.Size(250, 17)
        Me.LabelPreview.TabIndex = 14
        Me.LabelPreview.Text = "Import Preview"
        Me.LabelPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(281, 322)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 24)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Make"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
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
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.radioResampleSmooth)
        Me.GroupBox3.Controls.Add(Me.radioResampleSize)
        Me.GroupBox3.Controls.Add(Me.txtImportSampeRate)
        Me.GroupBox3.Controls.Add(Me.cmboSampleRate)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(281, 218)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(243, 89)
        Me.GroupBox3.TabIndex = 22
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
        'frmAaciiImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 361)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LabelPreview)
        Me.Controls.Add(Me.bttnCancel)
        Me.Controls.Add(Me.bttnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pnlPreview)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAaciiImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " ASCII Pattern File Import"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtSkipLines As System.Windows.Forms.TextBox
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents lblVpR As System.Windows.Forms.Label
    Friend WithEvents txtValuesperRecord As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radioIQCRLF As System.Windows.Forms.RadioButton
    Friend WithEvents radioIQSemicolon As System.Windows.Forms.RadioButton
    Friend WithEvents radioIQLF As System.Windows.Forms.RadioButton
    Friend WithEvents radioIQDot As System.Windows.Forms.RadioButton
    Friend WithEvents radioIQComma As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radioRecordCRLF As System.Windows.Forms.RadioButton
    Friend WithEvents radioRecordSemicolon As System.Windows.Forms.RadioButton
    Friend WithEvents radioRecordLF As System.Windows.Forms.RadioButton
    Friend WithEvents radioRecordDot As System.Windows.Forms.RadioButton
    Friend WithEvents radioRecordComma As System.Windows.Forms.RadioButton
    Friend WithEvents bttnOk As System.Windows.Forms.Button
    Friend WithEvents bttnCancel As System.Windows.Forms.Button
    Friend WithEvents LabelPreview As System.Windows.Forms.Label
    Friend WithEvents chkSkipTop As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtImportSampeRate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmboSampleRate As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents radioResampleSmooth As System.Windows.Forms.RadioButton
    Friend WithEvents radioResampleSize As System.Windows.Forms.RadioButton

End Class
