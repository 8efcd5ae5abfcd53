''' <summary>The header editor (Edit) on a selected local pattern.</summary>
Public Class HeaderEditTests
    Private ReadOnly Local As String = NewFolder()
    Private ReadOnly Alpha As String = Path.Combine(Local, "Alpha.vsg")
    Private ReadOnly Main As frmPatternManager

    ''' <summary>
    ''' Each test starts on a single 1001-sample pattern, Alpha, already selected in the local list.
    ''' </summary>
    Public Sub New()
        WriteVsg(Alpha, "AlphaPat", "First pattern", 1001)
        Main = Start(Local)
        SelectRows(Main.lvLocal, "Alpha")
    End Sub

    ''' <summary>
    ''' Clicks Edit on the selected pattern and passes the answers to the dialogs it opens.
    ''' </summary>
    Private Sub Edit(ParamArray Answers() As Action(Of Form))
        Answering(AddressOf Main.bttnEditHeader.PerformClick, Answers)
    End Sub

    <Fact>
    Public Sub OkWritesTheEditedFieldsAndCancelLeavesTheFile()
        Dim Before() As Byte = File.ReadAllBytes(Alpha)
        Dim Shown As String = ""
        ' Records the fields as the editor shows them, then changes the name, the description and
        ' the first marker.
        Dim Change As Action(Of frmHeaderEdit) =
            Sub(f)
                Shown = String.Join("|", f.txtName.Text, f.txtDescription.Text, f.txtType.Text, f.txtRMSValue.Text, f.txtBandwidth.Text, f.txtMC1.Text, f.txtMC2.Text)
                f.txtName.Text = "Renamed"
                f.txtDescription.Text = "Edited description"
                f.txtMC1.Text = "0.750"
            End Sub
        Edit(Fill(Of frmHeaderEdit)(Sub(f)
                                        Change(f)
                                        f.bttnCancel.PerformClick()
                                    End Sub))
        ' Cancel leaves the file byte for byte as it was.
        Assert.Equal("AlphaPat|First pattern|ANRSIG V1.00|6,000|6.250 MHz|0.000|0.000", Shown)
        Assert.Equal(Before, File.ReadAllBytes(Alpha))

        Edit(Fill(Of frmHeaderEdit)(Sub(f)
                                        Change(f)
                                        f.bttnOk.PerformClick()
                                    End Sub))
        ' The name is read from offset 16, the description from 40 and the first marker as a
        ' 32-bit float at 144; the samples after the 272-byte header must not change.
        Assert.Equal("Renamed", HeaderText(Alpha, 16, 24))
        Assert.Equal("Edited description", HeaderText(Alpha, 40, 84))
        Assert.Equal(0.75F, BitConverter.ToSingle(File.ReadAllBytes(Alpha), 144))
        Assert.Equal(Before.Skip(272), File.ReadAllBytes(Alpha).Skip(272))
        ' The list row is rebuilt from the edited header.
        Assert.Equal("Alpha|4 KB|Edited description|6.250 MHz|6,000|12/15/2026|ANRSIG V1.00|Renamed", Rows(Main.lvLocal).Single())
        Main.Close()
    End Sub

    ''' <summary>
    ''' The saved I and Q, away from the ends, follow WriteVsg's sine waves at the new rate: what
    ''' a least-squares fit of each wave leaves is under 1 % of it. Shift is how many output samples
    ''' late the copy starts, when the whole offset it reads from was rounded up.
    ''' </summary>
    Private Shared Sub AssertFollowsTheSignal(ByVal Saved As String, ByVal Ratio As Double, Optional ByVal Shift As Double = 0)
        Dim Bytes() As Byte = File.ReadAllBytes(Saved)
        Dim Count As Integer = (Bytes.Length - 272) \ 4
        ' Only the middle 80 % of the samples is checked, so effects at the edges of the
        ' resampling don't count; for 260 samples this is 26 through 233.
        Dim Middle = Enumerable.Range(Count \ 10, Count * 8 \ 10)
        Dim Fits = Sub(Offset As Integer, Wave As Func(Of Double, Double))
                       Dim Got() As Double = Middle.Select(Function(m) CDbl(BitConverter.ToInt16(Bytes, 272 + 4 * m + Offset))).ToArray()
                       Dim Ideal() As Double = Middle.Select(Function(m) Wave((m + Shift) / Ratio)).ToArray()
                       ' Gain is the least-squares scale of the ideal wave onto what was read: the
                       ' sum of g·i over the sum of i².
                       Dim Gain As Double = Got.Zip(Ideal, Function(g, i) g * i).Sum() / Ideal.Sum(Function(i) i * i)
                       ' Left is the energy the scaled wave does not explain, relative to the
                       ' scaled wave's own energy; its root must stay under 1 %.
                       Dim Left As Double = Got.Zip(Ideal, Function(g, i) (g - Gain * i) ^ 2).Sum() / Ideal.Sum(Function(i) (Gain * i) ^ 2)
                       Assert.InRange(Math.Sqrt(Left), 0, 0.01)
                   End Sub
        Fits(0, Function(t) Math.Cos(t / 7))
        Fits(2, Function(t) Math.Sin(t / 5))
    End Sub

    ''' <summary>Resamples the selected pattern to the rate at RateIndex, saves it as Saved, and returns the chosen option's label.</summary>
    Private Function Resample(ByVal RateIndex As Integer, ByVal Smooth As Boolean, ByVal Saved As String) As String
        Dim Label As String = ""
        Edit(Fill(Of frmHeaderEdit)(Sub(f)
                                        ' Size or smooth mode picks the radio button whose label
                                        ' is returned.
                                        Dim Mode As RadioButton = If(Smooth, f.radioResampleSmooth, f.radioResampleSize)
                                        f.cmboSampleRate.SelectedIndex = RateIndex
                                        Mode.Checked = True
                                        Label = Mode.Text
                                        ' Resample asks for a file to save to, which Choose(Saved)
                                        ' answers; Cancel then closes the editor.
                                        f.bttnResample.PerformClick()
                                        f.bttnCancel.PerformClick()
                                    End Sub), Choose(Saved))
        Return Label
    End Function

    <Fact>
    Public Sub SmallerFileResamplesToTheSizeItsLabelAnnounces()
        Dim Saved As String = Path.Combine(Local, "Smaller.vsg")
        ' Rate index 0 is 1.625 MHz, as AssertSaved checks.
        Dim Label As String = Resample(0, False, Saved)
        ' 1001 samples at 6.25 MHz make 260.26 at 1.625 MHz: 260 samples of 4 bytes in one pass.
        Assert.Equal("Smaller file (1.0 KB)", Label)
        AssertSaved(Main, Saved, 1625000, 1040)
        AssertFollowsTheSignal(Saved, 0.26)

        ' 252 samples halved: the copy starts at 32 for 0.5 x 63, and must then read consecutive samples.
        Dim ShortFile As String = Path.Combine(Local, "Short.vsg")
        WriteVsg(ShortFile, "ShortPat", "Short pattern", 252, 12500000)
        ' F5 reloads the list so that the new Short file can be selected.
        Raise(Main.lvLocal, "OnKeyDown", New KeyEventArgs(Keys.F5))
        SelectRows(Main.lvLocal, "Short")
        Saved = Path.Combine(Local, "Half.vsg")
        Resample(1, False, Saved)
        ' 252 samples at 12.5 MHz give 126 at 6.25 MHz: 504 bytes.
        AssertSaved(Main, Saved, 6250000, 504)
        AssertFollowsTheSignal(Saved, 0.5, 0.5)
        Main.Close()
    End Sub

    <Fact>
    Public Sub SmootherTransitionResamplesUpToTheChosenRate()
        Dim Saved As String = Path.Combine(Local, "Faster.vsg")
        ' Index 2 is 12.5 MHz, twice Alpha's 6.25 MHz; 8016 bytes are 2004 samples.
        Resample(2, True, Saved)
        AssertSaved(Main, Saved, 12500000, 8016)
        AssertFollowsTheSignal(Saved, 2)
        Main.Close()
    End Sub

    <Fact>
    Public Sub CalculateRescalesToTheTypedRms()
        Dim Shown As String = ""
        Edit(Fill(Of frmHeaderEdit)(Sub(f)
                                        ' A word in the RMS box is refused with a message, which
                                        ' Ok answers.
                                        f.txtNewRMS.Text = "many"
                                        f.bttnCalcRMS.PerformClick()
                                        f.bttnCancel.PerformClick()
                                    End Sub), Ok)
        Assert.Contains("Invalid entry for minimum RMS value.", Seen(1))
        Edit(Fill(Of frmHeaderEdit)(Sub(f)
                                        ' The typed value carries a grouping comma.
                                        f.txtNewRMS.Text = "24,000"
                                        f.bttnCalcRMS.PerformClick()
                                        Shown = f.txtRMSValue.Text
                                        f.bttnOk.PerformClick()
                                    End Sub))
        Dim Bytes() As Byte = File.ReadAllBytes(Alpha)
        Dim Squares As Double = Enumerable.Range(0, 2002).Sum(Function(n) CDbl(BitConverter.ToInt16(Bytes, 272 + 2 * n)) ^ 2)
        Dim Rms As Integer = CInt(Math.Sqrt(Squares / 2002))
        ' The rescaled RMS may fall up to 5 % short of 24,000 but may not exceed it.
        Assert.InRange(Rms, 22800, 24000)
        Assert.Equal(Rms.ToString("#,0"), Shown)
        ' The RMS stored in the header at 128 agrees within 1.
        Assert.Equal(Rms, HeaderInt(Alpha, 128), 1)
        Main.Close()
    End Sub
End Class
