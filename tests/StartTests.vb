''' <summary>
''' Checks that the main window, started on a fresh folder of two written .vsg files, lists each
''' file's header fields as one row.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowListsThePatternFolder()
        Dim Folder As String = NewFolder()
        WriteVsg(Path.Combine(Folder, "Alpha.vsg"), "AlphaPat", "First pattern", 1000)
        WriteVsg(Path.Combine(Folder, "Beta.vsg"), "BetaPat", "Second pattern", 3000, 1625000, 1022025)
        Dim Main As frmPatternManager = Start(Folder)
        ' Sorting makes the list's order irrelevant; bandwidth 1625000 should show as 1.625 MHz,
        ' and date 1022025 as 1/02/2025.
        Assert.Equal({"Alpha|4 KB|First pattern|6.250 MHz|6,000|12/15/2026|ANRSIG V1.00|AlphaPat",
                      "Beta|12 KB|Second pattern|1.625 MHz|6,000|1/02/2025|ANRSIG V1.00|BetaPat"},
                     Rows(Main.lvLocal).OrderBy(Function(r) r).ToArray())
        Main.Close()
    End Sub
End Class
