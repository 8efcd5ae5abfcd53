''' <summary>Import of ASCII I/Q files (.txt, .csv) through the import dialog.</summary>
Public Class AsciiImportTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test has its own folder and its own main
    ''' form started on that folder.
    ''' </summary>
    Private ReadOnly Local As String = NewFolder()
    Private ReadOnly Main As frmPatternManager = Start(Local)

    ''' <summary>
    ''' Writes the content as a file in the test folder, clicks Import with that file chosen ahead
    ''' of the caller's answers, and returns the file's full path.
    ''' </summary>
    Private Function Import(ByVal Name As String, ByVal Content As String, ParamArray Answers() As Action(Of Form)) As String
        Dim FileName As String = Path.Combine(Local, Name)
        File.WriteAllText(FileName, Content)
        Answering(AddressOf Main.bttnImport.PerformClick, {Choose(FileName)}.Concat(Answers).ToArray())
        Return FileName
    End Function

    ''' <summary>
    ''' Gives Count I/Q pairs on a circle, cos(n/3) and sin(n/3) rounded to four places, each put
    ''' through Format; for n = 0 and "{0},{1}" plus a line feed this gives "1,0" and a line feed.
    ''' </summary>
    Private Shared Function Pairs(ByVal Count As Integer, ByVal Format As String) As String
        Return String.Concat(Enumerable.Range(0, Count).Select(Function(n) String.Format(Format, Math.Round(Math.Cos(n / 3), 4), Math.Round(Math.Sin(n / 3), 4))))
    End Function

    <Fact>
    Public Sub CommaPairsAfterHeaderLinesAreResampledSavedAndListed()
        Dim Saved As String = Path.Combine(Local, "Saved.vsg")
        Dim Preview As String = ""
        ' Two text lines come before the twenty pairs, and the dialog must skip them.
        Import("pairs.csv", "Exported samples" & vbLf & "I,Q" & vbLf & Pairs(20, "{0},{1}" & vbLf),
               Fill(Of frmAaciiImport)(Sub(f)
                                           Preview = f.txtSkipLines.Text & " " & f.LabelPreview.Text
                                           f.cmboSampleRate.SelectedIndex = 1
                                           ' The import rate is still empty here, so this first OK
                                           ' brings up the rate message instead of importing.
                                           f.bttnOk.PerformClick()
                                           f.txtImportSampeRate.Text = "6.25"
                                           f.bttnOk.PerformClick()
                                       End Sub), Ok, Choose(Saved))
        ' The 2 is the skip count the dialog found for the two header lines.
        Assert.Equal("2 Import Preview:  20 I/Q values found.", Preview)
        Assert.Contains("You must enter a valid value for the import file sample rate.", Seen(2))
        Assert.Equal("Resampled from : pairs", HeaderText(Saved, 40, 84))
        ' The file's rate of 6.25 MHz equals output rate index 1, so the 20 pairs stay 20 samples
        ' of 4 bytes each: 80.
        AssertSaved(Main, Saved, 6250000, 80)
        Main.Close()
    End Sub

    <Fact>
    Public Sub SemicolonPairsOneLineRecordsAndOneValueALineArePreviewed()
        Dim Found As New List(Of String)
        ' Look records each preview together with the largest value found.
        Dim Look As Action(Of frmAaciiImport) = Sub(f) Found.Add(f.LabelPreview.Text & " " & f.Max.ToString())
        ' Beside semicolons, a comma groups digits.
        Import("semicolons.txt", "1,234;-5" & vbLf & Pairs(11, "{0};{1}" & vbLf),
               Fill(Of frmAaciiImport)(Sub(f)
                                           f.radioIQSemicolon.Checked = True
                                           Look(f)
                                           f.bttnCancel.PerformClick()
                                       End Sub))
        ' The 30 pairs form one comma-separated line between a header line and a footer line.
        Import("oneline.txt", "Header" & vbLf & Pairs(30, "{0},{1},").TrimEnd(","c) & vbLf & "Footer",
               Fill(Of frmAaciiImport)(Sub(f)
                                           f.radioRecordComma.Checked = True
                                           Look(f)
                                           ' Three values a record split the 60 numbers into 20
                                           ' records, as the third preview shows.
                                           f.txtValuesperRecord.Text = "3"
                                           Look(f)
                                           f.bttnCancel.PerformClick()
                                       End Sub))
        Import("onebyone.txt", "I then Q" & vbLf & Pairs(15, "{0}" & vbLf & "{1}" & vbLf),
               Fill(Of frmAaciiImport)(Sub(f)
                                           f.radioIQLF.Checked = True
                                           f.radioRecordLF.Checked = True
                                           Look(f)
                                           f.bttnCancel.PerformClick()
                                       End Sub))
        Assert.Equal({"Import Preview:  12 I/Q values found. 1234", "Import Preview:  30 I/Q values found. 1", "Import Preview:  20 I/Q values found. 1",
                      "Import Preview:  15 I/Q values found. 1"}, Found)
        ' Every dialog was cancelled, so no pattern was saved.
        Assert.Empty(Directory.GetFiles(Local, "*.vsg"))
        Main.Close()
    End Sub

    <Fact>
    Public Sub UnderTenPairsFindNothingAndSaveNothing()
        Dim Preview As String = ""
        ' Nine pairs are too few for the preview to take as I/Q data.
        Import("few.txt", Pairs(9, "{0},{1}" & vbLf),
               Fill(Of frmAaciiImport)(Sub(f)
                                           Preview = f.LabelPreview.Text
                                           f.txtImportSampeRate.Text = "6.25"
                                           f.cmboSampleRate.SelectedIndex = 1
                                           f.bttnOk.PerformClick()
                                       End Sub))
        Assert.Equal("Import Preview:  No I/Q values found.", Preview)
        ' Even with both rates set, OK saves no file when no values were found.
        Assert.Empty(Directory.GetFiles(Local, "*.vsg"))
        Main.Close()
    End Sub
End Class
