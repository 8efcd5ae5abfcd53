''' <summary>The instrument jobs, through the stand-in instrument in a folder of the test's own.</summary>
Public Class InstrumentTests
    Private ReadOnly Local As String = NewFolder()
    Private ReadOnly Unit As String = NewFolder()
    ''' <summary>
    ''' Main is reassigned in the download test, which starts the form a second time.
    ''' </summary>
    Private Main As frmPatternManager

    Public Sub New()
        Environment.SetEnvironmentVariable("PATMANAGER_UNIT", Unit)
        ' card0/usr holds the patterns stored in internal memory; card0/sys/app/vsg holds the
        ' active list.
        Directory.CreateDirectory(Path.Combine(Unit, "card0/usr"))
        Directory.CreateDirectory(Path.Combine(Unit, "card0/sys/app/vsg"))
        ' The active pattern list: 4096 bytes, then 128 bytes a pattern with its name first and
        ' its size at 124.
        Dim Pat(4096 + 2 * 128 - 1) As Byte
        ' ActiveOne's size of 40960 is listed as 40 KB, and ActiveTwo's 8192 as 8 KB.
        Text.Encoding.ASCII.GetBytes("ActiveOne").CopyTo(Pat, 4096)
        BitConverter.GetBytes(40960).CopyTo(Pat, 4096 + 124)
        Text.Encoding.ASCII.GetBytes("ActiveTwo").CopyTo(Pat, 4096 + 128)
        BitConverter.GetBytes(8192).CopyTo(Pat, 4096 + 128 + 124)
        File.WriteAllBytes(Path.Combine(Unit, "card0/sys/app/vsg/PAT"), Pat)
        ' Gamma, with 500 samples, is the only pattern stored on the instrument.
        WriteVsg(Path.Combine(Unit, "card0/usr/Gamma.vsg"), "GammaPat", "On the unit", 500)
        WriteVsg(Path.Combine(Local, "Alpha.vsg"), "AlphaPat", "First pattern", 1000)
        WriteVsg(Path.Combine(Local, "Beta.vsg"), "BetaPat", "Second pattern", 3000)
        Main = Start(Local)
        Main.radioUSB.Checked = True
    End Sub

    <Fact>
    Public Sub RefreshListsActiveAndStoredPatternsAtTheTypedAddress()
        ' bd0/usr is listed as USB memory.
        Directory.CreateDirectory(Path.Combine(Unit, "bd0/usr"))
        WriteVsg(Path.Combine(Unit, "bd0/usr/Delta.vsg"), "DeltaPat", "On the stick", 2000)
        ' Only each memory's own folder is listed, not the folders below it.
        Directory.CreateDirectory(Path.Combine(Unit, "bd0/usr/old"))
        WriteVsg(Path.Combine(Unit, "bd0/usr/old/Epsilon.vsg"), "EpsilonPat", "Put away", 100)
        Main.radioEthernet.Checked = True
        Main.txtIPAddress.Focus()
        Main.txtIPAddress.Text = "127.0.0.001"
        Main.lvLocal.Focus()
        Application.DoEvents()
        Assert.Equal("127.0.0.1", Main.txtIPAddress.Text)
        Main.bttnConnect.PerformClick()
        ' Active patterns come first, then internal memory, then USB memory; Epsilon, in the
        ' subfolder, is absent.
        Assert.Equal({"ActiveOne|40 KB|Active", "ActiveTwo|8 KB|Active", "Gamma|2 KB|Internal memory", "Delta|8 KB|USB memory"}, Rows(Main.lvRemote))
        Main.Close()
    End Sub

    <Fact>
    Public Sub RefreshWithoutAnInstrumentSaysSoAndListsNothing()
        Main.radioEthernet.Checked = True
        ' With no loopback address typed, two messages appear, each answered by Ok.
        Answering(AddressOf Main.bttnConnect.PerformClick, Ok, Ok)
        Assert.Contains("correct IP address", Seen(0))
        Assert.Contains("Could not connect to remote device.", Seen(1))
        Assert.Empty(Main.lvRemote.Items)
        Main.Close()
    End Sub

    <Fact>
    Public Sub DownloadSendsTheSelectedPatternsAndKeepsTheHideChoice()
        SelectRows(Main.lvLocal, "Alpha", "Beta")
        Answering(AddressOf Main.bttnCopy.PerformClick,
                  Fill(Of frmPatInstruct)(Sub(f)
                                              ' Ticking the hide box on the instruction dialog is
                                              ' stored for later starts.
                                              f.chkHideInstructions.Checked = True
                                              f.bttnOk.PerformClick()
                                          End Sub))
        Assert.Contains("loaded to the instrument", Seen(0))
        ' Downloaded files land in card0/usr byte for byte.
        Assert.Equal(File.ReadAllBytes(Path.Combine(Local, "Alpha.vsg")), File.ReadAllBytes(Path.Combine(Unit, "card0/usr/Alpha.vsg")))
        Assert.True(File.Exists(Path.Combine(Unit, "card0/usr/Beta.vsg")))
        Assert.Contains("Beta|12 KB|Internal memory", Rows(Main.lvRemote))
        Main.Close()

        ' A fresh start reads the stored choice, so this download shows no dialog.
        Main = Start(Local)
        Main.radioUSB.Checked = True
        SelectRows(Main.lvLocal, "Alpha")
        Answering(AddressOf Main.bttnCopy.PerformClick)
        Assert.Empty(Seen)
        Main.Close()
        ' The stored choice is reset so that other tests see the instruction dialog again.
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CYRIREX\CurrentApp", True).SetValue("HideInstructions", False)
    End Sub

    <Fact>
    Public Sub CopyBringsPatternsHomeAndAsksBeforeOverwriting()
        ' A different Alpha on the instrument makes the copy home ask before overwriting the local
        ' one.
        WriteVsg(Path.Combine(Unit, "card0/usr/Alpha.vsg"), "Other", "Changed on the unit", 100)
        Main.bttnConnect.PerformClick()
        SelectRows(Main.lvRemote, "Gamma", "Alpha")
        ' No keeps the local Alpha, while Gamma, which has no local copy, is copied without a
        ' question.
        Answering(AddressOf Main.bttnCopy2PC.PerformClick, No)
        Assert.Contains("Overwrite existing file", Seen.Single())
        Assert.Equal(File.ReadAllBytes(Path.Combine(Unit, "card0/usr/Gamma.vsg")), File.ReadAllBytes(Path.Combine(Local, "Gamma.vsg")))
        Assert.Equal("First pattern", HeaderText(Path.Combine(Local, "Alpha.vsg"), 40, 84))
        Assert.Contains("Gamma|2 KB|On the unit|6.250 MHz|6,000|12/15/2026|ANRSIG V1.00|GammaPat", Rows(Main.lvLocal))
        Main.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedPatternsFromTheInstrument()
        Main.bttnConnect.PerformClick()
        SelectRows(Main.lvRemote, "Gamma")
        Main.bttnRemoteDelete.PerformClick()
        Assert.False(File.Exists(Path.Combine(Unit, "card0/usr/Gamma.vsg")))
        ' The list is rebuilt without Gamma, leaving only the active patterns.
        Assert.Equal({"ActiveOne|40 KB|Active", "ActiveTwo|8 KB|Active"}, Rows(Main.lvRemote))
        Main.Close()
    End Sub

    <Fact>
    Public Sub SelectingAnInstrumentPatternShowsItsLocalCopy()
        File.Copy(Path.Combine(Local, "Alpha.vsg"), Path.Combine(Unit, "card0/usr/Alpha.vsg"))
        Main.bttnConnect.PerformClick()
        SelectRows(Main.lvRemote, "Alpha")
        ' Selecting an instrument pattern selects the local pattern of the same name.
        Assert.Equal("Alpha", Main.lvLocal.SelectedItems.Cast(Of ListViewItem).Single().Text)
        SelectRows(Main.lvRemote, "Gamma")
        ' Gamma has no local copy, so the local selection is cleared.
        Assert.Empty(Main.lvLocal.SelectedItems)
        Main.Close()
    End Sub
End Class
