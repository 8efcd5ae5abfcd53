' Dialog that asks for an import file's sample rate, an output sample rate and a resampling mode.
' The caller may set SampleMode, then calls Initialize with summary text, shows the form and, on
' OK, reads the public SampleRate, OutputRate and SampleMode fields. OK closes the dialog only
' when the import rate is a positive number and an output rate is chosen. Otherwise it shows a
' message and leaves the dialog open.
Option Strict Off
Option Explicit On
Public Class frmMATImport

    Public SampleRate As Single = 0
    Public OutputRate As Single = 0
    Public SampleMode As Integer = 1 ' 1 for smooth, 0 for size

    Public Sub Initialize(ByVal FileInfo As String)

        Dim iTabs() As Integer

        ReDim iTabs(1)
        iTabs(0) = 50
        iTabs(1) = 80

        ' Two tab stops (50 and 80) line up the tab-separated columns of the summary text; the
        ' count passed is UBound + 1 = 2.
        SetTabStops(txtFileSummary.Handle, EM_SETTABSTOPS, UBound(iTabs) + 1, iTabs(0))
        SetTabStops(txtFileSummary.Handle, EM_SETTABSTOPS, UBound(iTabs) + 1, iTabs(0))

        txtFileSummary.Text = FileInfo

        ' Whatever SampleMode holds before Initialize decides which radio button starts checked.
        radioResampleSmooth.Checked = (SampleMode = 1)
        radioResampleSize.Checked = (SampleMode = 0)

    End Sub

    Private Sub bttnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub bttnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnOk.Click
        Dim IsOk As Boolean

        ' Validate the Import Rate value
        IsOk = (txtImportSampeRate.Text.Length > 0)
        If (IsOk = True) Then
            IsOk = IsNumeric(txtImportSampeRate.Text)
        End If
        ' Val runs only after IsNumeric passes; "0" passes IsNumeric but then fails the > 0 test.
        If (IsOk = True) Then SampleRate = Val(txtImportSampeRate.Text)
        IsOk = (IsOk And (SampleRate > 0))

        ' CShort(True) is -1, so negating gives 1 for smooth and 0 for size.
        SampleMode = -CShort(radioResampleSmooth.Checked)

        'If valid, ensure sample rate is selected before returning dialog OK result
        If (IsOk = True) Then
            If (cmboSampleRate.SelectedIndex = -1) Then
                MsgBox("You must select a value for the output sample rate.", MsgBoxStyle.Critical, "Value Missing")
            Else
                OutputRate = Val(cmboSampleRate.Text)
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Else
            MsgBox("You must enter a valid value for the import file sample rate.", MsgBoxStyle.Critical, "Value Missing")
        End If

    End Sub

    Private Sub frmMATImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
