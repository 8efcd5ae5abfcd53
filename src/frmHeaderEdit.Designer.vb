<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHeaderEdit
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
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtType = New System.Windows.Forms.TextBox()
        Me.bttnCalcRMS = New System.Windows.Forms.Button()
        Me.bttnOk = New System.Windows.Forms.Button()
        Me.bttnCancel = New System.Windows.Forms.Button()
        Me.bttnResample = New System.Windows.Forms.Button()
        Me.txtNewRMS = New System.Windows.Forms.TextBox()
        Me.cmboSampleRate = New System.Windows.Forms.ComboBox()
        Me.radioResampleSize = New System.Windows.Forms.RadioButton()
        Me.radioResampleSmooth = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtRMSValue = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblMinRMS = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtBandwidth = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtMC1 = New System.Windows.Forms.TextBox()
        Me.txtMC2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt3dBBandwidth = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(72, 6)
        Me.txtName.MaxLength = 24
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(279, 20)
        Me.txtName.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtName, "Enter a name for the pattern (Max. 16 characters)")
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(72, 33)
        Me.txtDescription.MaxLength = 84
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(520, 20)
        Me.txtDescription.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtDescription, "Enter a description of the pattern in this file.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Description:"
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(415, 6)
        Me.txtType.MaxLength = 16
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(177, 20)
        Me.txtType.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtType, "Enter the file type (max: 24 characters)")
        '
        'bttnCalcRMS
        '
        Me.bttnCalcRMS.Location = New System.Drawing.Point(204, 12)
        Me.bttnCalcRMS.Name = "bttnCalcRMS"
        Me.bttnCalcRMS.Size = New System.Drawing.Size(74, 31)
        Me.bttnCalcRMS.TabIndex = 15
        Me.bttnCalcRMS.Text = "Rescale"
        Me.ToolTip1.SetToolTip(Me.bttnCalcRMS, "Recalculate RMS value.")
        Me.bttnCalcRMS.UseVisualStyleBackColor = True
        '
        'bttnOk
        '
        Me.bttnOk.Location = New System.Drawing.Point(414, 202)
        Me.bttnOk.Name = "bttnOk"
        Me.bttnOk.Size = New System.Drawing.Size(86, 36)
        Me.bttnOk.TabIndex = 2
        Me.bttnOk.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.bttnOk, "Save Pattern file header.")
        Me.bttnOk.UseVisualStyleBackColor = True
        '
        'bttnCancel
        '
        Me.bttnCancel.Location = New System.Drawing.Point(506, 202)
        Me.bttnCancel.Name = "bttnCancel"
        Me.bttnCancel.Size = New System.Drawing.Size(86, 36)
        Me.bttnCancel.TabIndex = 3
        Me.bttnCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.bttnCancel, "Cancel Edit without saving.")
        Me.bttnCancel.UseVisualStyleBackColor = True
        '
        'bttnResample
        '
        Me.bttnResample.Location = New System.Drawing.Point(204, 13)
        Me.bttnResample.Name = "bttnResample"
        Me.bttnResample.Size = New System.Drawing.Size(72, 30)
        Me.bttnResample.TabIndex = 16
        Me.bttnResample.Text = "Resample"
        Me.ToolTip1.SetToolTip(Me.bttnResample, "Recalculate RMS value.")
        Me.bttnResample.UseVisualStyleBackColor = True
        '
        'txtNewRMS
        '
        Me.txtNewRMS.Location = New System.Drawing.Point(224, 64)
        Me.txtNewRMS.MaxLength = 6
        Me.txtNewRMS.Name = "txtNewRMS"
        Me.txtNewRMS.Size = New System.Drawing.Size(54, 20)
        Me.txtNewRMS.TabIndex = 18
        Me.txtNewRMS.Text = "6,000"
        Me.txtNewRMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtNewRMS, "When rescaling waveform, clip data to keep amplitude to at least this level.")
        '
        'cmboSampleRate
        '
        Me.cmboSampleRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboSampleRate.FormattingEnabled = True
        Me.cmboSampleRate.Items.AddRange(New Object() {"1.625 MHz", "6.25 MHz", "12.5 MHz"})
        Me.cmboSampleRate.Location = New System.Drawing.Point(200, 62)
        Me.cmboSampleRate.Name = "cmboSampleRate"
        Me.cmboSampleRate.Size = New System.Drawing.Size(76, 21)
        Me.cmboSampleRate.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.cmboSampleRate, "Enter target sampe rate for waveform resampling.")
        '
        'radioResampleSize
        '
        Me.radioResampleSize.AutoSize = True
        Me.radioResampleSize.Location = New System.Drawing.Point(26, 45)
        Me.radioResampleSize.Name = "radioResampleSize"
        Me.radioResampleSize.Size = New System.Drawing.Size(75, 17)
        Me.radioResampleSize.TabIndex = 26
        Me.radioResampleSize.TabStop = True
        Me.radioResampleSize.Text = "Smaller file"
        Me.ToolTip1.SetToolTip(Me.radioResampleSize, "Select this option for smallest output file when resampling waveform.")
        Me.radioResampleSize.UseVisualStyleBackColor = True
        '
        'radioResampleSmooth
        '
        Me.radioResampleSmooth.AutoSize = True
        Me.radioResampleSmooth.Location = New System.Drawing.Point(26, 66)
        Me.radioResampleSmooth.Name = "radioResampleSmooth"
        Me.radioResampleSmooth.Size = New System.Drawing.Size(115, 17)
        Me.radioResampleSmooth.TabIndex = 27
        Me.radioResampleSmooth.TabStop = True
        Me.radioResampleSmooth.Text = "Smoother transition"
        Me.ToolTip1.SetToolTip(Me.radioResampleSmooth, "Select this option to get larger output with smoother wrap-around transition in re" & _
                "sampled waveform.")
        Me.radioResampleSmooth.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(375, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Type:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(137, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Minimum value:"
        '
        'txtRMSValue
        '
        Me.txtRMSValue.Location = New System.Drawing.Point(109, 18)
        Me.txtRMSValue.MaxLength = 10
        Me.txtRMSValue.Name = "txtRMSValue"
        Me.txtRMSValue.ReadOnly = True
        Me.txtRMSValue.Size = New System.Drawing.Size(62, 20)
        Me.txtRMSValue.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Amplitude (RMS):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.lblMinRMS)
        Me.GroupBox2.Controls.Add(Me.txtNewRMS)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtRMSValue)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.bttnCalcRMS)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 67)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(289, 89)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Waveform Amplitude"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(26, 67)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(93, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Range: (0, 32767)"
        '
        'lblMinRMS
        '
        Me.lblMinRMS.AutoSize = True
        Me.lblMinRMS.Location = New System.Drawing.Point(26, 45)
        Me.lblMinRMS.Name = "lblMinRMS"
        Me.lblMinRMS.Size = New System.Drawing.Size(162, 13)
        Me.lblMinRMS.TabIndex = 20
        Me.lblMinRMS.Text = "Maximum value without clipping: "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(213, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "New rate:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Sample Rate:"
        '
        'txtBandwidth
        '
        Me.txtBandwidth.Location = New System.Drawing.Point(109, 19)
        Me.txtBandwidth.MaxLength = 10
        Me.txtBandwidth.Name = "txtBandwidth"
        Me.txtBandwidth.ReadOnly = True
        Me.txtBandwidth.Size = New System.Drawing.Size(62, 20)
        Me.txtBandwidth.TabIndex = 14
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtBandwidth)
        Me.GroupBox1.Controls.Add(Me.radioResampleSmooth)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.radioResampleSize)
        Me.GroupBox1.Controls.Add(Me.bttnResample)
        Me.GroupBox1.Controls.Add(Me.cmboSampleRate)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(303, 67)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(289, 89)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Waveform Sample Rate"
        '
        'txtMC1
        '
        Me.txtMC1.Location = New System.Drawing.Point(207, 19)
        Me.txtMC1.MaxLength = 6
        Me.txtMC1.Name = "txtMC1"
        Me.txtMC1.Size = New System.Drawing.Size(59, 20)
        Me.txtMC1.TabIndex = 31
        Me.txtMC1.Text = "0"
        Me.txtMC1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMC2
        '
        Me.txtMC2.Location = New System.Drawing.Point(207, 42)
        Me.txtMC2.MaxLength = 6
        Me.txtMC2.Name = "txtMC2"
        Me.txtMC2.Size = New System.Drawing.Size(59, 20)
        Me.txtMC2.TabIndex = 33
        Me.txtMC2.Text = "0"
        Me.txtMC2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(153, 13)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "mc1 (first order correction; 0-1):"
        '
        'txt3dBBandwidth
        '
        Me.txt3dBBandwidth.Location = New System.Drawing.Point(503, 169)
        Me.txt3dBBandwidth.MaxLength = 8
        Me.txt3dBBandwidth.Name = "txt3dBBandwidth"
        Me.txt3dBBandwidth.Size = New System.Drawing.Size(59, 20)
        Me.txt3dBBandwidth.TabIndex = 35
        Me.txt3dBBandwidth.Text = "1"
        Me.txt3dBBandwidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(328, 172)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(167, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Waveform 3 dB bandwidth (MHz):"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(14, 45)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(172, 13)
        Me.Label11.TabIndex = 36
        Me.Label11.Text = "mc2 (second order correction; 0-1):"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtMC2)
        Me.GroupBox3.Controls.Add(Me.txtMC1)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 169)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(289, 69)
        Me.GroupBox3.TabIndex = 37
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Waveform Correction Coefficients"
        '
        'frmHeaderEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 246)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.txt3dBBandwidth)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtType)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bttnCancel)
        Me.Controls.Add(Me.bttnOk)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHeaderEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Waveform Editor"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents bttnCalcRMS As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtRMSValue As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNewRMS As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblMinRMS As System.Windows.Forms.Label
    Friend WithEvents bttnOk As System.Windows.Forms.Button
    Friend WithEvents bttnCancel As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmboSampleRate As System.Windows.Forms.ComboBox
    Friend WithEvents bttnResample As System.Windows.Forms.Button
    Friend WithEvents radioResampleSize As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents radioResampleSmooth As System.Windows.Forms.RadioButton
    Friend WithEvents txtBandwidth As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMC1 As System.Windows.Forms.TextBox
    Friend WithEvents txtMC2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt3dBBandwidth As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label

End Class
