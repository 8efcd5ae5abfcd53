' A dialog for editing a wave's header settings that does no signal processing itself: it raises
' CalculateRMS, ResampleData and ScaleRMS so the owning code does the work and, through ByRef
' arguments, passes values back. The owner should set WaveSize before showing the form, because
' the resample size estimates on the radio buttons are computed from it. txtBandwidth holds the
' current rate as text and is parsed with Val, so it is both what this form shows and the input
' for the size estimates and the initial combo choice. OK and Cancel only set DialogResult.
Option Explicit On
Public Class frmHeaderEdit

    ''' <summary>
    ''' Sample count of the current data. At 0, ResampleLength returns 0 for both modes.
    ''' </summary>
    Public WaveSize As Integer = 0
    Private Sub frmHeaderEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetMaxRMS()
        radioResampleSize.Text = "Smaller file (" & modCYRIREX.FileSizeToString(ResampleLength(0)) & ")"
        radioResampleSmooth.Text = "Smoother transition (" & modCYRIREX.FileSizeToString(ResampleLength(1)) & ")"
        ' Commas are removed because Val stops at the first comma. Val also stops at the space, so
        ' "6.250 MHz" gives 6.25.
        Dim t As Single = Val(txtBandwidth.Text.Replace(",", ""))

        ' Picks the smallest listed rate at or above the current one, so 5.0 selects index 1
        ' (6.25). The labels above were built while the index was still unset and so used the 12.5
        ' branch of ResampleLength. Changing the index fires SelectedIndexChanged, which rebuilds
        ' them.
        If t <= 1.625 Then
            cmboSampleRate.SelectedIndex = 0
        ElseIf t <= 6.25 Then
            cmboSampleRate.SelectedIndex = 1
        Else
            cmboSampleRate.SelectedIndex = 2
        End If
    End Sub

    Private Sub frmHeaderEdit_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub bttnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bttnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Event CalculateRMS(ByVal bRescale As Boolean, ByRef NewValue As Integer)
    Private Sub bttnCalcRMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnCalcRMS.Click

        Dim nRMS As Integer
        Dim a As String = txtNewRMS.Text
        If a.Length > 0 Then
            a = a.Replace(",", "")
            Dim c As ProgressBar
            If IsNumeric(a) Then
                nRMS = Val(a)
                ' The handler may overwrite nRMS through ByRef. With no handler, the typed value
                ' is shown unchanged.
                RaiseEvent CalculateRMS(True, nRMS)
                c = New ProgressBar()
                c.Parent = txtRMSValue.Parent
                c.Size = txtRMSValue.Size
                c.Location = txtRMSValue.Location
                c.Visible = True
                c.BringToFront()
                c.Value = 0

                Dim I As Integer
                ' Steps the bar 0, 10%, … 100% over about 275 ms, after the handler has already
                ' returned. DoEvents lets each step repaint.
                For I = 0 To 10
                    c.Value = I * c.Maximum / 10
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(25)
                Next

                txtRMSValue.Text = nRMS.ToString("#,0")
                SetMaxRMS()
                c.Dispose()
            Else
                MsgBox("Invalid entry for minimum RMS value.", MsgBoxStyle.Critical)
            End If
        End If
    End Sub

    Public Event ResampleData(ByVal NewRate As Single, ByVal SampleMode As Integer)
    Private Sub bttnResample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnResample.Click
        If cmboSampleRate.SelectedIndex > -1 Then
            ' CShort(True) is -1, so this is 1 when radioResampleSmooth is checked and 0 otherwise.
            Dim SampleMode As Short = -CShort(radioResampleSmooth.Checked)
            Dim nRate As Single
            If cmboSampleRate.SelectedIndex = 0 Then
                nRate = 1.625
            ElseIf cmboSampleRate.SelectedIndex = 1 Then
                nRate = 6.25
            Else
                nRate = 12.5
            End If
            ' Rates here must match ResampleLength and the Load thresholds.
            RaiseEvent ResampleData(nRate, SampleMode)

            ' Writes the new rate back in a form that Val can reparse, e.g. "1.625 MHz". Later
            ' estimates therefore treat it as the current rate.
            txtBandwidth.Text = nRate.ToString("#0.000 MHz")
            SetMaxRMS()
        Else
            MsgBox("You must select an output sample rate to process this request.", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub txtNewRMS_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewRMS.KeyPress
        ' Suppresses any key other than a digit, backspace or comma. Text that is pasted in is not
        ' filtered, so bttnCalcRMS_Click checks IsNumeric again.
        e.Handled = Not (IsNumeric(e.KeyChar)) And (e.KeyChar <> ChrW(8)) And Not (e.KeyChar = ",")
    End Sub

    Private Sub txtMC1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMC1.KeyPress
        e.Handled = Not (IsNumeric(e.KeyChar)) And (e.KeyChar <> ChrW(8)) And Not (e.KeyChar = ".")
    End Sub
    Private Sub txtMC2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMC2.KeyPress
        e.Handled = Not (IsNumeric(e.KeyChar)) And (e.KeyChar <> ChrW(8)) And Not (e.KeyChar = ".")
    End Sub
    Private Sub txtMC1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMC1.LostFocus
        ' An out-of-range entry is clamped, so 1.5 becomes "1.000". Focus returns to the box, and
        ' the text is always rewritten to three decimals.
        Dim nTemp As Single = modCYRIREX.rVal(txtMC1.Text)
        Const cMsg As String = "Value out of range.  Enter a number between 0 and 1."
        Const cTitle As String = "Invalid Entry"
        If nTemp < 0.0F Or nTemp > 1.0F Then
            MsgBox(cMsg, MsgBoxStyle.Information, cTitle)
            nTemp = Math.Min(Math.Max(nTemp, 0.0F), 1.0F)
            txtMC1.Focus()
        End If
        txtMC1.Text = nTemp.ToString("#0.000")
    End Sub
    Private Sub txtMC2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMC2.LostFocus
        Dim nTemp As Single = modCYRIREX.rVal(txtMC2.Text)
        Const cMsg As String = "Value out of range.  Enter a number between 0 and 1."
        Const cTitle As String = "Invalid Entry"
        If (nTemp < 0.0F) Or (nTemp > 1.0F) Then
            MsgBox(cMsg, MsgBoxStyle.Information, cTitle)
            nTemp = Math.Min(Math.Max(nTemp, 0.0F), 1.0F)
            txtMC2.Focus()
        End If
        txtMC2.Text = nTemp.ToString("#0.000")
    End Sub

    Private Sub cmboSampleRate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboSampleRate.SelectedIndexChanged
        radioResampleSize.Text = "Smaller file (" & modCYRIREX.FileSizeToString(ResampleLength(0)) & ")"
        radioResampleSmooth.Text = "Smoother transition (" & modCYRIREX.FileSizeToString(ResampleLength(1)) & ")"
    End Sub

    Public Event ScaleRMS(ByRef NewValue As Integer)

    ''' <summary>
    ''' Starts at 0, so with no ScaleRMS handler the label shows 0.
    ''' </summary>
    Private Sub SetMaxRMS()
        Dim NewValue As Integer = 0
        RaiseEvent ScaleRMS(NewValue)
        lblMinRMS.Text = "Maximum value without clipping: " & NewValue.ToString("#,#0")
    End Sub

    ''' <summary>
    ''' Estimates the resampled size. SampleMode 0 gives the smaller file and 1 gives the smoother
    ''' transition. The result is 0 when the bandwidth text parses to 0 or less.
    ''' </summary>
    Private Function ResampleLength(ByVal SampleMode As Integer) As Integer
        Dim NewRate As Single
        If cmboSampleRate.SelectedIndex = 0 Then
            NewRate = 1.625
        ElseIf cmboSampleRate.SelectedIndex = 1 Then
            NewRate = 6.25
        Else
            NewRate = 12.5
        End If

        Dim Rate As Single = Val(txtBandwidth.Text.Replace(",", ""))
        Dim LastSampleIndex As Double
        ResampleLength = 0
        If Rate > 0.0 Then
            Dim Residual As Single
            Dim SPW As Double
            Dim i As Integer = 0

            ' Samples per wave at the new rate. For example, WaveSize 1001 going from 12.5 to 6.25
            ' gives 500.5.
            SPW = WaveSize * (NewRate / Rate)

            ' Residual is the distance from SPW*i to the nearest integer. Mode 0 stops after i =
            ' 1. Mode 1 keeps adding whole waves until the end lands within 0.1 of a sample. With
            ' 500.5, i = 1 gives 0.5 and i = 2 gives 1001 with residual 0.
            Do
                i = i + 1
                LastSampleIndex = SPW * i
                Residual = 0.5 - Math.Abs(Int(LastSampleIndex) + 0.5 - LastSampleIndex)
            Loop Until Residual < 0.1 Or SampleMode = 0

            ' The rounded count is multiplied by 4 for display. At 6.25 and 12.5 it first goes
            ' through MakeMultipleOf with 2 or 4. So 500.5 in mode 0 rounds to 501 and is passed
            ' as MakeMultipleOf(2, 501).
            If NewRate < 2.0 Then
                ResampleLength = 4 * Int(LastSampleIndex + 0.5)
            ElseIf NewRate < 10.0 Then
                ResampleLength = 4 * modCYRIREX.MakeMultipleOf(2, Int(LastSampleIndex + 0.5))
            Else
                ResampleLength = 4 * modCYRIREX.MakeMultipleOf(4, Int(LastSampleIndex + 0.5))
            End If
        End If
    End Function

End Class
