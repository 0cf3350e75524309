' Tallies worked and confirmed status per DXCC entity, band and mode from an ADIF log, and writes
' the results as CSV files. At load the form restores its saved window position, reads the entity
' master file into two parallel lists and the label columns of both tally arrays, and counts
' earlier result files under strPath to enable the display menus. The Open menu picks the input
' and derives four output names, which Convert needs before read_adif_sub parses each record,
' marks W or C cells, and gathers detail lines in list boxes that become the QSO breakdown files.
' Closing or exiting writes the window position back to the ini file that load reads.
Imports System
Imports System.IO


Public Class Form1
    ''' <summary>
    ''' Summary tally, one row per master-file entry: columns 0 to 2 hold code, entity and entity
    ''' name, and columns 3 to 32 hold one cell per band and CW/SSB/Digi group, empty, W for worked
    ''' or C for confirmed. Column 33 is cleared with the others, but no band maps to it.
    ''' </summary>
    Dim band_mode_WC_ary(340, 33) As String
    ''' <summary>
    ''' Same rows as band_mode_WC_ary. From column 3, each band has a group of digital-mode columns
    ''' addressed by digi_band_col + digi_mode_col.
    ''' </summary>
    Dim band_mode_WC_Digi_ary(340, 43) As String

    ''' <summary>
    ''' Parallel lists filled in the same order as the array rows, so an index found in the code
    ''' list is also that entity's row in both tally arrays.
    ''' </summary>
    Public ctydat2thwcode_mas_ary_code As New List(Of String)
    Public ctydat2thwcode_mas_ary_entity As New List(Of String)

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The saved position is applied only when the ini file exists; otherwise the designer's
        ' bounds stand. Val turns a missing or non-numeric value into 0.
        If System.IO.File.Exists(strPath + "BravaNo_Form1_posi.ini") = True Then
            load_posi_Form1()
            Me.Top = Val(Form1_Top)
            Me.Left = Val(Form1_Left)
            Me.Height = Val(Form1_Height)
            Me.Width = Val(Form1_Width)
        End If

        Label2.Text = "" : Label4.Text = "" : Label6.Text = "" : Label8.Text = ""
        Me.Text = " BravaNo.exe   ver " + ver

        ' The master file must be read before any conversion, since it supplies the rows that
        ' codes are looked up in; with no master file no QSO finds a row and nothing is tallied.
        If System.IO.File.Exists(strPath + "cty.dat") Then
            Call read_cty_dat_sub()
        End If
        If System.IO.File.Exists(strPath + "ctydat2thwcode.mas") Then
            Call read_ctydat2thwcode_mas_sub()
        End If
        ' The counters are zeroed here because GetAllFiles and GetAllFiles2 only add to them while
        ' they recurse through strPath and its subfolders.
        fpp = 0 : fpp2 = 0
        Call GetAllFiles(strPath)
        Call GetAllFiles2(strPath)
        ' Convert stays off until Open has set the input and output names; each display menu is
        ' enabled only when at least one matching result file was found.
        ConvToolStripMenuItem.Enabled = False
        If fpp > 0 Then
            DispToolStripMenuItem.Enabled = True
        Else
            DispToolStripMenuItem.Enabled = False
        End If
        If fpp2 > 0 Then
            Disp2ToolStripMenuItem.Enabled = True
        Else
            Disp2ToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reads key=value lines; each line is tested against all four keys and the key prefix is
    ''' stripped, leaving the value as text. Lines with other keys are ignored, and an absent key
    ''' keeps whatever the shared variable already held.
    ''' </summary>
    Private Sub load_posi_Form1()
        fileName5 = strPath + "BravaNo_Form1_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Input)
        Do While Not EOF(fileNo5)
            ' Input reads one comma-delimited field, so a value containing a comma would be cut at
            ' it.
            Input(fileNo5, tmp)
            If InStr(tmp, "Form1_Top=") > 0 Then
                Form1_Top = Replace(tmp, "Form1_Top=", "")
            End If
            If InStr(tmp, "Form1_Left=") > 0 Then
                Form1_Left = Replace(tmp, "Form1_Left=", "")
            End If
            If InStr(tmp, "Form1_Height=") > 0 Then
                Form1_Height = Replace(tmp, "Form1_Height=", "")
            End If
            If InStr(tmp, "Form1_Width=") > 0 Then
                Form1_Width = Replace(tmp, "Form1_Width=", "")
            End If
        Loop
        FileClose(fileNo5)
    End Sub

    ''' <summary>
    ''' Writes the four values in the key=value form that load_posi_Form1 parses, replacing the
    ''' whole file.
    ''' </summary>
    Private Sub save_posi_Form1()
        '   Form1 を閉じた時の位置を保存するファイル
        Form1_Top = Me.Top.ToString
        Form1_Left = Me.Left.ToString
        Form1_Height = Me.Height.ToString
        Form1_Width = Me.Width.ToString

        fileName5 = strPath + "BravaNo_Form1_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Output)
        PrintLine(fileNo5, "Form1_Top=" + Form1_Top)
        PrintLine(fileNo5, "Form1_Left=" + Form1_Left)
        PrintLine(fileNo5, "Form1_Height=" + Form1_Height)
        PrintLine(fileNo5, "Form1_Width=" + Form1_Width)
        FileClose(fileNo5)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        '  [ 終了 ]
        Call Exit_sub()
    End Sub

    ''' <summary>
    ''' The position is saved before Application.Exit, so the current window bounds reach the ini
    ''' file.
    ''' </summary>
    Private Sub Exit_sub()
        Form1_Top = Me.Top : Form1_Left = Me.Left : Form1_Height = Me.Height : Form1_Width = Me.Width
        Call save_posi_Form1()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Also saves when the window is closed by means other than the Exit menu.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Call save_posi_Form1()
    End Sub

    ''' <summary>
    ''' Needs Input_fileName and the four output names from the Open menu, and the master rows from
    ''' load. It runs seven labelled stages: parse and tally, write the summary CSV, write the
    ''' digital CSV, then for each of the two list-box pairs gather distinct keys and write one
    ''' detail line per key. If the input cannot be read, it shows the message and returns before
    ''' any output file is touched.
    ''' </summary>
    Private Sub read_adif_sub()
        '  Adif File から dxcc 毎の WkdCfm を抽出
        Dim gtBuf() As String
        input_adif_path = Input_fileName
        TextBox1.Clear()
        ListBox3.Items.Clear() : ListBox4.Items.Clear()
        ListBox5.Items.Clear() : ListBox6.Items.Clear()
        Try
            '  入力は　adif ファイル
            Using reader1 As New IO.StreamReader(input_adif_path, System.Text.Encoding.Default)
                TextBox1.Text = reader1.ReadToEnd()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        ' Tally cells start empty for each log, because W is written only into an empty cell.
        For ff = 0 To 340
            For gg = 3 To 33 : band_mode_WC_ary(ff, gg) = "" : Next gg
            For gg = 3 To 43 : band_mode_WC_Digi_ary(ff, gg) = "" : Next gg
        Next ff

        tmp = TextBox1.Text
        ' All line breaks are removed and one is put after each end-of-header and end-of-record
        ' tag, so after the split each element holds a whole header or a whole QSO record, however
        ' the file wrapped its lines.
        tmp = Replace(tmp, vbCrLf, "")  '  vbCrLf
        tmp = Replace(tmp, "<EOH>", "<EOH>" & vbCrLf)
        tmp = Replace(tmp, "<EOR>", "<EOR>" & vbCrLf)
        Dim sp() As String = {vbCrLf}
        Dim aryBuffer() As String = tmp.Split(sp, System.StringSplitOptions.None)
        For j = 0 To 20
            If InStr(aryBuffer(j), "<EOH>") > 0 Then
                Exit For
            End If
        Next j
        ' Element 0 holds the header when the file has one, and the last element is whatever
        ' follows the final <EOR>, so the loop runs from 1 to one short of the upper bound. A log
        ' with a header and 3 records splits into 5 elements, upper bound 4, giving fpp = 3.
        fpp = aryBuffer.GetUpperBound(0) - 1
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = fpp
        Label2.Text = " 1 / 7"
        Label2.Refresh()

        For i = 1 To fpp

            ProgressBar1.Value = i
            ' Only elements containing a CALL field are treated as QSOs; other text is passed
            ' over.
            If InStr(aryBuffer(i), "<CALL:") > 0 Then
                Dim bsp() As String = {"<"}
                Dim bBuffer() As String = aryBuffer(i).Split(bsp, System.StringSplitOptions.None)
                ' Only these fields are reset per record; the call, date, frequency and band keep
                ' the previous record's values when a record lacks that field.
                QSL_rcvd_adi = "" : mode_adi = "" : mode_adi2 = ""
                entity = "" : get_code = ""
                ' k runs to the number of '<' in the record minus one, so k + 1 below stays within
                ' the pieces of the split on '>'.
                For k = 0 To bBuffer.GetUpperBound(0) - 1
                    Dim sp1() As String = {">"}
                    ' Splitting on '>' leaves each tag name at the end of one piece and its value
                    ' at the start of the next, up to the following '<'. For
                    ' <CALL:5>ABCDE<BAND:3>20m, piece k is "<CALL:5" and piece k + 1 is
                    ' "ABCDE<BAND:3", whose part before '<' is the call; at the next k the piece
                    ' "ABCDE<BAND:3" matches by its BAND tag.
                    gtBuf = aryBuffer(i).Split(sp1, System.StringSplitOptions.None)
                    buf1 = gtBuf(k)
                    buf2 = gtBuf(k + 1)
                    ' The tests are substring checks in this order; because the '<' is part of
                    ' each test, a field such as EQ_CALL does not match "<CALL:".
                    If InStr("<" & buf1, "<CALL:") > 0 Then
                        Dim sp6() As String = {"<"}
                        Dim bbuf6() As String = buf2.Split(sp6, System.StringSplitOptions.None)
                        call_adi = bbuf6(0)
                    ElseIf InStr("<" & buf1, "<QSO_DATE:") > 0 Then
                        Dim sp2() As String = {"<"}
                        Dim bbuf2() As String = buf2.Split(sp2, System.StringSplitOptions.None)
                        date_adi = bbuf2(0)
                    ElseIf InStr("<" & buf1, "<FREQ:") > 0 Then
                        Dim sp5() As String = {"<"}
                        Dim bbuf5() As String = buf2.Split(sp5, System.StringSplitOptions.None)
                        freq_adi = bbuf5(0)
                    ElseIf InStr("<" & buf1, "<BAND:") > 0 Then
                        Dim sp7() As String = {"<"}
                        Dim bbuf7() As String = buf2.Split(sp7, System.StringSplitOptions.None)
                        band_adi = bbuf7(0)
                    ElseIf InStr("<" & buf1, "<MODE:") > 0 Then
                        Dim sp3() As String = {"<"}
                        Dim bbuf3() As String = buf2.Split(sp3, System.StringSplitOptions.None)
                        mode_adi = bbuf3(0)
                        ' mode_adi2 keeps the exact name only for the four digital modes that have
                        ' their own columns; for all other modes it stays empty.
                        If mode_adi = "FT8" Then
                            mode_adi2 = "FT8"
                        ElseIf mode_adi = "JT9" Then
                            mode_adi2 = "JT9"
                        ElseIf mode_adi = "JT65" Then
                            mode_adi2 = "JT65"
                        ElseIf mode_adi = "T10" Then
                            mode_adi2 = "T10"
                        End If
                        ' mode_adi is then folded into the three summary groups: SSB or J3E
                        ' becomes SSB, CW or A1A becomes CW, and every other mode, FT8 included,
                        ' becomes Digi.
                        If mode_adi = "SSB" Then
                            mode_adi = "SSB"
                        ElseIf mode_adi = "J3E" Then
                            mode_adi = "SSB"
                        ElseIf mode_adi = "CW" Then
                            mode_adi = "CW"
                        ElseIf mode_adi = "A1A" Then
                            mode_adi = "CW"
                        Else
                            mode_adi = "Digi"
                        End If
                    ElseIf InStr("<" & buf1, "<QSL_RCVD:") > 0 Then
                        Dim sp4() As String = {"<"}
                        Dim bbuf4() As String = buf2.Split(sp4, System.StringSplitOptions.None)
                        QSL_rcvd_adi = bbuf4(0)
                    End If
                Next k
                '  呼出記号からＣＯＤＥを得る
                nordarex_call = call_adi
                ' get_code, cleared above, is looked up in the master code list after this call;
                ' an index of -1 means no entity row, and the record is not tallied.
                Call get_nordarex_code_sub()
                index1 = ctydat2thwcode_mas_ary_code.IndexOf(get_code)
                If index1 >= 0 Then
                    ' Bands take groups of three summary columns starting at column 3, after code,
                    ' entity and name. For example, 20m SSB is 15 + 1 = 16. The digital columns
                    ' come in groups of four the same way, so 40m JT65 is 11 + 2 = 13.
                    Select Case band_adi
                        Case "160m" : band_col = 3 : digi_band_col = 3
                        Case "80m" : band_col = 6 : digi_band_col = 7
                        Case "40m" : band_col = 9 : digi_band_col = 11
                        Case "30m" : band_col = 12 : digi_band_col = 15
                        Case "20m" : band_col = 15 : digi_band_col = 19
                        Case "17m" : band_col = 18 : digi_band_col = 23
                        Case "15m" : band_col = 21 : digi_band_col = 27
                        Case "12m" : band_col = 24 : digi_band_col = 31
                        Case "10m" : band_col = 27 : digi_band_col = 35
                        Case "6m" : band_col = 30 : digi_band_col = 39
                        Case Else : Continue For   ' a band with no column, such as 60m or 2m, is not tallied
                    End Select
                    ' Summary cell is band_col + mode_col, so 6m Digi is 30 + 2 = 32, the last
                    ' tallied column.
                    Select Case mode_adi
                        Case "CW" : mode_col = 0
                        Case "SSB" : mode_col = 1
                        Case "Digi" : mode_col = 2
                    End Select
                    ' Digital cell is digi_band_col + digi_mode_col, so 6m T10 is 39 + 3 = 42, the
                    ' highest digital column set.
                    Select Case mode_adi2
                        Case "FT8" : digi_mode_col = 0
                        Case "JT9" : digi_mode_col = 1
                        Case "JT65" : digi_mode_col = 2
                        Case "T10" : digi_mode_col = 3
                    End Select
                    ' C is written whatever the cell held, while W is written only into an empty
                    ' cell, so a confirmation is never turned back into W and the order of QSOs in
                    ' the log does not change the final mark. Every confirmed QSO adds list lines,
                    ' but a worked QSO adds lines only when it is the first mark in its cell.
                    If QSL_rcvd_adi = "Y" Then
                        band_mode_WC_ary(index1, band_col + mode_col) = "C"
                        ListBox3.Items.Add(call_adi & "," & band_adi & "," & mode_adi & "," & entity)
                        ' The detail line holds: call, 1 for confirmed or 2 for worked, 30000000
                        ' minus the YYYYMMDD date, the date, band, mode and entity. ListBox4 is
                        ' sorted, so for one call the confirmed lines come before the worked ones.
                        ' Within each group a later date gives a smaller key and sorts first; the
                        ' key is padded to eight digits, so it sorts the same as text.
                        ListBox4.Items.Add(call_adi & ",1," & (30000000 - Val(date_adi)).ToString("00000000") & "," & date_adi & "," & band_adi & "," & mode_adi & "," & get_entity)
                    Else
                        If band_mode_WC_ary(index1, band_col + mode_col) = "" Then
                            band_mode_WC_ary(index1, band_col + mode_col) = "W"
                            ListBox3.Items.Add(call_adi & "," & band_adi & "," & mode_adi & "," & entity)
                            ListBox4.Items.Add(call_adi & ",2," & (30000000 - Val(date_adi)).ToString("00000000") & "," & date_adi & "," & band_adi & "," & mode_adi & "," & get_entity)
                        End If
                    End If
                    ' FT8, JT9, JT65 and T10 QSOs are also tallied in the digital array, after
                    ' already being counted under Digi in the summary array above.
                    digi_flag = 0 : If mode_adi2 = "FT8" Then digi_flag = 1
                    If mode_adi2 = "JT9" Then digi_flag = 1
                    If mode_adi2 = "JT65" Then digi_flag = 1
                    If mode_adi2 = "T10" Then digi_flag = 1
                    If digi_flag = 1 Then
                        If QSL_rcvd_adi = "Y" Then
                            band_mode_WC_Digi_ary(index1, digi_band_col + digi_mode_col) = "C"
                            ListBox5.Items.Add(call_adi & "," & band_adi & "," & mode_adi2 & "," & entity)
                            ListBox6.Items.Add(call_adi & ",1," & (30000000 - Val(date_adi)).ToString("00000000") & "," & date_adi & "," & band_adi & "," & mode_adi2 & "," & get_entity)
                        Else
                            If band_mode_WC_Digi_ary(index1, digi_band_col + digi_mode_col) = "" Then
                                band_mode_WC_Digi_ary(index1, digi_band_col + digi_mode_col) = "W"
                                ListBox5.Items.Add(call_adi & "," & band_adi & "," & mode_adi2 & "," & entity)
                                ListBox6.Items.Add(call_adi & ",2," & (30000000 - Val(date_adi)).ToString("00000000") & "," & date_adi & "," & band_adi & "," & mode_adi2 & "," & get_entity)
                            End If
                        End If
                    End If
                End If
            End If
        Next i
        ' The first header row gives each column's band in MHz and the second its mode, three
        ' columns per band after the entity and name columns.
        buf0 = "Entity,Entity Name"
        buf1 = ",1.9,1.9,1.9,3.5,3.5,3.5,7,7,7" : buf2 = ",10,10,10,14,14,14,18,18,18"
        buf3 = ",21,21,21,24,24,24,28,28,28" : buf4 = ",50,50,50"
        header1 = buf0 & buf1 & buf2 & buf3 & buf4
        buf0 = "Entity,Entity Name"
        buf1 = ",CW ,SSB,Digi,CW ,SSB,Digi,CW ,SSB,Digi" : buf2 = ",CW ,SSB,Digi,CW ,SSB,Digi,CW ,SSB,Digi"
        buf3 = ",CW ,SSB,Digi,CW ,SSB,Digi,CW ,SSB,Digi"
        buf4 = ",CW ,SSB,Digi"
        header2 = buf0 & buf1 & buf2 & buf3 & buf4
        fileName3 = Output_fileName1
        FileOpen(fileNo3, fileName3, OpenMode.Output)
        PrintLine(fileNo3, header1)
        PrintLine(fileNo3, header2)
        Label2.Text = " 2 / 7"
        Label2.Refresh()
        ' Rows 0 to 338 are written with columns 1 to 32: entity, entity name and the thirty
        ' band-mode cells; the code in column 0 is left out.
        For ff = 0 To 338
            bbuf = ""
            For gg = 1 To 31
                bbuf = bbuf + band_mode_WC_ary(ff, gg) + ","
            Next gg
            bbuf = bbuf + band_mode_WC_ary(ff, 32)   ' EU など に対応
            PrintLine(fileNo3, bbuf)
        Next ff
        FileClose(fileNo3)

        buf0 = "Entity,Entity Name"
        buf1 = ",1.9,1.9,1.9,1.9,3.5,3.5,3.5,3.5,7,7,7,7"
        buf2 = ",10,10,10,10,14,14,14,14,18,18,18,18"
        buf3 = ",21,21,21,21,24,24,24,24,28,28,28,28" : buf4 = ",50,50,50,50"
        header1 = buf0 & buf1 & buf2 & buf3 & buf4
        buf0 = "Entity,Entity Name"
        buf1 = ",FT8,JT9,JT65,T10,FT8,JT9,JT65,T10,FT8,JT9,JT65,T10"
        buf2 = ",FT8,JT9,JT65,T10,FT8,JT9,JT65,T10,FT8,JT9,JT65,T10"
        buf3 = ",FT8,JT9,JT65,T10,FT8,JT9,JT65,T10,FT8,JT9,JT65,T10"
        buf4 = ",FT8,JT9,JT65,T10"
        header2 = buf0 & buf1 & buf2 & buf3 & buf4
        fileName4 = Output_fileName2
        FileOpen(fileNo4, fileName4, OpenMode.Output)
        PrintLine(fileNo4, header1)
        PrintLine(fileNo4, header2)
        Label2.Text = " 3 / 7"
        Label2.Refresh()
        ' Same layout for the digital array with four mode columns per band; the written columns
        ' run from 1 to 43.
        For ff = 0 To 338
            bbuf = ""
            For gg = 1 To 42
                bbuf = bbuf + band_mode_WC_Digi_ary(ff, gg) + ","
            Next gg
            bbuf = bbuf + band_mode_WC_Digi_ary(ff, 43)   ' EU など に対応
            PrintLine(fileNo4, bbuf)
        Next ff
        FileClose(fileNo4)

        ProgressBar1.Value = 1
        Label2.Text = " 4 / 7"
        Label2.Refresh()
        ' The array has one slot more than the list, so its last slot stays Nothing.
        Dim buf1st(ListBox3.Items.Count) As String
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = ListBox3.Items.Count + 2
        For jj = 0 To ListBox3.Items.Count - 1
            buf1st(jj) = ListBox3.Items.Item(jj).ToString
            ProgressBar1.Value = jj + 1
        Next
        Label2.Text = " 5 / 7"
        Label2.Refresh()
        ' Distinct leaves each call, band, mode and entity line once, in first-seen order, with
        ' the trailing Nothing as the final element; the loop over arw below stops one short of
        ' it. If the list is empty, arw holds only that Nothing and nothing is written.
        Dim arw() = buf1st.Distinct().ToArray()
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = ListBox4.Items.Count + 2
        Using writer As New StreamWriter(Output_fileName3, False, System.Text.Encoding.Default)
            For ii = 0 To arw.GetUpperBound(0) - 1
                ' The first ListBox4 line whose call, band, mode and last field rebuild the key is
                ' written, then the scan stops. With the ordering described where those lines are
                ' built, it is the latest confirmed QSO for the key when one exists, otherwise the
                ' worked line.
                For jj = 0 To ListBox4.Items.Count - 1
                    Dim sp3() As String = {","}
                    Dim astr As String = ListBox4.Items.Item(jj).ToString
                    Dim b() As String = astr.Split(sp3, StringSplitOptions.None)
                    If arw(ii) = b(0) & "," & b(4) & "," & b(5) & "," & b(6) Then
                        If b(1) = "1" Then
                            buf1 = "C"
                        Else
                            buf1 = "W"
                        End If
                        ' The eight-digit YYYYMMDD date becomes YYYY/MM/DD; the output line is
                        ' call, date, band, mode, C or W, entity.
                        buf2 = Microsoft.VisualBasic.Left(b(3), 4) & "/" & Mid(b(3), 5, 2) & "/" & Mid(b(3), 7, 2)
                        buf = b(0) & "," & buf2 & "," & b(4) & "," & b(5) & "," & buf1 & "," & b(6)
                        writer.WriteLine(buf)
                        Exit For
                    End If
                Next jj
                ProgressBar1.Value = ii + 1
            Next ii
        End Using
        ProgressBar1.Value = 1
        Label2.Text = " 6 / 7"
        Label2.Refresh()
        ' The same distinct-key pass is repeated for the digital lists, whose mode field is the
        ' exact digital mode rather than Digi.
        Dim buf2nd(ListBox5.Items.Count) As String
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = ListBox5.Items.Count + 2
        For jj = 0 To ListBox5.Items.Count - 1
            buf2nd(jj) = ListBox5.Items.Item(jj).ToString
            ProgressBar1.Value = jj + 1
        Next
        Label2.Text = " 7 / 7"
        Label2.Refresh()
        Dim arw2() = buf2nd.Distinct().ToArray()
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = ListBox6.Items.Count + 2
        Using writer As New StreamWriter(Output_fileName4, False, System.Text.Encoding.Default)
            For ii = 0 To arw2.GetUpperBound(0) - 1
                For jj = 0 To ListBox6.Items.Count - 1
                    Dim sp4() As String = {","}
                    Dim astr As String = ListBox6.Items.Item(jj).ToString
                    Dim b() As String = astr.Split(sp4, StringSplitOptions.None)
                    If arw2(ii) = b(0) & "," & b(4) & "," & b(5) & "," & b(6) Then
                        If b(1) = "1" Then
                            buf1 = "C"
                        Else
                            buf1 = "W"
                        End If
                        buf2 = Microsoft.VisualBasic.Left(b(3), 4) & "/" & Mid(b(3), 5, 2) & "/" & Mid(b(3), 7, 2)
                        buf = b(0) & "," & buf2 & "," & b(4) & "," & b(5) & "," & buf1 & "," & b(6)
                        writer.WriteLine(buf)
                        Exit For
                    End If
                Next jj
                ProgressBar1.Value = ii + 1
            Next ii
        End Using
        ProgressBar1.Value = 1

        Label2.Text = "終了"
        Label2.ForeColor = Color.Blue

    End Sub

    ''' <summary>
    ''' Skips the first line as a header, then reads each comma-separated line as field 0 entity,
    ''' field 1 code and field 3 entity name, so each line needs at least four fields. The lists and
    ''' the label columns of both arrays are filled at the same index, EntryCounter. The code is
    ''' stored untrimmed, so get_code must match it exactly.
    ''' </summary>
    Private Sub read_ctydat2thwcode_mas_sub()
        '  ctydat2thwcode.mas を読み込む
        fileName10 = strPath + "ctydat2thwcode.mas"
        Dim reader = New StreamReader(fileName10, System.Text.Encoding.Default)
        EntryCounter = 0
        tmp = reader.ReadLine
        ' Peek is checked before each read, so reading stops at end of file; a file with only the
        ' header line gives no rows.
        While reader.Peek <> -1
            tmp = reader.ReadLine
            Dim sp() As String = {","}
            Dim bbuf() As String = tmp.Split(sp, System.StringSplitOptions.None)

            ctydat2thwcode_mas_ary_code.Add(bbuf(1))
            ctydat2thwcode_mas_ary_entity.Add(Trim(bbuf(0)))
            band_mode_WC_ary(EntryCounter, 0) = bbuf(1)      ' code
            band_mode_WC_ary(EntryCounter, 1) = Trim(bbuf(0))  ' entity
            band_mode_WC_ary(EntryCounter, 2) = Trim(bbuf(3))  ' entity_name
            band_mode_WC_Digi_ary(EntryCounter, 0) = bbuf(1)      ' code
            band_mode_WC_Digi_ary(EntryCounter, 1) = Trim(bbuf(0)) ' entity
            band_mode_WC_Digi_ary(EntryCounter, 2) = Trim(bbuf(3))   ' entity_name

            ' The tally cells of each new row start empty, because read_adif_sub writes W only
            ' into an empty cell.
            For i = 3 To 33
                band_mode_WC_ary(EntryCounter, i) = ""
            Next i
            For i = 3 To 43
                band_mode_WC_Digi_ary(EntryCounter, i) = ""
            Next i
            EntryCounter = EntryCounter + 1

        End While
        reader.Close()
        FileClose(fileNo11)

    End Sub

    ''' <summary>
    ''' Output names come from the chosen file name with .adi replaced case-insensitively, and are
    ''' placed in strPath rather than beside the input. For log.adi the outputs are log_wc.csv,
    ''' log_wc_digi.csv, log_wc_QSOs.csv and log_wc_digi_QSOs.csv. Cancelling the dialog leaves the
    ''' earlier names and menu state as they were.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        '   [ 開く ]
        '   ADIF ファイルを指定 
        'Set OpenFileDialog の初期設定
        Dim OpenFileDialog1 As New OpenFileDialog
        Dim SelectedFileName As String
        With OpenFileDialog1
            .InitialDirectory = "C:\Hamlog\" '初期表示ディレクトリ指定
            .Filter = "Hamlog ADIF files (*.adi)|*.adi"
            .FilterIndex = 1
            .RestoreDirectory = True
            'ファイルダイアログを表示する
            If .ShowDialog() = DialogResult.OK Then
                Input_fileName = .FileName
                SelectedFileName = Path.GetFileName(Input_fileName)
                buf1 = Replace(SelectedFileName, ".adi", "_wc.csv", Compare:=CompareMethod.Text)
                buf2 = Replace(SelectedFileName, ".adi", "_wc_digi.csv", Compare:=CompareMethod.Text)
                buf3 = Replace(SelectedFileName, ".adi", "_wc_QSOs.csv", Compare:=CompareMethod.Text)
                buf4 = Replace(SelectedFileName, ".adi", "_wc_digi_QSOs.csv", Compare:=CompareMethod.Text)
                Output_fileName1 = strPath + buf1
                Output_fileName2 = strPath + buf2
                Output_fileName3 = strPath + buf3
                Output_fileName4 = strPath + buf4
                Label4.Text = Input_fileName
                Label6.Text = Output_fileName1
                Label8.Text = Output_fileName2
                ConvToolStripMenuItem.Enabled = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' The form is disabled while read_adif_sub runs, so no menu can start another action mid-run;
    ''' both display menus are enabled afterwards whether or not output files were written.
    ''' </summary>
    Private Sub ConvToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvToolStripMenuItem.Click
        '   [ 変換 ]
        Me.Enabled = False
        Call read_adif_sub()
        DispToolStripMenuItem.Enabled = True
        Disp2ToolStripMenuItem.Enabled = True
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Form3 is shown modally with this form as owner, and disposed once it closes.
    ''' </summary>
    Private Sub DispToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DispToolStripMenuItem.Click
        '   [ 表示 ]
        'Form3 へ
        Dim f3 As New Form3
        f3.ShowDialog(Me)
        f3.Dispose()

    End Sub


    ''' <summary>
    ''' Walks the folder and every subfolder, adding each file whose path contains _wc.csv to
    ''' ListBox1 and counting it in fpp. Digital results do not match, since _wc_digi.csv does not
    ''' contain _wc.csv. The counter is only increased, so the caller resets it first.
    ''' </summary>
    Private Sub GetAllFiles(ByVal sourDirectory As String)
        Dim sourDir As String = sourDirectory
        ' The separator is added so the joined path is well formed whether or not the argument
        ' ends in a backslash.
        If Not sourDir.EndsWith("\") Then sourDir += "\"
        For Each strFile As String In Directory.GetFiles(sourDirectory)
            buf = sourDir + Path.GetFileName(strFile)
            If InStr(buf, "_wc.csv") > 0 Then
                ListBox1.Items.Add(sourDir + Path.GetFileName(strFile))
                fpp = fpp + 1
            End If
        Next strFile
        For Each strFile As String In Directory.GetDirectories(sourDirectory)
            GetAllFiles(strFile)
        Next strFile
    End Sub

    ''' <summary>
    ''' Same recursive walk for files whose path contains _wc_digi.csv, adding them to ListBox2 and
    ''' counting them in fpp2.
    ''' </summary>
    Private Sub GetAllFiles2(ByVal sourDirectory As String)
        Dim sourDir As String = sourDirectory
        If Not sourDir.EndsWith("\") Then sourDir += "\"
        For Each strFile As String In Directory.GetFiles(sourDirectory)
            buf2 = sourDir + Path.GetFileName(strFile)
            If InStr(buf2, "_wc_digi.csv") > 0 Then
                ListBox2.Items.Add(sourDir + Path.GetFileName(strFile))
                fpp2 = fpp2 + 1
            End If
        Next strFile
        For Each strFile As String In Directory.GetDirectories(sourDirectory)
            GetAllFiles2(strFile)
        Next strFile
    End Sub

    ''' <summary>
    ''' Form4 is shown modally with this form as owner, and disposed once it closes.
    ''' </summary>
    Private Sub Disp2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Disp2ToolStripMenuItem.Click
        '   [ 表示2 ]
        'Form4 へ
        Dim f4 As New Form4
        f4.ShowDialog(Me)
        f4.Dispose()
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        '   [ 説明 ]
        Dim strArray() As String = _
          {"***   ソフトの説明   ***" _
           , "" _
           , "Hamlog のメニューの「検索」「複合条件検索と印刷」" _
           , "「出力先　ADIF ファイル」で出力した　＊.adi ファイルから" _
           , "各 DXCC Entiy 毎のバンド、モード毎の WKD , CFM を集計します。" _
           , "" _
           , "出力ファイルの説明" _
           , "＊_wc.csv      DXCC Entiy 毎のバンド、モード毎の WKD , CFM 状況。" _
           , "　　              CW , SSB 以外は Digi として処理しています。" _
           , "＊_wc_QSOs.csv  　　集計したデータの内訳です。" _
           , "" _
           , "＊_wc_digi.csv   　　   FT8 , JT65 , JT9 , T10 のみを抽出しています。" _
           , "＊_wc_digi_QSOs.csv  集計したデータの内訳です。" _
           , "" _
           , "メニューの [ 表示１ ] は　＊_wc.csv を表示します。" _
           , "メニューの [ 表示２ ] は　＊_wc_digi.csv を表示します。" _
           , "" _
           , "[ 表示１ ] [ 表示２ ] は処理直後で無くてもファイルがあれば表示可能です。" _
           , "" _
           , "***  操作方法   ***" _
           , "メニューの [ 開く ] をクリックして Hamlog からの ADIF ファイルを指定します。" _
           , "メニューの [ 変換 ] をクリックして処理を開始します。" _
           , "入力ファイルのサイズにより処理時間が多く掛かります。" _
           , "変換処理が終了したらメニューの [ 表示１ ] か [ 表示２ ] をクリックして下さい。" _
           }
        ' The help lines are joined with CRLF into one message box text.
        buf = ""
        For i = 0 To strArray.GetUpperBound(0)
            buf = buf + strArray(i) + vbCrLf
        Next i
        MessageBox.Show(buf)
    End Sub

End Class
