Imports System.IO

''' <summary>One test a job of JOBS.md, each through the program's own forms and menus.</summary>
Public Class JobTests

    ' More than 20 QSOs: CW, SSB and digital, confirmed and worked, "=" full calls, a portable
    ' KH6/... call, /P and /MM suffixes, and three QSOs of one call on one band and mode.
    Private Shared ReadOnly LongLog()() As String = {
        ({"JA1ABC", "20240101", "20m", "CW", "Y"}), ({"JA1ABC", "20250301", "20m", "CW", "N"}),
        ({"JA1ABC", "20230501", "20m", "CW", "Y"}), ({"JA1ABC", "20240615", "20m", "SSB", "N"}),
        ({"JA1ABC", "20240616", "40m", "FT8", "Y"}), ({"JD1ZZA", "20240202", "40m", "SSB", "N"}),
        ({"JD1ABC", "20240203", "40m", "SSB", "Y"}), ({"KH6/JA1ABC", "20240204", "15m", "FT8", "Y"}),
        ({"KH6XYZ", "20240204", "15m", "CW", "N"}), ({"DL1ABC/P", "20240205", "20m", "JT9", "N"}),
        ({"W1AW", "20240206", "10m", "JT65", "Y"}), ({"TC1ZZ", "20240207", "17m", "CW", "N"}),
        ({"TA1ABC", "20240208", "160m", "CW", "Y"}), ({"K1ABC", "20240209", "80m", "SSB", "Y"}),
        ({"K1ABC", "20240210", "80m", "SSB", "N"}), ({"N2XYZ", "20240211", "30m", "CW", "N"}),
        ({"DL2AAA", "20240212", "17m", "SSB", "Y"}), ({"YM3AB", "20240213", "12m", "SSB", "N"}),
        ({"7K1XYZ", "20240214", "15m", "SSB", "Y"}), ({"JA2XYZ/MM", "20240215", "20m", "CW", "N"}),
        ({"AH6AB", "20240216", "6m", "CW", "N"}), ({"JA3AAA", "20240217", "10m", "RTTY", "Y"}),
        ({"JA3AAA", "20240218", "30m", "FT8", "N"})}

    ''' <summary>Form1 shown, the log opened and converted; returns the form and the folder.</summary>
    Private Shared Function Converted(ByRef dir As String) As Form1
        ' ByRef hands the new program folder back so the caller can find log_wc.csv and its
        ' siblings in it. The convert click below has no WhenShown handler, so it has to finish
        ' without a modal box, and the tests read its outputs as soon as this returns.
        dir = NewProgramFolder()
        Dim f1 = StartForm1()
        OpenAdi(f1, WriteAdi(dir, "log.adi", LongLog))
        f1.ConvToolStripMenuItem.PerformClick()
        Return f1
    End Function

    <Fact>
    Public Sub Start_ReadsDataFindsEarlierOutputsAndRestoresPosition()
        ' Only old_wc_digi.csv exists, so Load is expected to enable Display2 alone. The second
        ' start below swaps it for old_wc.csv and expects the reverse, so the name ending decides
        ' which menu a found file enables.
        Dim dir = NewProgramFolder()
        File.WriteAllText(Path.Combine(dir, "old_wc_digi.csv"), "")
        ' Written before Form1 is created so that Load restores Top, Left, Height and Width from
        ' it; the assertion below reads them back as 40, 50, 300 and 500.
        File.WriteAllLines(Path.Combine(dir, "BravaNo_Form1_posi.ini"), {"Form1_Top=40", "Form1_Left=50", "Form1_Height=300", "Form1_Width=500"})
        Dim f1 = StartForm1()
        Assert.Equal(" BravaNo.exe   ver 0.02", f1.Text)
        Assert.False(f1.DispToolStripMenuItem.Enabled)
        Assert.True(f1.Disp2ToolStripMenuItem.Enabled)
        Assert.False(f1.ConvToolStripMenuItem.Enabled)
        Assert.Equal({40, 50, 300, 500}, {f1.Top, f1.Left, f1.Height, f1.Width})
        ' There is no read_cty_dat_sub call here, so the lookup can only succeed if Load already
        ' read the data files from strPath.
        nordarex_call = "JA1ABC"
        get_nordarex_code_sub()
        Assert.Equal("339", get_code)
        f1.Close()

        File.WriteAllText(Path.Combine(dir, "old_wc.csv"), "")
        File.Delete(Path.Combine(dir, "old_wc_digi.csv"))
        f1 = StartForm1()
        Assert.True(f1.DispToolStripMenuItem.Enabled)
        Assert.False(f1.Disp2ToolStripMenuItem.Enabled)
        f1.Close()
    End Sub

    <Fact>
    Public Sub Open_ShowsNamesAndEnablesConvert_CancelChangesNothing()
        Dim dir = NewProgramFolder()
        Dim f1 = StartForm1()
        ' Passing Nothing makes OpenAdi press Cancel. The three labels must then stay empty and
        ' Convert must stay disabled.
        OpenAdi(f1, Nothing)
        Assert.Equal("", f1.Label4.Text & f1.Label6.Text & f1.Label8.Text)
        Assert.False(f1.ConvToolStripMenuItem.Enabled)

        Dim adi = WriteAdi(dir, "MY.ADI", {"JA1ABC", "20240101", "20m", "CW", "Y"})
        ' MY.ADI is expected to yield MY_wc.csv and MY_wc_digi.csv under strPath. That means the
        ' upper-case extension is dropped from the output names, while Label4 keeps the full input
        ' path.
        OpenAdi(f1, adi)
        Assert.Equal(adi, f1.Label4.Text)
        Assert.Equal(strPath & "MY_wc.csv", f1.Label6.Text)
        Assert.Equal(strPath & "MY_wc_digi.csv", f1.Label8.Text)
        Assert.True(f1.ConvToolStripMenuItem.Enabled)
        f1.Close()
    End Sub

    <Fact>
    Public Sub Convert_WritesFourFilesWithEntitiesAndNewestConfirmedQsos()
        Dim dir As String = Nothing
        Dim f1 = Converted(dir)
        Assert.Equal("終了", f1.Label2.Text)
        Assert.True(f1.DispToolStripMenuItem.Enabled)
        Assert.True(f1.Disp2ToolStripMenuItem.Enabled)

        Dim wc = Path.Combine(dir, "log_wc.csv")
        ' JA1ABC has three 20m CW QSOs: 2023/05/01 confirmed, 2024/01/01 confirmed and 2025/03/01
        ' worked. The cell is C, and the QSO file keeps only the 2024/01/01 line, so the newest
        ' confirmed QSO wins over a newer worked one. Bands head their columns as figures, so 20m
        ' sits under 14 and 40m under 7.
        Assert.Equal("C", Cell(wc, "JA", "14", "CW"))
        Assert.Equal("W", Cell(wc, "JA", "14", "SSB"))
        Assert.Equal("C", Cell(wc, "JA", "7", "Digi"))
        ' JD1ZZA and JD1ABC share a prefix yet land in different rows, JD1/m and JD1/o, because
        ' JD1ZZA is matched as a full call.
        Assert.Equal("W", Cell(wc, "JD1/m", "7", "SSB"))
        Assert.Equal("C", Cell(wc, "JD1/o", "7", "SSB"))
        ' KH6/JA1ABC counts for KH6, not JA. Its 15m FT8 QSO puts C in the 21 Digi column, while
        ' KH6XYZ's worked CW QSO puts W under CW.
        Assert.Equal("C", Cell(wc, "KH6", "21", "Digi"))
        Assert.Equal("W", Cell(wc, "KH6", "21", "CW"))
        Assert.Equal("W", Cell(wc, "KH6", "50", "CW"))
        Assert.Equal("W", Cell(wc, "DL", "14", "Digi"))
        Assert.Equal("C", Cell(wc, "K", "28", "Digi"))
        ' K1ABC's 80m SSB stays C even though a worked QSO on the next day follows it.
        Assert.Equal("C", Cell(wc, "K", "3.5", "SSB"))
        ' TC1ZZ is counted in the TA row, so two prefixes of one entity share a row.
        Assert.Equal("W", Cell(wc, "TA", "18", "CW"))
        Assert.Equal("C", Cell(wc, "TA", "1.9", "CW"))
        ' A band and mode with no QSO leaves the cell empty rather than W.
        Assert.Equal("", Cell(wc, "JA", "14", "Digi"))

        Dim digi = Path.Combine(dir, "log_wc_digi.csv")
        Assert.Equal("C", Cell(digi, "JA", "7", "FT8"))
        Assert.Equal("W", Cell(digi, "JA", "10", "FT8"))
        Assert.Equal("C", Cell(digi, "KH6", "21", "FT8"))
        Assert.Equal("W", Cell(digi, "DL", "14", "JT9"))
        Assert.Equal("C", Cell(digi, "K", "28", "JT65"))

        Dim qsos = File.ReadAllLines(Path.Combine(dir, "log_wc_QSOs.csv"))
        ' Each line is call, date with slashes, band, mode (digital modes shown as Digi), C or W,
        ' and entity.
        Assert.Contains("JA1ABC,2024/01/01,20m,CW,C,JA", qsos)
        ' Exactly one 20m CW line must remain for JA1ABC out of its three QSOs.
        Assert.Single(qsos, Function(l) l.StartsWith("JA1ABC,") AndAlso l.Contains(",20m,CW,"))
        Assert.Contains("K1ABC,2024/02/09,80m,SSB,C,K", qsos)
        Assert.Contains("JD1ZZA,2024/02/02,40m,SSB,W,JD1/m", qsos)
        Assert.Contains("KH6/JA1ABC,2024/02/04,15m,Digi,C,KH6", qsos)
        Assert.Contains("DL1ABC/P,2024/02/05,20m,Digi,W,DL", qsos)
        ' JA3AAA's RTTY QSO counts as Digi here, but it is absent from the digital QSO list below,
        ' which holds only FT8, JT9 and JT65 lines.
        Assert.Contains("JA3AAA,2024/02/17,10m,Digi,C,JA", qsos)
        Dim digiQsos = File.ReadAllLines(Path.Combine(dir, "log_wc_digi_QSOs.csv"))
        ' Comparing the whole array also fixes the order, by callsign. JA3AAA's 30m FT8 line
        ' matches the JA/10/FT8 cell above, so 30m goes under 10.
        Assert.Equal({"DL1ABC/P,2024/02/05,20m,JT9,W,DL", "JA1ABC,2024/06/16,40m,FT8,C,JA", "JA3AAA,2024/02/18,30m,FT8,W,JA",
                      "KH6/JA1ABC,2024/02/04,15m,FT8,C,KH6", "W1AW,2024/02/06,10m,JT65,C,K"}, digiQsos)
        f1.Close()
    End Sub

    <Fact>
    Public Sub Convert_ShortLogPutsEachBandAndModeInItsHeadersColumn()
        Dim dir = NewProgramFolder()
        Dim f1 = StartForm1()
        OpenAdi(f1, WriteAdi(dir, "short.adi",
            {"K1AA", "20240101", "6m", "CW", "Y"}, {"K1AA", "20240102", "6m", "SSB", "N"}, {"K1AA", "20240103", "6m", "FT8", "Y"},
            {"K1AA", "20240104", "12m", "FT8", "N"}, {"K1AA", "20240105", "12m", "JT9", "Y"}, {"K1AA", "20240106", "10m", "JT65", "Y"},
            {"K1AA", "20240107", "10m", "FT8", "N"}, {"K1AA", "20240108", "6m", "JT9", "N"}, {"K1AA", "20240109", "6m", "JT65", "Y"},
            {"K1AA", "20240110", "15m", "T10", "Y"}, {"K1AA", "20240111", "2m", "CW", "Y"}))
        f1.ConvToolStripMenuItem.PerformClick()

        Dim wc = Path.Combine(dir, "short_wc.csv")
        ' All three 6m QSOs land in the 50 column, one per mode group.
        Assert.Equal({"C", "W", "C"}, {Cell(wc, "K", "50", "CW"), Cell(wc, "K", "50", "SSB"), Cell(wc, "K", "50", "Digi")})
        Dim digi = Path.Combine(dir, "short_wc_digi.csv")
        ' 12m goes under 24, with FT8 worked and JT9 confirmed. Cell matches both header lines, so
        ' a value written one column off would show up here as a wrong letter. T10 appears only
        ' under 21, from the 15m QSO.
        Assert.Equal({"W", "C", "", ""}, {"FT8", "JT9", "JT65", "T10"}.Select(Function(m) Cell(digi, "K", "24", m)))
        Assert.Equal({"W", "", "C", ""}, {"FT8", "JT9", "JT65", "T10"}.Select(Function(m) Cell(digi, "K", "28", m)))
        Assert.Equal({"C", "W", "C", ""}, {"FT8", "JT9", "JT65", "T10"}.Select(Function(m) Cell(digi, "K", "50", m)))
        Assert.Equal({"", "", "", "C"}, {"FT8", "JT9", "JT65", "T10"}.Select(Function(m) Cell(digi, "K", "21", m)))
        Assert.Contains("K1AA,2024/01/10,15m,T10,C,K", File.ReadAllLines(Path.Combine(dir, "short_wc_digi_QSOs.csv")))
        ' 2m has no column, so that QSO is left out.
        Assert.Equal("", Cell(wc, "K", "21", "CW"))

        ' A second log in the same session starts from empty tables.
        OpenAdi(f1, WriteAdi(dir, "second.adi", {"JA1ABC", "20240101", "40m", "CW", "N"}))
        f1.ConvToolStripMenuItem.PerformClick()
        Dim second = Path.Combine(dir, "second_wc.csv")
        ' The K row still exists in the new summary (Cell's First would throw otherwise), yet it
        ' is empty. So the row is written even with no K QSO, and nothing of the first log carries
        ' over.
        Assert.Equal({"W", ""}, {Cell(second, "JA", "7", "CW"), Cell(second, "K", "50", "CW")})
        Assert.Equal("", Cell(Path.Combine(dir, "second_wc_digi.csv"), "K", "50", "FT8"))
        f1.Close()
    End Sub

    <Fact>
    Public Sub Display1_ShowsGridCellQsosHelpAndBackSavesPosition()
        Dim dir As String = Nothing
        Dim f1 = Converted(dir)
        Dim seen As New List(Of String)
        Dim position As Point
        For i = 1 To 2
            ' A fresh copy per pass, so each lambda checks its own pass number.
            Dim pass = i
            WhenShown("Form3",
                Sub(f)
                    Dim f3 = DirectCast(f, Form3)
                    ' On the second pass Form3 must open where the first pass left it before Back,
                    ' so the saved position is read again when the form shows.
                    If pass = 2 Then Assert.Equal(position, f3.Location)
                    ' The title is a space plus the summary path. Column names are the band
                    ' right-aligned in two places, two spaces and the mode initial, so "14  C" is
                    ' 20m CW.
                    seen.Add(f3.Text & "|" & GridCell(f3.DataGridView1, "JA", "14  C") & GridCell(f3.DataGridView1, "KH6", "21  D"))
                    ' Registered before the click so that the message box the cell opens gets
                    ' closed. Its timer joins the list Run disposes, because this still runs
                    ' inside Run's click while Form3 is modal.
                    WhenShown("MessageBoxForm")
                    ' The event args carry row and column 0, yet the expected text is JA1ABC's 20m
                    ' CW QSO, the cell ClickCell made current. bbuf holds one call_date_CFM line
                    ' per QSO, each ending in CRLF.
                    ClickCell(f3.DataGridView1, "JA", "14  C", "OnCellContentClick", New DataGridViewCellEventArgs(0, 0))
                    seen.Add(bbuf)
                    ' A click in the Entity column shows nothing.
                    ClickCell(f3.DataGridView1, "JA", "Entity", "OnCellContentClick", New DataGridViewCellEventArgs(0, 0))
                    WhenShown("MessageBoxForm")
                    f3.HelpToolStripMenuItem.PerformClick()
                    seen.Add(Split(buf, vbCrLf)(0))
                    ' The passes set Left to 31 and then 32, so the ini must end with the second
                    ' value, Left=32.
                    f3.Location = New Point(30 + pass, 60)
                    position = f3.Location
                    ' Back closes Form3 itself, so WhenShown's closing step finds nothing left
                    ' open.
                    f3.BackToolStripMenuItem.PerformClick()
                End Sub)
            Run(Sub() f1.DispToolStripMenuItem.PerformClick())
            ' Once the modal Form3 returns, Form1 must be enabled again.
            Assert.True(f1.Enabled)
        Next
        Dim expected = {" " & strPath & "log_wc.csv|CC", "JA1ABC_2024/01/01_CFM" & vbCrLf, "***  操作方法   ***"}
        ' Both passes must see the same title, cells, QSO text and help line.
        Assert.Equal(expected.Concat(expected), seen)
        Assert.Contains("Form3_Left=32", File.ReadAllLines(Path.Combine(dir, "BravaNo_Form3_posi.ini")))
        f1.Close()
    End Sub

    <Fact>
    Public Sub Display2_ShowsDigitalGridTitledWithItsFileAndCellQsos()
        Dim dir As String = Nothing
        Dim f1 = Converted(dir)
        Dim seen As New List(Of String)
        WhenShown("Form4",
            Sub(f)
                Dim f4 = DirectCast(f, Form4)
                seen.Add(f4.Text)
                ' Form4 columns name the full mode. K's 10m JT65 is C and DL's 20m JT9 is W, which
                ' together give "CW".
                seen.Add(GridCell(f4.DataGridView1, "K", "28  JT65") & GridCell(f4.DataGridView1, "DL", "14  JT9"))
                WhenShown("MessageBoxForm")
                ' Here OnMouseClick is raised instead of OnCellContentClick; the expected text is
                ' the KH6/JA1ABC QSO behind the current cell.
                ClickCell(f4.DataGridView1, "KH6", "21  FT8", "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                seen.Add(bbuf)
                f4.BackToolStripMenuItem.PerformClick()
            End Sub)
        Run(Sub() f1.Disp2ToolStripMenuItem.PerformClick())
        Assert.Equal({" " & strPath & "log_wc_digi.csv", "CW", "KH6/JA1ABC_2024/02/04_CFM" & vbCrLf}, seen)
        Assert.True(f1.Enabled)
        ' Back on Form4 writes its own position file.
        Assert.True(File.Exists(Path.Combine(dir, "BravaNo_Form4_posi.ini")))
        f1.Close()
    End Sub

    <Fact>
    Public Sub Display1And2_FromTheListOfFoundFiles()
        Dim dir As String = Nothing
        Converted(dir).Close()
        ' Cleared before the new Form1 starts, so each display has to offer the files found in the
        ' folder through its ListBox.
        Output_fileName1 = Nothing : Output_fileName2 = Nothing
        Dim f1 = StartForm1()
        Dim seen As New List(Of String)
        WhenShown("Form3",
            Sub(f)
                Dim f3 = DirectCast(f, Form3)
                ' The list is visible with one entry, and selecting index 0 fills the grid and the
                ' title.
                seen.Add(f3.ListBox1.Visible.ToString() & f3.ListBox1.Items.Count)
                f3.ListBox1.SelectedIndex = 0
                ' Form3 right-aligns the band, giving " 7  S", while Form4 below left-aligns it,
                ' giving "7   FT8".
                seen.Add(f3.Text & "|" & GridCell(f3.DataGridView1, "JD1/m", " 7  S"))
            End Sub)
        Run(Sub() f1.DispToolStripMenuItem.PerformClick())
        WhenShown("Form4",
            Sub(f)
                Dim f4 = DirectCast(f, Form4)
                seen.Add(f4.ListBox1.Items.Count.ToString())
                f4.ListBox1.SelectedIndex = 0
                seen.Add(f4.Text & "|" & GridCell(f4.DataGridView1, "JA", "7   FT8"))
            End Sub)
        Run(Sub() f1.Disp2ToolStripMenuItem.PerformClick())
        Assert.Equal({"True1", " " & strPath & "log_wc.csv|W", "1", " " & strPath & "log_wc_digi.csv|C"}, seen)
        f1.Close()
    End Sub

    <Fact>
    Public Sub Help_ShowsTheTwentyFourLineText()
        NewProgramFolder()
        Dim f1 = StartForm1()
        WhenShown("MessageBoxForm")
        Run(Sub() f1.HelpToolStripMenuItem.PerformClick())
        ' Split yields one more piece than there are CRLFs, so 25 pieces mean 24 breaks, and
        ' lines(23) is the 24th line.
        Dim lines = Split(buf, vbCrLf)
        Assert.Equal(25, lines.Length)
        Assert.Equal("***   ソフトの説明   ***", lines(0))
        Assert.Equal("変換処理が終了したらメニューの [ 表示１ ] か [ 表示２ ] をクリックして下さい。", lines(23))
        f1.Close()
    End Sub

    <Fact>
    Public Sub ExitAndClosing_SaveThePositionAndEndCleanly()
        Dim dir = NewProgramFolder()
        Dim ini = Path.Combine(dir, "BravaNo_Form1_posi.ini")
        Dim f1 = StartForm1()
        ' Close saves the position to BravaNo_Form1_posi.ini, and the next start reads Top 80 back
        ' from it.
        f1.Location = New Point(70, 80)
        f1.Close()
        Assert.True(f1.IsDisposed)
        Assert.Contains("Form1_Left=70", File.ReadAllLines(ini))

        f1 = StartForm1()
        Assert.Equal(80, f1.Top)
        f1.Location = New Point(90, 100)
        ' Exit saves the position as well, and the ini's first two lines come out Top, then Left.
        f1.ExitToolStripMenuItem.PerformClick()
        ' Application.Exit leaves a quit message in this thread's queue; taking it here keeps it
        ' from ending the next test's dialogs.
        Application.DoEvents()
        Assert.True(f1.IsDisposed)
        Assert.Equal({"Form1_Top=100", "Form1_Left=90"}, File.ReadAllLines(ini).Take(2))
    End Sub
End Class
