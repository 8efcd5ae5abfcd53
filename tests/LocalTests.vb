Imports System.Reflection

''' <summary>The jobs on the local pattern folder.</summary>
Public Class LocalTests
    Private ReadOnly Local As String = NewFolder()
    Private Main As frmPatternManager

    ''' <summary>
    ''' Writes a 1000-sample pattern for each name given, then starts the form on the folder.
    ''' </summary>
    Private Sub Open(ParamArray Patterns() As String)
        For Each Name As String In Patterns
            WriteVsg(Path.Combine(Local, Name & ".vsg"), Name & "Pat", Name & " pattern", 1000)
        Next
        Main = Start(Local)
    End Sub

    <Fact>
    Public Sub FolderListsTheChosenFolderAndIsKeptForTheNextStart()
        Dim Chosen As String = NewFolder()
        WriteVsg(Path.Combine(Chosen, "Other.vsg"), "OtherPat", "Elsewhere", 100)
        Open("Alpha")
        ' The folder dialog must open on the current folder; choosing another folder lists only
        ' that folder's patterns.
        Answering(AddressOf Main.bttnFolder.PerformClick,
                  Sub(f)
                      ' The dialog's form keeps the FolderBrowserDialog that shows it.
                      Dim Dialog = DirectCast(f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), FolderBrowserDialog)
                      Assert.Equal(Local, Dialog.SelectedPath)
                      Dialog.SelectedPath = Chosen
                      f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                  End Sub)
        Assert.Equal({"Other"}, Rows(Main.lvLocal).Select(Function(r) r.Split("|"c)(0)))
        Main.Close()
        ' Started without a folder, the form opens on the one chosen last.
        Main = Start()
        Assert.Equal("Local Patterns: " & Chosen, Main.lblLocal.Text)
        Assert.Single(Main.lvLocal.Items)
        Main.Close()
    End Sub

    <Fact>
    Public Sub SelectingAPatternDrawsItAndTheGraphControlsRedrawIt()
        WriteVsg(Path.Combine(Local, "Long.vsg"), "LongPat", "Long pattern", 10000)
        Open("Alpha")
        ' 10000 samples at 6.25 MHz span 10000 / 6.25 = 1600 µs, shown as 1.60 ms.
        SelectRows(Main.lvLocal, "Long")
        Assert.Equal("1.60 ms", Main.lblZoom.Text)
        Assert.Equal("0.00 µs - 1.60 ms", Main.lblRange.Text)
        ' With chkXY off the zoom label is blank; when it is turned on again the span comes back.
        Main.chkXY.Checked = False
        Assert.Equal("", Main.lblZoom.Text)
        Main.chkXY.Checked = True
        Assert.Equal("1.60 ms", Main.lblZoom.Text)

        ' Zoomed all the way in, a pixel a sample, then panned to the middle.
        Main.scrlZoom.Value = 0
        ' At zoom 0 the graph shows one sample per pixel, so its span in µs is the panel width
        ' divided by 6.25.
        Dim Span As Double = Main.pnlGraph.Width / 6.25
        Assert.Equal(Span.ToString("#,##0.00 µs"), Main.lblZoom.Text)
        Main.scrlSlide.Value = Main.scrlSlide.Maximum \ 2
        ' 9999 is the last sample index; for a 600-pixel panel, (600 − 9999) / 2 = −4699.5, which
        ' CInt rounds to the even −4700, so Left is 4700 / 6.25 = 752 µs.
        Dim Left As Double = -CInt((Main.pnlGraph.Width - 9999) / 2) / 6.25
        Assert.Equal(Left.ToString("#,##0.00 µs") & " - " & (Left + Span).ToString("#,##0.00 µs"), Main.lblRange.Text)

        ' A wheel turn of one notch away from the user, over the graph and then beside it.
        Dim Filter As IMessageFilter = DirectCast(GetType(frmPatternManager).GetField("_MyFilter", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Main), IMessageFilter)
        ' Each parameter holds two 16-bit words in 32 bits, not sign-extended, as 64-bit Windows passes them.
        Dim Words As Func(Of Integer, Integer, IntPtr) = Function(High, Low) New IntPtr(((CLng(High) And &HFFFF) << 16) Or (Low And &HFFFF))
        ' 0x20A is the mouse wheel message: the delta sits in the high word of wParam, and the
        ' screen point sits in lParam, with y high and x low.
        Dim Wheel As Func(Of Integer, Point, Message) = Function(Delta, p) Message.Create(Main.Handle, &H20A, Words(Delta, 0), Words(p.Y, p.X))
        Main.scrlZoom.Value = 50
        ' One notch away from the user over the graph zooms in one step, from 50 to 49.
        Filter.PreFilterMessage(Wheel(120, Main.pnlGraph.PointToScreen(New Point(100, 100))))
        Assert.Equal(49, Main.scrlZoom.Value)
        ' Over the list beside the graph, the wheel changes nothing.
        Filter.PreFilterMessage(Wheel(120, Main.lvLocal.PointToScreen(New Point(10, 10))))
        Assert.Equal(49, Main.scrlZoom.Value)
        ' A notch toward the user, over the graph on a screen left of and above the main one.
        Main.Location = New Point(-Main.Width, -Main.Height)
        Application.DoEvents()
        Filter.PreFilterMessage(Wheel(-120, Main.pnlGraph.PointToScreen(New Point(100, 100))))
        ' A notch toward the user zooms back out to 50.
        Assert.Equal(50, Main.scrlZoom.Value)
        Main.Close()
    End Sub

    <Fact>
    Public Sub ColumnClicksSortByKindBothWaysWithTheArrow()
        WriteVsg(Path.Combine(Local, "A.vsg"), "A", "zeta", 3000, PatDate:=1022025, Rms:=900)
        WriteVsg(Path.Combine(Local, "B.vsg"), "B", "Alpha", 300000, PatDate:=3042026, Rms:=12000)
        WriteVsg(Path.Combine(Local, "C.vsg"), "C", "beta", 1000, PatDate:=12152026, Rms:=6000)
        Main = Start(Local)
        ' Order clicks a column header and returns the file names in list order.
        Dim Order As Func(Of Integer, String) =
            Function(Column)
                Raise(Main.lvLocal, "OnColumnClick", New ColumnClickEventArgs(Column))
                Return String.Concat(Main.lvLocal.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            End Function
        ' A first click sorts Size ascending (C has 1000 samples, A 3000, B 300000) and marks the
        ' header with an up arrow.
        Assert.Equal("CAB", Order(1))
        Assert.Equal("↑ Size", Main.lvLocal.Columns(1).Text)
        ' A second click on the same column reverses the order.
        Assert.Equal("BAC", Order(1))
        Assert.Equal("↓ Size", Main.lvLocal.Columns(1).Text)
        ' A click on Date sorts in ascending order and leaves only that header with an arrow.
        Assert.Equal("ABC", Order(5))
        Assert.Equal({"Filename", "Size", "Description", "Bandwidth", "Amplitude", "↑ Date", "Type", "Pattern Name"},
                     Main.lvLocal.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
        ' BCA puts 12,000 before 6,000 before 900, which is the order of the amplitudes as shown
        ' text.
        Assert.Equal("BCA", Order(4))
        ' Descriptions sort without regard to case: Alpha, beta, zeta.
        Assert.Equal("BCA", Order(2))
        Main.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesPatternsAfterTheQuestionAndCancelKeepsThem()
        Open("Alpha", "Beta", "Gamma")
        SelectRows(Main.lvLocal, "Alpha")
        ' When one file is selected, the question names it with its path.
        Answering(AddressOf Main.bttnDelete.PerformClick, Ok)
        Assert.Contains("Delete file: " & Local & "\Alpha.vsg", Seen.Single())
        SelectRows(Main.lvLocal, "Beta", "Gamma")
        ' Cancel keeps both selected files.
        Answering(AddressOf Main.bttnDelete.PerformClick, Cancel)
        Assert.Equal(2, Directory.GetFiles(Local, "*.vsg").Length)
        SelectRows(Main.lvLocal, "Beta", "Gamma")
        Answering(AddressOf Main.bttnDelete.PerformClick, Ok)
        ' Several selected files get a single question for all of them.
        Assert.Contains("Delete all selected files?", Seen.Single())
        Assert.Empty(Directory.GetFiles(Local, "*.vsg"))
        Assert.Empty(Main.lvLocal.Items)
        Main.Close()
    End Sub

    <Fact>
    Public Sub F5ReloadsTheList()
        Open("Alpha")
        SelectRows(Main.lvLocal, "Alpha")
        ' The date value 123456 is shown as stored, and 100 samples are listed as 0 KB.
        WriteVsg(Path.Combine(Local, "Beta.vsg"), "BetaPat", "Added later", 100, PatDate:=123456)
        Raise(Main.lvLocal, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Contains("Beta|0 KB|Added later|6.250 MHz|6,000|123456|ANRSIG V1.00|BetaPat", Rows(Main.lvLocal))
        Main.Close()
    End Sub

    <Fact>
    Public Sub TypedAddressesAreMadeIntoFourNumbers()
        Open()
        ' Each pair is what is typed and what the box shows after focus leaves it: 300 comes out
        ' as 44, which is 300 − 256, a missing fourth number becomes 0, and letters become 0.
        For Each Typed As String() In {({"300.1.2", "44.1.2.0"}), ({"a.b", "0.0.0.0"})}
            Main.txtIPAddress.Focus()
            Main.txtIPAddress.Text = Typed(0)
            Main.lvLocal.Focus()
            Application.DoEvents()
            Assert.Equal(Typed(1), Main.txtIPAddress.Text)
        Next
        Main.Close()
    End Sub

    <Fact>
    Public Sub SizesAndLengthsFollowTheirRules()
        ' 999 stays a plain count; 1500 / 1024 is about 1.46, shown as 1.5 KB; 2,000,000 /
        ' 1,048,576 is about 1.91, shown as 1.9 MB.
        Assert.Equal({"999", "1.5 KB", "1.9 MB"}, {999, 1500, 2000000}.Select(AddressOf modCYRIREX.FileSizeToString))
        ' 10 rounds up to 12, the next multiple of 4; 8 is already a multiple and stays.
        Assert.Equal({12, 8}, {modCYRIREX.MakeMultipleOf(4, 10), modCYRIREX.MakeMultipleOf(4, 8)})
    End Sub
End Class
