' A Windows form that shows a result grid from a "_wc_digi.csv" file. Each row is an entity, with
' one column for each band and mode pair. Clicking a cell lists the matching QSO lines from the
' companion "_wc_digi_QSOs.csv". If no file name is already set, the form searches strPath
' recursively for candidate files and lists them, and picking one loads it. The QSO lines must be
' loaded into qso_data_ary2 before disp_csv_sub2 fills the grid and before any click lookup.
' Window position and size are kept in an ini file under strPath.
Imports System.IO

Public Class Form4
    ''' <summary>
    ''' DS holds a single table, TB. TB gets its columns and rows in disp_csv_sub2 and is bound to
    ''' DataGridView1.
    ''' </summary>
    Dim DS As New DataSet
    Dim TB As DataTable = DS.Tables.Add()
    ''' <summary>
    ''' These hold the cell last clicked. The _mae pair keeps the previous selection so
    ''' DataGridView1_sub can reset that column's colour.
    ''' </summary>
    Dim RowIndex_fp As Integer
    Dim ColumnIndex_fp As Integer
    Dim RowIndex_fp_mae As Integer
    Dim ColumnIndex_fp_mae As Integer

    ''' <summary>
    ''' Calls the base painter with the complement of the Focus flag, so every paint part except the
    ''' focus rectangle is drawn, whatever paintParts was passed in.
    ''' </summary>
    Public Class dgvRowHeaderCell : Inherits DataGridViewRowHeaderCell
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not System.Windows.Forms.DataGridViewPaintParts.Focus)
        End Sub
    End Class

    ''' <summary>
    ''' Does the same for column headers: everything except the focus rectangle is painted.
    ''' </summary>
    Public Class dgvColumnHeaderCell : Inherits DataGridViewColumnHeaderCell
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not System.Windows.Forms.DataGridViewPaintParts.Focus)
        End Sub
    End Class

    ''' <summary>
    ''' Position is restored only when the ini file exists. Val turns each stored string into a
    ''' number, and text that is not numeric becomes 0.
    ''' </summary>
    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If IO.File.Exists(strPath & "BravaNo_Form4_posi.ini") Then
            Call load_posi_Form4()
            Me.Top = Val(Form4_Top)
            Me.Left = Val(Form4_Left)
            Me.Height = Val(Form4_Height)
            Me.Width = Val(Form4_Width)
        End If

        Me.Text = " 表示２"

        Call DGVClear(DataGridView1)

        ' A blank Output_fileName2 means no file was handed over, so the user must pick one from
        ' the search results.
        If Trim(Output_fileName2) = "" Then

            'オリジナルのファイル名がない場合
            fpp2 = 0
            Call GetAllFiles2(strPath)

            ' The list is shown only when the search found at least one match.
            If fpp2 > 0 Then
                ListBox1.Visible = True
            End If

        Else

            qso_data_ary2.Clear()
            ' The QSO file name comes from the grid file name, for example "abc_wc_digi.csv"
            ' becomes "abc_wc_digi_QSOs.csv". Each of its lines is stored unchanged for the click
            ' lookup.
            Output_fileName_4 = Replace(Output_fileName2, "_wc_digi.csv", "_wc_digi_QSOs.csv")

            ListBox1.Visible = False
            Me.Text = " " & Output_fileName2

            Dim sr As New IO.StreamReader(Output_fileName_4, System.Text.Encoding.Default)
            Do While sr.Peek() <> -1

                tmp = sr.ReadLine()

                qso_data_ary2.Add(tmp)

            Loop
            sr.Close()

            Call disp_csv_sub2()

        End If

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, files first and then each subdirectory. fpp2 accumulates across
    ''' the recursion, so the caller must reset it to 0 first.
    ''' </summary>
    Private Sub GetAllFiles2(ByVal sourDirectory As String)
        Dim buf As String 'フォルダパス名を表す
        Dim files As String() = System.IO.Directory.GetFiles(sourDirectory)
        Dim dirPath As String = sourDirectory

        ' Adds a trailing backslash so the directory and file name join into a valid path.
        If Not dirPath.EndsWith("\") Then dirPath = dirPath & "\"

        For Each buf In files
            'ファイルの一覧を取得し、一覧を表示する
            buf2 = dirPath & System.IO.Path.GetFileName(buf)

            ' InStr matches the text anywhere in the path, so "x_wc_digi.csv.bak" is listed too.
            ' "x_wc_digi_QSOs.csv" is not, because it does not contain "_wc_digi.csv".
            If InStr(buf2, "_wc_digi.csv") > 0 Then

                'outファイルのリストに追加
                ListBox1.Items.Add(dirPath & System.IO.Path.GetFileName(buf))
                fpp2 = fpp2 + 1

            End If

        Next buf

        For Each buf In System.IO.Directory.GetDirectories(sourDirectory)
            'フォルダを取得し、再帰処理する
            GetAllFiles2(buf)

        Next buf

    End Sub


    ''' <summary>
    ''' Input reads the file one comma-delimited field at a time. Each "Key=Value" line has its key
    ''' prefix stripped by Replace. A key absent from the file leaves its variable unchanged.
    ''' </summary>
    Private Sub load_posi_Form4()

        fileName5 = strPath & "BravaNo_Form4_posi.ini"

        FileOpen(fileNo5, fileName5, OpenMode.Input)

        Do Until EOF(fileNo5)
            Input(fileNo5, tmp)
            If InStr(tmp, "Form4_Top=") > 0 Then Form4_Top = Replace(tmp, "Form4_Top=", "")
            If InStr(tmp, "Form4_Left=") > 0 Then Form4_Left = Replace(tmp, "Form4_Left=", "")
            If InStr(tmp, "Form4_Height=") > 0 Then Form4_Height = Replace(tmp, "Form4_Height=", "")
            If InStr(tmp, "Form4_Width=") > 0 Then Form4_Width = Replace(tmp, "Form4_Width=", "")
        Loop

        FileClose(fileNo5)

    End Sub


    ''' <summary>
    ''' Overwrites the ini file with four "Key=Value" lines, the same format load_posi_Form4 reads
    ''' back.
    ''' </summary>
    Private Sub save_posi_Form4()
        Form4_Top = Me.Top.ToString
        Form4_Left = Me.Left.ToString
        Form4_Height = Me.Height.ToString
        Form4_Width = Me.Width.ToString

        fileName5 = strPath & "BravaNo_Form4_posi.ini"

        FileOpen(fileNo5, fileName5, OpenMode.Output)

        PrintLine(fileNo5, "Form4_Top=" & Form4_Top)
        PrintLine(fileNo5, "Form4_Left=" & Form4_Left)
        PrintLine(fileNo5, "Form4_Height=" & Form4_Height)
        PrintLine(fileNo5, "Form4_Width=" & Form4_Width)

        FileClose(fileNo5)

    End Sub

    ''' <summary>
    ''' Resets columns, binding and styles only when the grid has rows, so an empty grid is left
    ''' untouched.
    ''' </summary>
    Private Sub DGVClear(ByVal dgv As DataGridView)

        With dgv
            If .Rows.Count > 0 Then

                '列の設定を解除
                .Columns.Clear()

                'データソースの解除
                .DataSource = Nothing

                '列のスタイルを解除
                .DefaultCellStyle = Nothing

                '行ヘッダーのスタイルを解除
                .RowHeadersDefaultCellStyle = Nothing
                .RowHeadersVisible = True
                .RowTemplate.Height = 21

                '列ヘッダーのスタイルを解除
                .ColumnHeadersDefaultCellStyle = Nothing
                .ColumnHeadersVisible = True

                .ColumnHeadersHeight = 23

                '左上角のヘッダーセル
                .TopLeftHeaderCell = Nothing

                '微妙に変わるセル背景色
                .AlternatingRowsDefaultCellStyle = Nothing

                'DataGridViewの枠線の種類
                .AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.Single

                'DataGridViewの枠線の色を変える
                .GridColor = SystemColors.ControlDark

                .Refresh()

            End If
        End With

    End Sub

    ''' <summary>
    ''' Builds 42 string columns: Entity, Entity Name, then 10 bands times 4 modes. It loads the
    ''' grid file into TB and sizes the columns. The grid stays hidden while it is rebuilt.
    ''' </summary>
    Private Sub disp_csv_sub2()

        DataGridView1.DataSource = TB
        DataGridView1.Visible = False

        DataGridView1.DefaultCellStyle.Font = New Font("MSゴシック", 9)

        Call DGVClear(DataGridView1)

        ' Unbinds a second time when more than two rows remain after DGVClear.
        If DataGridView1.Rows.Count > 2 Then
            DataGridView1.Columns.Clear()
            DataGridView1.DataSource = Nothing
            DataGridView1.Refresh()
        End If

        ' Width 60 is for the entity code, 140 for the name, and 33 for each of the 40 band and
        ' mode columns. Only indices 0 to 41 are used.
        Dim colw(44) As Integer
        colw(0) = 60
        colw(1) = 140
        For k As Integer = 2 To 41
            colw(k) = 33
        Next k

        TB.Columns.Add("Entity", Type.GetType("System.String"))
        TB.Columns.Add("Entity Name", Type.GetType("System.String"))

        TB.Columns.Add("1.9 FT8", Type.GetType("System.String"))
        TB.Columns.Add("1.9 JT9", Type.GetType("System.String"))
        TB.Columns.Add("1.9 JT65", Type.GetType("System.String"))
        TB.Columns.Add("1.9 T10", Type.GetType("System.String"))

        TB.Columns.Add("3.5 FT8", Type.GetType("System.String"))
        TB.Columns.Add("3.5 JT9", Type.GetType("System.String"))
        TB.Columns.Add("3.5 JT65", Type.GetType("System.String"))
        TB.Columns.Add("3.5 T10", Type.GetType("System.String"))

        TB.Columns.Add("7   FT8", Type.GetType("System.String"))
        TB.Columns.Add("7   JT9", Type.GetType("System.String"))
        TB.Columns.Add("7   JT65", Type.GetType("System.String"))
        TB.Columns.Add("7   T10", Type.GetType("System.String"))

        TB.Columns.Add("10  FT8", Type.GetType("System.String"))
        TB.Columns.Add("10  JT9", Type.GetType("System.String"))
        TB.Columns.Add("10  JT65", Type.GetType("System.String"))
        TB.Columns.Add("10  T10", Type.GetType("System.String"))

        TB.Columns.Add("14  FT8", Type.GetType("System.String"))
        TB.Columns.Add("14  JT9", Type.GetType("System.String"))
        TB.Columns.Add("14  JT65", Type.GetType("System.String"))
        TB.Columns.Add("14  T10", Type.GetType("System.String"))

        TB.Columns.Add("18  FT8", Type.GetType("System.String"))
        TB.Columns.Add("18  JT9", Type.GetType("System.String"))
        TB.Columns.Add("18  JT65", Type.GetType("System.String"))
        TB.Columns.Add("18  T10", Type.GetType("System.String"))

        TB.Columns.Add("21  FT8", Type.GetType("System.String"))
        TB.Columns.Add("21  JT9", Type.GetType("System.String"))
        TB.Columns.Add("21  JT65", Type.GetType("System.String"))
        TB.Columns.Add("21  T10", Type.GetType("System.String"))

        TB.Columns.Add("24  FT8", Type.GetType("System.String"))
        TB.Columns.Add("24  JT9", Type.GetType("System.String"))
        TB.Columns.Add("24  JT65", Type.GetType("System.String"))
        TB.Columns.Add("24  T10", Type.GetType("System.String"))

        TB.Columns.Add("28  FT8", Type.GetType("System.String"))
        TB.Columns.Add("28  JT9", Type.GetType("System.String"))
        TB.Columns.Add("28  JT65", Type.GetType("System.String"))
        TB.Columns.Add("28  T10", Type.GetType("System.String"))

        TB.Columns.Add("50  FT8", Type.GetType("System.String"))
        TB.Columns.Add("50  JT9", Type.GetType("System.String"))
        TB.Columns.Add("50  JT65", Type.GetType("System.String"))
        TB.Columns.Add("50  T10", Type.GetType("System.String"))

        DataGridView1.RowHeadersVisible = False

        If IO.File.Exists(Output_fileName2) Then

            Dim line0(41) As String

            ' The first two lines are skipped as headers. Every later line must have at least 42
            ' comma-separated fields, or r(ip) raises an exception. Extra fields are ignored.
            Using sr2 As New IO.StreamReader(Output_fileName2, System.Text.Encoding.Default)

            tmp = sr2.ReadLine()
            tmp = sr2.ReadLine()

            Do While sr2.Peek() <> -1

                tmp = sr2.ReadLine()

                Dim sp As String() = New String(0) {","}
                Dim r As String() = tmp.Split(sp, System.StringSplitOptions.None)

                For ip As Integer = 0 To 41
                    ' Each value gets a leading space. The click handler trims it off again before
                    ' matching the entity.
                    line0(ip) = " " & r(ip)
                Next ip

                ' line0 is reused for every row. Rows.Add copies its values into a new DataRow.
                TB.Rows.Add(line0)

            Loop
            End Using

            ' Rebinding makes the grid regenerate its 42 columns before the widths are set by
            ' index.
            DataGridView1.DataSource = Nothing
            DataGridView1.DataSource = TB

            For i As Integer = 0 To 41
                DataGridView1.Columns(i).Width = colw(i)
            Next i

        End If

        DataGridView1.Visible = True

    End Sub


    ''' <summary>
    ''' Keeps the grid 40 pixels narrower and 100 pixels shorter than the form.
    ''' </summary>
    Private Sub Form4_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        With DataGridView1
            .Width = Me.Width - 40
            .Height = Me.Height - 100
        End With
    End Sub

    ''' <summary>
    ''' Saves the current position before closing, so the next Load restores it.
    ''' </summary>
    Private Sub BackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackToolStripMenuItem.Click
        Form4_Top = Me.Top
        Form4_Left = Me.Left
        Form4_Height = Me.Height
        Form4_Width = Me.Width
        Call save_posi_Form4()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves the position on every close, including the window's close box. The close is not
    ''' cancelled.
    ''' </summary>
    Private Sub Form4_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form4_Top = Me.Top
        Form4_Left = Me.Left
        Form4_Height = Me.Height
        Form4_Width = Me.Width
        Call save_posi_Form4()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Does the same as the file branch of Form4_Load, but takes the file from the clicked list
    ''' entry. A blank entry is ignored.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        If Trim(ListBox1.SelectedItem.ToString) = "" Then
        Else
            Output_fileName2 = ListBox1.SelectedItem.ToString

            qso_data_ary2.Clear()
            Output_fileName_4 = Replace(Output_fileName2, "_wc_digi.csv", "_wc_digi_QSOs.csv")

            ListBox1.Visible = False
            Me.Text = " " & Output_fileName2

            Dim sr3 As New IO.StreamReader(Output_fileName_4, System.Text.Encoding.Default)
            Do While sr3.Peek() <> -1
                tmp = sr3.ReadLine()

                qso_data_ary2.Add(tmp)

            Loop
            sr3.Close()

            Call disp_csv_sub2()
        End If

    End Sub

    ''' <summary>
    ''' Turns the clicked column header into a band and mode, then collects the QSO lines for that
    ''' entity, band and mode into one message box.
    ''' </summary>
    Private Sub DataGridView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseClick

        Dim sp As String()

        Dim qq As Integer

        If DataGridView1.CurrentCell Is Nothing Then Exit Sub

        RowIndex_fp = DataGridView1.CurrentCell.RowIndex
        ColumnIndex_fp = DataGridView1.CurrentCell.ColumnIndex

        entity_ = Trim(DataGridView1.Item(0, RowIndex_fp).Value.ToString)

        band_mode = Trim(DataGridView1.Columns(ColumnIndex_fp).HeaderCell.Value)
        ' The double-space Replace is run twice to fold the padded headers. For example, "7   FT8"
        ' with three spaces becomes "7  FT8", then "7 FT8", which splits into "7" and "FT8".
        band_mode = Replace(band_mode, "  ", " ")
        band_mode = Replace(band_mode, "  ", " ")

        sp = New String(0) {" "}
        Dim r4() As String = band_mode.Split(sp, System.StringSplitOptions.None)

        ' The "Entity" header splits into a single part, so clicking that column shows nothing.
        If r4.GetUpperBound(0) < 1 Then Exit Sub

        band_adi = r4(0)
        mode_adi = r4(1)

        ' Maps the header's MHz figure to the band name used in the QSO file, for example "3.5" to
        ' "80m".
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

        bbuf = ""

        For qq = 0 To qso_data_ary2.Count - 1

            buf = qso_data_ary2.Item(qq)

            sp = New String(0) {","}
            ' Each QSO line needs at least six fields. Field 5 is compared with the entity, 2 with
            ' the band and 3 with the mode.
            Dim r() As String = buf.Split(sp, System.StringSplitOptions.None)

            buf0 = r(0)
            buf1 = r(1)
            buf2 = r(2)
            buf3 = r(3)
            buf4 = r(4)
            ' Status letters are expanded, so "C" becomes "CFM" and "W" becomes "WKD". Because
            ' "CFM" contains no W, the second Replace cannot alter the first one's result.
            buf4 = Replace(buf4, "C", "CFM")
            buf4 = Replace(buf4, "W", "WKD")
            buf5 = r(5)

            ' The comparison joins the fields with underscores. A QSO "JA,...,40m,FT8" under
            ' entity "JA" therefore matches key "JA_40m_FT8" and adds "field0_field1_status" to
            ' the list.
            If buf5 & "_" & buf2 & "_" & buf3 = entity_ & "_" & freq_adi & "_" & mode_adi Then
                bbuf = bbuf & buf0 & "_" & buf1 & "_" & buf4 & vbCrLf
            End If

        Next qq

        ttmp = entity_ & " " & freq_adi & " " & mode_adi
        MessageBox.Show(bbuf, ttmp)

    End Sub

    ''' <summary>
    ''' Clears the previous column to white, paints the current column light green and the current
    ''' row yellow. The loops expect rows 0 to 338 to exist. The current indices are then stored as
    ''' the previous ones for the next call.
    ''' </summary>
    Private Sub DataGridView1_sub()

        RowIndex_fp = DataGridView1.CurrentCell.RowIndex
        ColumnIndex_fp = DataGridView1.CurrentCell.ColumnIndex

        For i As Integer = 0 To 338

            DataGridView1.Rows(i).Cells(ColumnIndex_fp_mae).Style.BackColor = Color.White

        Next i

        For i As Integer = 0 To 338

            DataGridView1.Rows(i).Cells(ColumnIndex_fp).Style.BackColor = Color.LightGreen

        Next i

        DataGridView1.Rows(RowIndex_fp).DefaultCellStyle.BackColor = Color.Yellow

        RowIndex_fp_mae = RowIndex_fp
        ColumnIndex_fp_mae = ColumnIndex_fp

    End Sub


    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click

        ' Fourteen help lines, indices 0 to 13, are joined with CRLF and shown in one message box.
        Dim help(30) As String
        help(0) = "***  操作方法   ***"
        help(1) = ""
        help(2) = "[ 変換 ] 処理を終了直後では直ぐに ＊_wc_digi.csv の内容が表示されます。"
        help(3) = ""
        help(4) = "[ 変換 ] 処理をしていない時には"
        help(5) = "変換処理済の ＊_wc_digi.csv を探してあればリストに表示されます。"
        help(6) = "複数のファイルがある時にはマウスでクリックして選択して下さい。"
        help(7) = ""
        help(8) = "表示されている W は WKD ,  C は CFM を意味します。"
        help(9) = ""
        help(10) = "W , C のあるセルをクリックとＱＳＯデータの内訳が表示されます。"
        help(11) = ""
        help(12) = "表示されたウインドウの [ OK ] をクリックしないと次には進めません。"
        help(13) = ""

        buf = ""
        For i As Integer = 0 To 13

            buf = buf & help(i) & vbCrLf
        Next i

        MessageBox.Show(buf)

    End Sub

End Class
