' Shows a converted "_wc.csv" summary as a grid with one row per entity and a column for each band
' and mode pair, and lists a breakdown of the matching QSO lines when a cell is clicked. On load
' the form either opens the file already named in Output_fileName1 or searches strPath recursively
' and offers every "_wc.csv" it finds in ListBox1. Both paths read the sibling "_wc_QSOs.csv" into
' qso_data_ary before disp_csv_sub fills TB, because the click handler reads that list. The
' window's position and size are saved to an ini file on close and restored on the next load.
Imports System.IO
Imports System.Text
Public Class Form3

    ''' <summary>
    ''' DS only owns TB, and TB is the table the grid is bound to in disp_csv_sub.
    ''' </summary>
    Dim DS As New DataSet
    Dim TB As DataTable = DS.Tables.Add
    ''' <summary>
    ''' Row and column of the last clicked cell, set in DataGridView1_CellContentClick.
    ''' </summary>
    Dim RowIndex_fp As Integer
    Dim ColumnIndex_fp As Integer

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '   BravaNo_Form3_posi.ini があった時
        If System.IO.File.Exists(strPath + "BravaNo_Form3_posi.ini") = True Then
            ' The file is read only when it exists, so a first run keeps the designer's position
            ' and size; Val turns the text values into numbers.
            load_posi_Form3()
            Me.Top = Val(Form3_Top)
            Me.Left = Val(Form3_Left)
            Me.Height = Val(Form3_Height)
            Me.Width = Val(Form3_Width)
        End If
        Me.Text = " 表示１"

        DGVClear(DataGridView1)

        ' An empty name means no conversion has just run, so the user must pick a file from the
        ' search results instead.
        If Trim(Output_fileName1) = "" Then
            ' fpp counts the matches made by GetAllFiles, and the list is shown only if at least
            ' one was found.
            fpp = 0
            GetAllFiles(strPath)
            If fpp > 0 Then
                ListBox1.Visible = True
            End If
        Else
            ' The QSO file sits next to the summary, for example "abc_wc.csv" gives
            ' "abc_wc_QSOs.csv".
            Output_fileName_3 = Replace(Output_fileName1, "_wc.csv", "_wc_QSOs.csv")

            ListBox1.Visible = False
            Me.Text = " " + Output_fileName1
            qso_data_ary.Clear()
            ' Encoding.Default reads the file with the system's default code page.
            Dim ファイル As New StreamReader(Output_fileName_3, Encoding.Default)
            Do While ファイル.Peek <> -1
                tmp = ファイル.ReadLine  ' 行データを変数に格納
                qso_data_ary.Add(tmp)
            Loop
            ファイル.Close()

            ' qso_data_ary must be filled before the grid is shown, because clicks on it read that
            ' list.
            disp_csv_sub()
        End If

    End Sub

    ''' <summary>
    ''' Walks the given folder and all of its subfolders depth-first, adding each file whose path
    ''' contains "_wc.csv" to ListBox1 and counting it in fpp.
    ''' </summary>
    Private Sub GetAllFiles(ByVal sourDirectory As String)
        'ファイル一覧の取得  
        Dim files As String() = System.IO.Directory.GetFiles(sourDirectory)
        Dim folderPath As String = sourDirectory
        ' Adds a trailing backslash so that the folder and file name join into a full path.
        If folderPath.EndsWith("\") = False Then
            folderPath = folderPath + "\"
        End If
        For Each s As String In files
            'ファイル名の表示  
            buf = folderPath + System.IO.Path.GetFileName(s)
            ' InStr checks the whole path, so a folder name that contains "_wc.csv" also makes its
            ' files match.
            If InStr(buf, "_wc.csv") > 0 Then
                ListBox1.Items.Add(folderPath + System.IO.Path.GetFileName(s))
                fpp = fpp + 1
            End If
        Next

        'サブディレクトリ一覧の取得  
        Dim folders As String() = System.IO.Directory.GetDirectories(sourDirectory)
        For Each f As String In folders
            'ディレクトリの表示  
            GetAllFiles(f)
        Next
    End Sub

    Private Sub load_posi_Form3()
        fileName5 = strPath + "BravaNo_Form3_posi.ini"
        ' Input reads one comma-delimited field at a time, and each field is expected to be a
        ' "key=value" line written by save_posi_Form3.
        FileOpen(fileNo5, fileName5, OpenMode.Input)
        Do Until EOF(fileNo5)
            Input(fileNo5, tmp)
            ' The key prefix is stripped to leave the value; a key that is absent leaves the
            ' previous value in place.
            If InStr(tmp, "Form3_Top=") > 0 Then
                Form3_Top = Replace(tmp, "Form3_Top=", "")
            End If
            If InStr(tmp, "Form3_Left=") > 0 Then
                Form3_Left = Replace(tmp, "Form3_Left=", "")
            End If
            If InStr(tmp, "Form3_Height=") > 0 Then
                Form3_Height = Replace(tmp, "Form3_Height=", "")
            End If
            If InStr(tmp, "Form3_Width=") > 0 Then
                Form3_Width = Replace(tmp, "Form3_Width=", "")
            End If
        Loop
        FileClose(fileNo5)
    End Sub


    ''' <summary>
    ''' Output mode replaces the whole file with the four current values.
    ''' </summary>
    Private Sub save_posi_Form3()
        Form3_Top = Me.Top.ToString
        Form3_Left = Me.Left.ToString
        Form3_Height = Me.Height.ToString
        Form3_Width = Me.Width.ToString
        fileName5 = strPath + "BravaNo_Form3_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Output)
        PrintLine(fileNo5, "Form3_Top=" + Form3_Top)
        PrintLine(fileNo5, "Form3_Left=" + Form3_Left)
        PrintLine(fileNo5, "Form3_Height=" + Form3_Height)
        PrintLine(fileNo5, "Form3_Width=" + Form3_Width)
        FileClose(fileNo5)
    End Sub

    Private Sub DGVClear(ByVal dgv As DataGridView)
        ' The reset runs only when the grid has rows, so an empty grid keeps its current columns
        ' and styles.
        With dgv
            If .Rows.Count > 0 Then
                'DataSourceやColumnsをクリアする場合
                .Columns.Clear()
                .DataSource = Nothing

                'デフォルトのスタイルに戻したい場合
                .DefaultCellStyle = Nothing
                .RowHeadersDefaultCellStyle = Nothing
                .RowHeadersVisible = True
                .RowTemplate.Height = 21
                .ColumnHeadersDefaultCellStyle = Nothing
                .ColumnHeadersVisible = True
                .ColumnHeadersHeight = 23
                .TopLeftHeaderCell = Nothing
                .AlternatingRowsDefaultCellStyle = Nothing
                .AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.Single
                .GridColor = SystemColors.ControlDark

                .Refresh()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Binds TB to the grid, adds its 32 text columns, fills it from Output_fileName1 and then sets
    ''' the column widths; the grid stays hidden while this happens.
    ''' </summary>
    Private Sub disp_csv_sub()
        DataGridView1.DataSource = TB
        DataGridView1.Visible = False
        DataGridView1.DefaultCellStyle.Font = New Font("MSゴシック", 9)
        DGVClear(DataGridView1)
        ' After DGVClear, a grid that still has more than two rows is unbound and its columns are
        ' removed.
        If DataGridView1.Rows.Count > 2 Then
            DataGridView1.Columns.Clear()
            DataGridView1.DataSource = Nothing
            DataGridView1.Refresh()
        End If

        ' Indexes 0 to 31 are used: 60 for the entity, 140 for the name and 30 for each of the 30
        ' band and mode columns, 1100 pixels in all.
        Dim col_wid(34) As Integer
        col_wid(0) = 60
        col_wid(1) = 140

        For ii = 2 To 31
            col_wid(ii) = 30
        Next

        ' Two entity columns, then ten bands each with C, S and D, make the 32 columns that
        ' out_data fills.
        TB.Columns.Add("Entity", System.Type.GetType("System.String"))
        TB.Columns.Add("Entity Name", System.Type.GetType("System.String"))
        TB.Columns.Add("1.9 C", System.Type.GetType("System.String"))
        TB.Columns.Add("1.9 S", System.Type.GetType("System.String"))
        TB.Columns.Add("1.9 D", System.Type.GetType("System.String"))
        TB.Columns.Add("3.5 C", System.Type.GetType("System.String"))
        TB.Columns.Add("3.5 S", System.Type.GetType("System.String"))
        TB.Columns.Add("3.5 D", System.Type.GetType("System.String"))
        TB.Columns.Add(" 7  C", System.Type.GetType("System.String"))
        TB.Columns.Add(" 7  S", System.Type.GetType("System.String"))
        TB.Columns.Add(" 7  D", System.Type.GetType("System.String"))
        TB.Columns.Add("10  C", System.Type.GetType("System.String"))
        TB.Columns.Add("10  S", System.Type.GetType("System.String"))
        TB.Columns.Add("10  D", System.Type.GetType("System.String"))
        TB.Columns.Add("14  C", System.Type.GetType("System.String"))
        TB.Columns.Add("14  S", System.Type.GetType("System.String"))
        TB.Columns.Add("14  D", System.Type.GetType("System.String"))
        TB.Columns.Add("18  C", System.Type.GetType("System.String"))
        TB.Columns.Add("18  S", System.Type.GetType("System.String"))
        TB.Columns.Add("18  D", System.Type.GetType("System.String"))
        TB.Columns.Add("21  C", System.Type.GetType("System.String"))
        TB.Columns.Add("21  S", System.Type.GetType("System.String"))
        TB.Columns.Add("21  D", System.Type.GetType("System.String"))
        TB.Columns.Add("24  C", System.Type.GetType("System.String"))
        TB.Columns.Add("24  S", System.Type.GetType("System.String"))
        TB.Columns.Add("24  D", System.Type.GetType("System.String"))
        TB.Columns.Add("28  C", System.Type.GetType("System.String"))
        TB.Columns.Add("28  S", System.Type.GetType("System.String"))
        TB.Columns.Add("28  D", System.Type.GetType("System.String"))
        TB.Columns.Add("50  C", System.Type.GetType("System.String"))
        TB.Columns.Add("50  S", System.Type.GetType("System.String"))
        TB.Columns.Add("50  D", System.Type.GetType("System.String"))


        DataGridView1.RowHeadersVisible = False

        If System.IO.File.Exists(Output_fileName1) = True Then

            Dim out_data(31) As String

            Using wFile As New StreamReader(Output_fileName1, Encoding.Default)
            ' The first two lines of the file are skipped as headers.
            tmp = wFile.ReadLine        ' 行データを変数に格納
            tmp = wFile.ReadLine        ' 行データを変数に格納
            Do While wFile.Peek <> -1
                tmp = wFile.ReadLine  ' 行データを変数に格納

                Dim sp(0) As String
                sp(0) = ","
                ' Each data line must have at least 32 comma-separated fields, since fields 0 to
                ' 31 are read by index.
                Dim out As String() = tmp.Split(sp, System.StringSplitOptions.None)

                For i = 0 To 31
                    ' Each value gets a leading space, which the click handler removes again with
                    ' Trim.
                    out_data(i) = " " + out(i)
                Next

                TB.Rows.Add(out_data)

            Loop

            End Using

            ' Binding is reset so that the grid builds its columns from TB before the widths are
            ' set.
            DataGridView1.DataSource = Nothing
            DataGridView1.DataSource = TB

            For i = 0 To 31
                DataGridView1.Columns(i).Width = col_wid(i)
            Next


        End If

        DataGridView1.Visible = True
    End Sub


    Private Sub Form3_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        With DataGridView1
            ' Leaves a margin of 50 by 100 pixels, for example an 800 by 600 form gives a 750 by
            ' 500 grid.
            .Width = Me.Width - 50
            .Height = Me.Height - 100
        End With
    End Sub

    ''' <summary>
    ''' The position is saved before closing, so the next load restores it.
    ''' </summary>
    Private Sub BackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackToolStripMenuItem.Click
        Form3_Top = Me.Top
        Form3_Left = Me.Left
        Form3_Height = Me.Height
        Form3_Width = Me.Width
        save_posi_Form3()
        ' Close also raises FormClosing, which saves the position a second time.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Saves the position on every close, including the window's close box, before the form is
    ''' hidden.
    ''' </summary>
    Private Sub Form3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form3_Top = Me.Top
        Form3_Left = Me.Left
        Form3_Height = Me.Height
        Form3_Width = Me.Width
        save_posi_Form3()
        Me.Hide()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        ' Does the same work as the else branch of Form3_Load, using the path the user selected.
        If Trim(ListBox1.SelectedItem.ToString) <> "" Then
            Output_fileName1 = ListBox1.SelectedItem.ToString()
            qso_data_ary.Clear()

            Output_fileName_3 = Replace(Output_fileName1, "_wc.csv", "_wc_QSOs.csv")

            ListBox1.Visible = False
            Me.Text = " " + Output_fileName1
            Dim ファイル As New StreamReader(Output_fileName_3, Encoding.Default)
            Do While ファイル.Peek <> -1
                tmp = ファイル.ReadLine  ' 行データを変数に格納
                qso_data_ary.Add(tmp)
            Loop
            ファイル.Close()

            disp_csv_sub()
        End If

    End Sub

    ''' <summary>
    ''' Builds a key of entity, band and mode from the clicked cell and shows each QSO line that
    ''' matches it.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        RowIndex_fp = DataGridView1.CurrentCell.RowIndex
        ColumnIndex_fp = DataGridView1.CurrentCell.ColumnIndex

        ' Column 0 holds the entity of the clicked row.
        entity_ = Trim(DataGridView1.Item(0, RowIndex_fp).Value.ToString())
        band_mode = Trim(DataGridView1.Columns(ColumnIndex_fp).HeaderCell.Value)
        ' Two passes reduce runs of up to four spaces to one, for example " 7  C" trims to "7  C",
        ' then becomes "7 C" and splits into "7" and "C".
        band_mode = Replace(band_mode, "  ", " ")
        band_mode = Replace(band_mode, "  ", " ")
        Dim sp(0) As String
        sp(0) = " "
        Dim out As String() = band_mode.Split(sp, System.StringSplitOptions.None)

        ' A header with only one word, such as "Entity", gives one part, so the click is ignored.
        If out.GetUpperBound(0) < 1 Then Exit Sub

        band_adi = out(0)
        mode_adi = out(1)

        ' The band in the header is mapped to the band names used in the QSO file, for example "7"
        ' gives "40m" and "1.9" gives "160m".
        Select Case band_adi
            Case "1.9"
                freq_adi = "160m"
            Case "3.5"
                freq_adi = "80m"
            Case "7"
                freq_adi = "40m"
            Case "10"
                freq_adi = "30m"
            Case "14"
                freq_adi = "20m"
            Case "18"
                freq_adi = "17m"
            Case "21"
                freq_adi = "15m"
            Case "24"
                freq_adi = "12m"
            Case "28"
                freq_adi = "10m"
            Case "50"
                freq_adi = "6m"
        End Select

        Select Case mode_adi
            Case "C"
                mode_adi = "CW"
            Case "S"
                mode_adi = "SSB"
            Case "D"
                mode_adi = "Digi"
        End Select

        bbuf = ""
        For qq = 0 To qso_data_ary.Count - 1

            buf = qso_data_ary.Item(qq)

            sp(0) = ","
            ' The fields used are 0, 1 and 4 for the text shown and 5, 2 and 3 for the key; field
            ' 4 has "C" replaced by "CFM" and "W" by "WKD".
            out = buf.Split(sp, System.StringSplitOptions.None)
            buf0 = out(0)
            buf1 = out(1)
            buf2 = out(2)
            buf3 = out(3)
            buf4 = out(4)
            buf4 = Replace(buf4, "C", "CFM")
            buf4 = Replace(buf4, "W", "WKD")
            buf5 = out(5)


            ' A line matches when field 5, field 2 and field 3 equal the entity, band and mode,
            ' for example "DL_40m_CW".
            If buf5 + "_" + buf2 + "_" + buf3 = entity_ + "_" + freq_adi + "_" + mode_adi Then
                ' Each match adds one line made of field 0, field 1 and the status, joined by
                ' underscores.
                bbuf = bbuf + buf0 + "_" + buf1 + "_" + buf4 + vbCrLf

            End If
        Next
        ttmp = entity_ + " " + freq_adi + " " + mode_adi

        ' The message lists every match under a title such as "DL 40m CW", or is empty when
        ' nothing matches.
        MessageBox.Show(bbuf, ttmp)

    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        Dim help(30) As String

        help(0) = "***  操作方法   ***"
        help(1) = ""
        help(2) = "[ 変換 ] 処理を終了直後では直ぐに ＊_wc.csv の内容が表示されます。"
        help(3) = ""
        help(4) = "[ 変換 ] 処理をしていない時には"
        help(5) = "変換処理済の ＊_wc.csv を探してあればリストに表示されます。"
        help(6) = "複数のファイルがある時にはマウスでクリックして選択して下さい。"
        help(7) = ""
        help(8) = "表示されている W は WKD ,  C は CFM を意味します。"
        help(9) = ""
        help(10) = "W , C のあるセルをクリックとＱＳＯデータの内訳が表示されます。"
        help(11) = ""
        help(12) = "表示されたウインドウの [ OK ] をクリックしないと次には進めません。"
        help(13) = ""

        buf = ""
        ' Only the first 14 entries of help are used, joined with line breaks.
        For i = 0 To 13
            buf = buf + help(i) + vbCrLf
        Next
        MessageBox.Show(buf)


    End Sub
    ''' <summary>
    ''' Row header cell that paints every part except the content background, since Not clears only
    ''' that flag.
    ''' </summary>
    Class dgvRowHeaderCell
        Inherits DataGridViewRowHeaderCell
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
        End Sub
    End Class

    ''' <summary>
    ''' Column header cell with the same painting rule as dgvRowHeaderCell.
    ''' </summary>
    Class dgvColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
        End Sub
    End Class

End Class
