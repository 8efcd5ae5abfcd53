' Shows a dialog that parses an ASCII file of I/Q sample pairs under user-chosen separators,
' previews the parsed numbers, and collects the input and output sample rates. Initialize must run
' first: it reads the file, guesses how many leading header lines to skip, sets Inited and draws
' the first preview. After that, every option handler calls DrawPreview, which rereads the file
' and refills the public Eyes, Qs, Counter and Max. It then renders the values onto MyBitmap,
' which the panel's Paint handler redraws. The OK button checks the rates and sets DialogResult,
' leaving the parsed arrays and rates on the form for the caller to read.
Option Explicit On
Option Strict On

Imports System.IO

Public Class frmAaciiImport
    ''' <summary>
    ''' Stays False until Initialize finishes, so DrawPreview ignores the events raised while
    ''' Initialize sets up the controls.
    ''' </summary>
    Dim Inited As Boolean = False
    Dim IQSep As String = ","
    Dim RecordSep As String = ControlChars.Lf
    ''' <summary>
    ''' SkipLines mirrors the checkbox, and SkippedLines holds the number of header lines to skip,
    ''' which is never negative. Both are written only by the skip checkbox and textbox handlers.
    ''' </summary>
    Dim SkipLines As Boolean = False
    Dim SkippedLines As Integer = 0
    Dim ValuesperRecord As Integer = 2
    ''' <summary>
    ''' Off-screen copy of the preview, rebuilt by each DrawPreview and reused by the Paint handler.
    ''' </summary>
    Dim MyBitmap As Bitmap
    Dim MyFilename As String = ""
    ''' <summary>
    ''' Eyes and Qs are index-aligned, so Eyes(N) and Qs(N) form one pair. After a preview with more
    ''' than nine pairs, both hold exactly Counter elements. Otherwise both hold one element and
    ''' Counter is 0.
    ''' </summary>
    Public Eyes() As Single
    Public Qs() As Single
    Public Counter As Integer = 0
    Public Max As Double = 1 'Holds the maximum value found in the import file for scaling the preview.
    Public SampleRate As Single = 0 'The sample rate of the file to be imported in megahertz (MHz).
    Public OutputRate As Single = 0 'The desired sample rate at which the imported file will be saved.
    Public SampleMode As Integer = 1 '0 = Smallest file size.
    ' 1 = Smoothest transition.

    Public Sub Initialize(ByVal Filename As String)
        MyFilename = Filename
        radioResampleSmooth.Checked = (SampleMode = 1)
        radioResampleSize.Checked = (SampleMode = 0)

        Me.Text = "ASCII Pattern File Import - " & System.IO.Path.GetFileName(MyFilename)
        ' Header detection counts lines until the first one whose trimmed text starts with a
        ' digit. Two title lines followed by "0.5,0.3" give FirstLine = 2. A line starting with
        ' "-" or "." is also counted, and a file with no such line counts every line.
        Dim Lines() As String = System.IO.File.ReadAllLines(MyFilename)
        Dim FirstLine As Integer = 0
        For I As Integer = 0 To Lines.Length - 1
            If Lines(I).Trim.Length > 0 AndAlso IsNumeric(Lines(I).Trim.Substring(0, 1)) Then Exit For
            FirstLine += 1
        Next I
        Me.chkSkipTop.Checked = FirstLine > 0
        ' Setting the text raises TextChanged, which stores FirstLine into SkippedLines. The
        ' CheckedChanged raised just above saw an empty box and stored 0.
        If Me.chkSkipTop.Checked Then Me.txtSkipLines.Text = FirstLine.ToString
        Inited = True
        DrawPreview()


    End Sub

    Private Sub pnlPreview_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlPreview.Paint
        ' Repaints from the cached bitmap so the preview comes back after the panel is covered and
        ' exposed, without parsing the file again.
        e.Graphics.DrawImage(MyBitmap, 0, 0)
    End Sub

    Private Sub DrawPreview()
        ' Initialize changes checkbox and textbox state before Inited is set. The handlers that
        ' fire then update the fields but draw nothing, so the preview is built once, at the end of
        ' Initialize.
        If Not Inited Then Exit Sub
        If Not System.IO.File.Exists(MyFilename) Then Exit Sub

        ' The old bitmap is disposed before it is replaced, so each redraw releases the previous
        ' GDI image.
        If MyBitmap IsNot Nothing Then MyBitmap.Dispose()
        MyBitmap = New Bitmap(Me.pnlPreview.Width, Me.pnlPreview.Height)
        Dim g As Graphics = Graphics.FromImage(MyBitmap)
        g.FillRectangle(Brushes.White, 0, 0, MyBitmap.Width, MyBitmap.Height)

        Dim MyFont As New Font("Arial", 8)
        Dim FontY As Integer
        Dim TextBrush As New SolidBrush(Color.Black)

        Dim SizeOfX As Drawing.SizeF = g.MeasureString("|", MyFont)
        ' Row height for every text line is the measured font height plus one pixel. The header
        ' band and row stepping below both use it.
        FontY = CInt(SizeOfX.Height + 1)

        Dim VertPos As Integer = 4
        Dim FmtString As String = "#,##0.0000"

        g.FillRectangle(Brushes.AntiqueWhite, (2 * MyBitmap.Width) \ 3, 0, MyBitmap.Width \ 3, MyBitmap.Height)
        g.DrawLine(Pens.Black, MyBitmap.Width \ 3, 0, MyBitmap.Width \ 3, MyBitmap.Height)
        g.DrawLine(Pens.Black, 2 * MyBitmap.Width \ 3, 0, 2 * MyBitmap.Width \ 3, MyBitmap.Height)
        If SkipLines Then
            ' The band shaded here is where the skipped header lines are printed below.
            g.FillRectangle(Brushes.AntiqueWhite, 0, 0, MyBitmap.Width, FontY * SkippedLines + VertPos)
            g.DrawLine(Pens.Black, 0, FontY * SkippedLines + VertPos, MyBitmap.Width, FontY * SkippedLines + VertPos)
        End If

        ' Both separators are read from the radio buttons on every redraw. Comma is used when no
        ' button in a group is checked.
        Dim LineSep, IQSep As String

        IQSep = ","
        If radioIQComma.Checked Then IQSep = ","
        If radioIQCRLF.Checked Then IQSep = ControlChars.CrLf
        If radioIQDot.Checked Then IQSep = "."
        If radioIQLF.Checked Then IQSep = ControlChars.Lf
        If radioIQSemicolon.Checked Then IQSep = ";"

        LineSep = ","
        If radioRecordComma.Checked Then LineSep = ","
        If radioRecordCRLF.Checked Then LineSep = ControlChars.CrLf
        If radioRecordDot.Checked Then LineSep = "."
        If radioRecordLF.Checked Then LineSep = ControlChars.Lf
        If radioRecordSemicolon.Checked Then LineSep = ";"
        Dim OneLine As String = System.IO.File.ReadAllText(MyFilename)
        ' When neither separator is a comma, commas are treated as digit grouping and removed.
        ' With semicolon for I/Q and LF for records, "1,234.5;2" becomes "1234.5;2". Only the text
        ' split by the record separator below uses this stripped copy.
        If IQSep <> "," And LineSep <> "," Then OneLine = OneLine.Replace(",", "")
        Counter = 0
        Max = 0

        ' A values-per-record count only matters when I/Q and record separators are the same,
        ' because records must then be grouped by count.
        Me.txtValuesperRecord.Enabled = IQSep = LineSep
        Me.lblVpR.Enabled = Me.txtValuesperRecord.Enabled

        ' With one separator for everything, the file is a flat list of values, and each group of
        ' ValsperRecord values makes one record. Only the first two values of a group are used.
        ' With 6 per record, values 0 and 1 become the first pair and values 6 and 7 the second.
        If IQSep = LineSep Then
            Dim ValsperRecord As Integer = CInt(Val(Me.txtValuesperRecord.Text))
            ' Empty or zero text falls back to 2, which also keeps the division below from
            ' dividing by zero.
            If ValsperRecord = 0 Then ValsperRecord = 2
            Me.txtValuesperRecord.Enabled = True
            Dim Lines() As String = System.IO.File.ReadAllLines(MyFilename)
            If Lines.Length > 0 Then
                If SkipLines Then
                    ' For a separator that is not a line break, the data must sit on the single
                    ' line right after the header. Math.Min keeps the index inside the file when
                    ' the skip count exceeds the line count.
                    OneLine = Lines(Math.Min(SkippedLines, Lines.Length - 1))
                Else
                    OneLine = Lines(0)

                End If
                ' EndsWith(Lf) matches both LF and CRLF, because ReadAllLines has already split on
                ' either line ending.
                If IQSep.EndsWith(ControlChars.Lf) Then
                    ' Line breaks part every value, so the values are the lines after the skipped ones.
                    Lines = Lines.Skip(If(SkipLines, SkippedLines, 0)).ToArray()
                Else
                    Lines = OneLine.Split(CChar(IQSep))
                End If

            End If
            ' Sizing uses floating division rounded by CInt, which rounds halves to even. With 2
            ' values per record, 7 fields give 3.5 - 1 = 2.5, which rounds to 2, so there are 3
            ' slots. 9 fields give 4.5 - 1 = 3.5, which rounds to 4, so there are 5 slots. Spare
            ' slots are trimmed once the values are read.
            ReDim Eyes(CInt(Lines.Length / ValsperRecord - 1))
            ReDim Qs(CInt(Lines.Length / ValsperRecord - 1))
            ' Nothing is parsed unless there is more than one record's worth of values.
            If Lines.Length > ValsperRecord Then
                For N As Integer = 0 To Eyes.Length - 1
                    ' Keeps a partial final record from reading past the end of the array.
                    If (N * ValsperRecord + 1) < Lines.Length Then
                        ' A group whose first or second value is not numeric is dropped, so
                        ' Counter can fall behind N and the arrays can keep unused slots at the
                        ' end.
                        If IsNumeric(Lines(N * ValsperRecord)) And IsNumeric(Lines(N * ValsperRecord + 1)) Then
                            Eyes(Counter) = CSng(Val(Lines(N * ValsperRecord)))
                            Qs(Counter) = CSng(Val(Lines(N * ValsperRecord + 1)))
                            Max = Math.Max(Math.Abs(Eyes(Counter)), Max)
                            Max = Math.Max(Math.Abs(Qs(Counter)), Max)
                            Counter += 1
                        End If
                    End If
                Next

            End If

        Else
            ' CRLF is folded to LF so that a single-character Split works, since CChar of CRLF
            ' would keep only the carriage return.
            If LineSep = ControlChars.CrLf Then
                OneLine = OneLine.Replace(ControlChars.CrLf, ControlChars.Lf)
                LineSep = ControlChars.Lf
            End If
            Dim Lines() As String = OneLine.Split(CChar(LineSep))
            If Lines.Length > SkippedLines Then
                ' Sized to one slot per line after the header, which is enough room because each
                ' line yields at most one pair.
                ReDim Eyes(Lines.Length - SkippedLines - 1)
                ReDim Qs(Lines.Length - SkippedLines - 1)
                ' A line with fewer than two fields, such as a trailing blank line, is skipped.
                ' Fields after the second are ignored.
                For N As Integer = Math.Min(SkippedLines, Lines.Length) To Lines.Length - 1
                    Dim Values() As String = Lines(N).Split(CChar(IQSep))
                    If Values.Length > 1 Then
                        Eyes(Counter) = CSng(Val(Values(0)))
                        Qs(Counter) = CSng(Val(Values(1)))
                        Max = Math.Max(Math.Abs(Eyes(Counter)), Max)
                        Max = Math.Max(Math.Abs(Qs(Counter)), Max)
                        Counter += 1
                    End If
                Next
            End If

        End If

        ' Once any magnitude passes 999, decimals are dropped so the numbers fit their columns.
        If Max > 999 Then
            FmtString = "#,##0"
        End If

        ' Keeps Max nonzero, so an empty or all-zero file reports 1.
        If Max = 0 Then Max = 1


        ' Ten pairs is the least the code accepts as a good parse. With fewer, the arrays are
        ' reset and the raw file is shown instead of values.
        If Counter > 9 Then
            ' Trims the spare slots left by the sizing and by skipped groups, so Eyes.Length
            ' equals Counter.
            ReDim Preserve Eyes(Counter - 1)
            ReDim Preserve Qs(Counter - 1)
            Me.LabelPreview.Text = "Import Preview:  " & Counter.ToString & " I/Q values found."

            VertPos = 4
            If SkipLines Then
                Dim Lines() As String = System.IO.File.ReadAllLines(MyFilename)
                ' Prints the skipped header lines inside the shaded band drawn earlier. The count
                ' is capped at one less than the file's line count.
                For N As Integer = 1 To Math.Min(SkippedLines, Lines.Length - 1)
                    g.DrawString(Lines(N - 1), MyFont, TextBrush, 8, VertPos)
                    VertPos += FontY
                    If VertPos > MyBitmap.Height Then Exit For
                Next

            End If

            ' All pairs are parsed, but rows stop once they run past the bottom of the bitmap, so
            ' only the visible part is drawn.
            For N As Integer = 0 To Counter - 1
                OneLine = Eyes(N).ToString(FmtString)
                SizeOfX = g.MeasureString(OneLine, MyFont)
                Dim LineWidth As Integer = CInt(SizeOfX.Width)
                g.DrawString(OneLine, MyFont, TextBrush, Math.Max(8, (MyBitmap.Width \ 3) - LineWidth), VertPos)
                OneLine = Qs(N).ToString(FmtString)
                SizeOfX = g.MeasureString(OneLine, MyFont)
                LineWidth = CInt(SizeOfX.Width)
                ' Right-aligns each Q value against the second divider, but never starts before 8
                ' pixels into the middle column.
                g.DrawString(OneLine, MyFont, TextBrush, Math.Max(MyBitmap.Width \ 3 + 8, 2 * MyBitmap.Width \ 3 - LineWidth), VertPos)

                VertPos += FontY
                If VertPos > MyBitmap.Height Then Exit For
            Next

        Else
            Counter = 0
            ReDim Eyes(0)
            ReDim Qs(0)
            Me.LabelPreview.Text = "Import Preview:  No I/Q values found."
            g.FillRectangle(Brushes.AntiqueWhite, 0, 0, MyBitmap.Width, MyBitmap.Height)
            Dim Lines() As String = System.IO.File.ReadAllLines(MyFilename)
            For N As Integer = 0 To Lines.Length - 1
                ' Lines are cut to 100 characters so that long single-line files stay readable.
                g.DrawString(Lines(N).Substring(0, Math.Min(100, Lines(N).Length)), MyFont, TextBrush, 8, VertPos)
                VertPos += FontY
                If VertPos > MyBitmap.Height Then Exit For
            Next
        End If

        ' Copies the new bitmap straight onto the panel. The Paint handler redraws the same bitmap
        ' later when the panel is exposed.
        Using OnScreen As Graphics = Me.pnlPreview.CreateGraphics()
            OnScreen.DrawImage(MyBitmap, 0, 0)
        End Using

        MyFont.Dispose()
        TextBrush.Dispose()
        g.Dispose()


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim OneLine As String
        Dim Lines() As String
        ' Writes sample input files built from an existing two-line-header file. The headers are
        ' kept and each data line from index 2 on is rewritten for each layout.
        Dim CopyLines() As String = System.IO.File.ReadAllLines("C:\Product Development\PatManager\PAT\WithHeader.txt")


        Lines = CType(CopyLines.Clone, String())
        For N As Integer = 2 To Lines.Length - 1
            ' Each data line is repeated three times, so the file holds six values per record.
            Lines(N) = Lines(N) & "," & Lines(N) & "," & Lines(N)
        Next
        System.IO.File.WriteAllLines("C:\Product Development\PatManager\PAT\SixValues.txt", Lines)

        For N As Integer = 2 To Lines.Length - 1
            Lines(N) = CopyLines(N).Replace(",", ";")
        Next
        System.IO.File.WriteAllLines("C:\Product Development\PatManager\PAT\Semicolons.txt", Lines)

        For N As Integer = 2 To Lines.Length - 1
            ' The three replacements swap the roles of comma and dot, using semicolon as a
            ' temporary marker. "1.5,2.5" becomes "1;5,2;5", then "1;5.2;5", then "1,5.2,5".
            Lines(N) = CopyLines(N).Replace(".", ";")
            Lines(N) = Lines(N).Replace(",", ".")
            Lines(N) = Lines(N).Replace(";", ",")
        Next
        System.IO.File.WriteAllLines("C:\Product Development\PatManager\PAT\European.txt", Lines)


        Lines = Nothing
        CopyLines = Nothing

        OneLine = System.IO.File.ReadAllText("C:\Product Development\PatManager\PAT\pattern_1011.txt")
        ' Every value ends up on one comma-separated line, which suits the path that splits a
        ' single data line.
        OneLine = OneLine.Replace(ControlChars.Lf, ",")
        System.IO.File.WriteAllText("C:\Product Development\PatManager\PAT\OneLine.txt", OneLine)
        ' Surrounds the one-line data with three header lines and a trailing line, to test
        ' skipping the header lines.
        Lines = {"This will be the first line in the file to be ignored.", "This will be the second line in the file to be ignored.",
                 "This will be the third line in the file to be ignored.", OneLine, "This will be the last line in the file to be ignored."}
        System.IO.File.WriteAllLines("C:\Product Development\PatManager\PAT\OneLineWithHeader.txt", Lines)


        Lines = Nothing
        OneLine = ""
    End Sub

    Private Sub bttnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel


    End Sub

    Private Sub bttnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttnOk.Click
        ' The import rate must be non-empty, numeric and, below, greater than zero.
        Dim OK As Boolean = Me.txtImportSampeRate.Text.Length > 0
        If OK Then OK = IsNumeric(Me.txtImportSampeRate.Text)
        If OK Then SampleRate = CSng(Val(Me.txtImportSampeRate.Text))
        ' CShort(True) is -1 in Visual Basic, so negating it gives 1 for the smooth mode and 0 for
        ' the size mode.
        SampleMode = -CShort(radioResampleSmooth.Checked)
        OK = OK And SampleRate > 0
        If OK Then
            ' An output rate must also be chosen. The error message only shows once the import
            ' rate has passed its checks.
            If Me.cmboSampleRate.SelectedIndex = -1 Then
                MsgBox("You must select a value for the output sample rate.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Value Missing")
                OK = False
            End If
        Else
            MsgBox("You must enter a valid value for the import file sample rate.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Value Missing")
        End If
        If OK Then
            ' Val reads only the leading number of the combo text, so any trailing unit text is
            ' ignored.
            OutputRate = CSng(Val(Me.cmboSampleRate.Text))
            ' Setting DialogResult closes the dialog when it is shown modally, and this happens
            ' only when both checks pass.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub chkSkipTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipTop.CheckedChanged
        SkipLines = Me.chkSkipTop.Checked
        Me.txtSkipLines.Enabled = Me.chkSkipTop.Checked
        ' A skip count is kept only while the box is checked and holds a number. Otherwise it
        ' resets to 0.
        If IsNumeric(Me.txtSkipLines.Text) And SkipLines Then
            SkippedLines = CInt(Math.Max(Val(Me.txtSkipLines.Text), 0))
        Else
            SkippedLines = 0
        End If
        DrawPreview()
    End Sub

    Private Sub txtSkipLines_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSkipLines.KeyPress
        ' Accepts only digits and backspace. Pasted text can still get in, which is why
        ' TextChanged checks IsNumeric again.
        e.Handled = (Not IsNumeric(e.KeyChar)) And (e.KeyChar <> ControlChars.Back)
    End Sub

    Private Sub txtSkipLines_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSkipLines.TextChanged
        If IsNumeric(Me.txtSkipLines.Text) Then
            ' Negative counts are clamped to 0.
            SkippedLines = CInt(Math.Max(Val(Me.txtSkipLines.Text), 0))
        Else
            SkippedLines = 0
        End If
        DrawPreview()
    End Sub

    Private Sub txtValuesperRecord_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValuesperRecord.KeyPress
        e.Handled = (Not IsNumeric(e.KeyChar)) And (e.KeyChar <> ControlChars.Back)
    End Sub

    Private Sub txtValuesperRecord_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValuesperRecord.TextChanged
        If IsNumeric(Me.txtValuesperRecord.Text) Then
            ' Empty or non-numeric text falls back to 2 pairs of values per record.
            ValuesperRecord = CInt(Math.Max(Val(Me.txtValuesperRecord.Text), 0))
        Else
            ValuesperRecord = 2
        End If
        DrawPreview()

    End Sub

    ''' <summary>
    ''' Switching radio buttons raises CheckedChanged on both the button losing the check and the
    ''' one gaining it, so each switch redraws twice.
    ''' </summary>
    Private Sub radioIQComma_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioIQComma.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioIQCRLF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioIQCRLF.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioIQDot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioIQDot.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioIQLF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioIQLF.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioIQSemicolon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioIQSemicolon.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioRecordComma_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioRecordComma.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioRecordCRLF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioRecordCRLF.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioRecordDot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioRecordDot.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioRecordLF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioRecordLF.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub radioRecordSemicolon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioRecordSemicolon.CheckedChanged
        DrawPreview()
    End Sub

    Private Sub txtImportSampeRate_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtImportSampeRate.KeyPress
        ' Digits, backspace and a single decimal point are allowed.
        e.Handled = (Not IsNumeric(e.KeyChar)) And (e.KeyChar <> ControlChars.Back) _
            And (e.KeyChar <> ".")
        ' A second dot is rejected when the text already contains one.
        e.Handled = e.Handled Or ((e.KeyChar = ".") And Me.txtImportSampeRate.Text.Contains("."))
    End Sub

    Private Sub frmAaciiImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape cancels the dialog, just like the Cancel button.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub

End Class
