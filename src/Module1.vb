' Builds in-memory prefix tables from cty.dat and a master code file, then resolves a callsign to
' an entity and its code through shared module-level fields. read_cty_dat_sub must run first: it
' fills the length-bucketed prefix lists, the exact-callsign lists and the three master lists that
' get_nordarex_code_sub searches. A caller sets nordarex_call, then reads get_code, get_entity,
' entity_name, get_qth and get_code_flag. check_JA_DX_sub works the same way on calls_chk and
' leaves its result in MyCheck_fp. Scratch fields such as tmp, buf and index1 are shared by these
' routines, so their calls must not overlap.
Imports System.IO

Module Module1
    ''' <summary>
    ''' Ends with a backslash so every work file name below is built by plain concatenation, placing
    ''' all input, intermediate and output files beside the executable.
    ''' </summary>
    Public strPath As String = Application.StartupPath & "\"
    Public ver As String = "0.02"
    Public get_ver As String
    Public Hamlog_hdb_path As String
    Public input_adif_path As String

    ''' <summary>
    ''' These initialisers run when the module is first initialised and open nothing in between, so
    ''' the sixteen numbers are consecutive from FreeFile's value at that moment; a number must be
    ''' closed before it is opened again, as read_cty_dat_sub does with fileNo11.
    ''' </summary>
    Public fileNo1 As Integer = FreeFile()
    Public fileNo2 As Integer = FreeFile() + 1
    Public fileNo3 As Integer = FreeFile() + 2
    Public fileNo4 As Integer = FreeFile() + 3
    Public fileNo5 As Integer = FreeFile() + 4
    Public fileNo6 As Integer = FreeFile() + 5
    Public fileNo7 As Integer = FreeFile() + 6
    Public fileNo8 As Integer = FreeFile() + 7
    Public fileNo9 As Integer = FreeFile() + 8
    Public fileNo10 As Integer = FreeFile() + 9
    Public fileNo11 As Integer = FreeFile() + 10
    Public fileNo12 As Integer = FreeFile() + 11
    Public fileNo13 As Integer = FreeFile() + 12
    Public fileNo14 As Integer = FreeFile() + 13
    Public fileNo15 As Integer = FreeFile() + 14
    Public fileNo16 As Integer = FreeFile() + 15

    Public qso_data_ary As New List(Of String)()
    Public qso_data_ary2 As New List(Of String)()

    Public Form1_Top As String
    Public Form1_Left As String
    Public Form1_Height As String
    Public Form1_Width As String

    Public Form2_Top As String
    Public Form2_Left As String
    Public Form2_Height As String
    Public Form2_Width As String

    Public Form3_Top As String
    Public Form3_Left As String
    Public Form3_Height As String
    Public Form3_Width As String

    Public Form4_Top As String
    Public Form4_Left As String
    Public Form4_Height As String
    Public Form4_Width As String

    Public DelFileName As String

    Public Input_fileName As String
    Public Output_fileName1 As String
    Public Output_fileName2 As String
    Public Output_fileName3 As String
    Public Output_fileName4 As String

    Public Output_fileName_1 As String
    Public Output_fileName_2 As String
    Public Output_fileName_3 As String
    Public Output_fileName_4 As String

    Public fileName1 As String
    Public fileName2 As String
    Public fileName3 As String
    Public fileName4 As String
    Public fileName5 As String
    Public fileName6 As String
    Public fileName7 As String
    Public fileName8 As String
    Public fileName9 As String
    Public fileName10 As String
    Public fileName11 As String
    Public fileName12 As String
    Public fileName13 As String
    Public fileName14 As String
    Public fileName15 As String
    Public fileName16 As String

    Public call_adi As String
    Public date_adi As String
    Public band_adi As String
    Public mode_adi As String
    Public freq_adi As String

    Public QSL_rcvd_adi As String
    Public mode_adi2 As String

    Public header1 As String
    Public header2 As String

    Public band_mode As String

    Public tmp As String
    Public tmp1 As String
    Public tmp2 As String
    Public tmp3 As String
    Public tmp4 As String
    Public tmp5 As String
    Public ttmp As String
    Public ini_flag As Integer


    Public buf As String
    Public buf0 As String
    Public buf1 As String
    Public buf2 As String
    Public buf3 As String
    Public buf4 As String
    Public buf5 As String
    Public bbuf As String

    Public EntryCounter As Integer
    Public ParenPosition As Integer
    Public BracketPosition As Integer
    Public band_col As Integer
    Public mode_col As Integer
    Public digi_band_col As Integer
    Public digi_mode_col As Integer
    Public digi_flag As Integer

    Public fpp As Integer

    Public fpp2 As Integer
    Public ffp2 As Integer

    Public ffpp2 As Integer
    Public ffpp3 As Integer
    Public ffpp4 As Integer

    Public len_fp As Integer
    Public index As Integer
    Public index1 As Integer
    Public index2 As Integer
    Public index3 As Integer
    Public index_lotw As Integer
    Public index_nordarex As Integer

    Public buf_left As String
    Public buf_right As String
    Public len_left As Integer
    Public len_right As Integer

    Public iFind As Integer

    Public entity As String
    Public entity_name As String
    Public entity_ As String

    Public get_entity As String
    Public nordarex_call As String
    Public search_callsign As String

    Public get_qth As String
    Public get_code As String
    Public get_code_flag As Integer
    Public ary_entity_Unique_callsign_find_flag As Integer

    Public Button4_sub_flag As Integer

    ''' <summary>
    ''' Declared without a type, so it is Object and holds the Boolean result of each Like test.
    ''' </summary>
    Public MyCheck
    Public MyCheck_fp As Integer

    Public calls_chk As String

    ''' <summary>
    ''' Non-exact prefixes from cty.dat, one list per prefix length 1 to 6; each ary_entity_LenN
    ''' holds the primary prefix of the entity at the same index, so both lists of a pair are always
    ''' added to together.
    ''' </summary>
    Public ary_prefix_Len1 As New List(Of String)()
    Public ary_prefix_Len2 As New List(Of String)()
    Public ary_prefix_Len3 As New List(Of String)()
    Public ary_prefix_Len4 As New List(Of String)()
    Public ary_prefix_Len5 As New List(Of String)()
    Public ary_prefix_Len6 As New List(Of String)()

    Public ary_entity_Len1 As New List(Of String)()
    Public ary_entity_Len2 As New List(Of String)()
    Public ary_entity_Len3 As New List(Of String)()
    Public ary_entity_Len4 As New List(Of String)()
    Public ary_entity_Len5 As New List(Of String)()
    Public ary_entity_Len6 As New List(Of String)()

    ''' <summary>
    ''' Holds entity prefixes at the same index as the exact callsigns in
    ''' ary_prefix_Unique_callsign, which are the cty.dat aliases marked with '=' with the '='
    ''' removed.
    ''' </summary>
    Public ary_entity_Unique_callsign As New List(Of String)()
    Public ary_entity As New List(Of String)()
    Public ary_prefix_Unique_callsign As New List(Of String)()

    ''' <summary>
    ''' Columns 0, 1 and 3 of each ctydat2thwcode.mas row, kept as three lists indexed in step so
    ''' one row index reads all three.
    ''' </summary>
    Public ary_entity_mas As New List(Of String)()
    Public ary_nordarex_code_mas As New List(Of String)()
    Public ary_entity_name_mas As New List(Of String)()

    ''' <summary>
    ''' Rebuilds the lookup lists in four stages, each in its own Try that names the failing stage
    ''' and calls Application.Exit. Lists are only appended to, so a second call adds a second copy
    ''' of every entry; IndexOf lookups still return the first copy.
    ''' </summary>
    Public Sub read_cty_dat_sub()
        Dim sr As StreamReader
        Dim sr2 As StreamReader
        Dim sr4, sr5 As StreamReader

        Dim flist4(), flist5() As String
        Dim tmps0 As String

        'ファイル内に改行が勝手に入らないようにした
        Try
            ' Stage 1: joins every line of cty.dat into one string with no separator, so a record
            ' whose alias list spans several lines becomes continuous text.
            fileName10 = strPath & "cty.dat"
            sr = New StreamReader(fileName10, System.Text.Encoding.Default)
            fileName11 = strPath & "cty_01.txt"
            FileOpen(fileNo11, fileName11, OpenMode.Output)
            buf1 = ""
            Do While sr.Peek() <> -1
                tmp = sr.ReadLine()
                buf1 = buf1 + Replace(tmp, vbCrLf, "")
            Loop
            sr.Close()
            PrintLine(fileNo11, buf1)
            FileClose(fileNo11)
        Catch ex As Exception
            MessageBox.Show("Form1.vb_Button4()_sub_1" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

        'cty_01.datを適切に改行を入れる
        Try
            ' Stage 2: records end with ';', so splitting the single joined line on ';' gives one
            ' record per output line; the Trim test drops the empty piece after the last ';'.
            fileName10 = strPath & "cty_01.txt"
            sr2 = New StreamReader(fileName10, System.Text.Encoding.Default)
            fileName11 = strPath & "cty_02.txt"
            FileOpen(fileNo11, fileName11, OpenMode.Output)
            Do While sr2.Peek() <> -1
                tmp = sr2.ReadLine()
                For Each s As String In tmp.Split(";")
                    If Trim(s) <> "" Then
                        PrintLine(fileNo11, s)
                    End If
                Next
            Loop
            sr2.Close()
            FileClose(fileNo11)
        Catch ex As Exception
            MessageBox.Show("Form1.vb_Button4()_sub_2" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

        Try
            ' Stage 3: each record is split on ':'; field 0 is the entity name, field 7 the
            ' primary prefix and field 8 the comma-separated alias list. A record with fewer than
            ' nine fields throws and ends this stage.
            fileName11 = strPath & "cty_02.txt"
            sr4 = New StreamReader(fileName11, System.Text.Encoding.Default)
            fileName12 = strPath & "cty_03.txt"
            FileOpen(fileNo12, fileName12, OpenMode.Output)
            fileName13 = strPath & "cty_030.txt"
            FileOpen(fileNo13, fileName13, OpenMode.Output)
            fileName14 = strPath & "Unique_callsign.txt"
            FileOpen(fileNo14, fileName14, OpenMode.Output)
            ' EntryCounter numbers records from 0 in file order and tags every line written for
            ' that record.
            EntryCounter = 0

            Do While sr4.Peek() <> -1
                tmp = sr4.ReadLine()
                flist4 = tmp.Split(":")
                entity_name = flist4(0)
                entity = Trim(flist4(7))
                ' Header line in cty_03.txt for the record: primary prefix, name, record number.
                PrintLine(fileNo12, entity & "," & entity_name & "," & EntryCounter.ToString)
                For Each tmps0 In flist4(8).Split(",")
                    buf = Trim(tmps0)
                    ' Each alias is cut before the first '(' or '[', whichever comes first. For
                    ' example, 'JA1(25)[45]' gives paren 4 and bracket 8 and is cut to 'JA1',
                    ' while 'JA1[45](25)' gives bracket 4 and is also cut to 'JA1'. InStr is
                    ' 1-based and returns 0 when absent, hence Left(buf, position - 1).
                    ParenPosition = InStr(buf, "(")
                    BracketPosition = InStr(buf, "[")
                    If ParenPosition > 0 And BracketPosition = 0 Then
                        buf = Left(buf, ParenPosition - 1)
                    End If

                    ' With both present, this block and the one below test opposite orderings, so
                    ' exactly one of them cuts; both compare positions found before any cut.
                    If ParenPosition > 0 And BracketPosition > 0 Then
                        If ParenPosition < BracketPosition Then
                            buf = Left(buf, ParenPosition - 1)
                        End If
                    End If

                    If ParenPosition = 0 And BracketPosition > 0 Then
                        buf = Left(buf, BracketPosition - 1)
                    End If

                    If ParenPosition > 0 And BracketPosition > 0 Then
                        If ParenPosition > BracketPosition Then
                            buf = Left(buf, BracketPosition - 1)
                        End If
                    End If

                    ' Alias lines in cty_03.txt are indented under their header and keep any '=';
                    ' cty_030.txt, written below, gets the same row with '=' removed.
                    PrintLine(fileNo12, "  " & buf & "," & entity & "," & EntryCounter.ToString)
                    ' '=' marks an exact callsign rather than a prefix; such entries go only to
                    ' the exact-callsign lists, never to the length buckets.
                    If InStr(buf, "=") > 0 Then
                        buf = Replace(buf, "=", "")
                        ary_prefix_Unique_callsign.Add(buf)
                        ary_entity_Unique_callsign.Add(entity)
                        entity_ = entity
                        ' The starred entities are rewritten only for the Unique_callsign.txt
                        ' line; ary_entity_Unique_callsign keeps the starred value, which
                        ' get_nordarex_code_sub rewrites the same way at lookup time.
                        Select Case entity
                            Case "*4U1V" : entity_ = "OE"
                            Case "*JW/b" : entity_ = "JW"
                            Case "*GM/s" : entity_ = "GM"
                            Case "*IG9" : entity_ = "I"
                            Case "*IT9" : entity_ = "I"
                            Case "*TA1" : entity_ = "TA"
                            Case "*Z6" : entity_ = ""
                        End Select
                        PrintLine(fileNo14, buf & "," & entity_)
                    Else
                        ' Prefixes are bucketed by length so lookup searches only same-length
                        ' entries; an empty prefix or one longer than 6 characters matches no Case
                        ' and stays out of the tables, though it is still written to the files.
                        len_fp = Len(buf)
                        Select Case len_fp
                            Case 1
                                ary_prefix_Len1.Add(buf)
                                ary_entity_Len1.Add(entity)
                            Case 2
                                ary_prefix_Len2.Add(buf)
                                ary_entity_Len2.Add(entity)
                            Case 3
                                ary_prefix_Len3.Add(buf)
                                ary_entity_Len3.Add(entity)
                            Case 4
                                ary_prefix_Len4.Add(buf)
                                ary_entity_Len4.Add(entity)
                            Case 5
                                ary_prefix_Len5.Add(buf)
                                ary_entity_Len5.Add(entity)
                            Case 6
                                ary_prefix_Len6.Add(buf)
                                ary_entity_Len6.Add(entity)
                        End Select
                    End If

                    PrintLine(fileNo13, buf & "," & entity & "," & EntryCounter.ToString)
                Next

                EntryCounter = EntryCounter + 1
            Loop
            sr4.Close()
            FileClose(fileNo12)
            FileClose(fileNo13)
            FileClose(fileNo14)

        Catch ex As Exception
            MessageBox.Show("Form1.vb_Button4()_sub_3" & vbCrLf & ex.Message)
            Application.Exit()
        End Try


        Try
            ' Stage 4: each line of ctydat2thwcode.mas needs at least four comma-separated fields,
            ' and column 2 is skipped. Rows are appended in file order, which the fixed row index
            ' in get_nordarex_code_sub counts from.
            fileName11 = strPath & "ctydat2thwcode.mas"
            sr5 = New StreamReader(fileName11, System.Text.Encoding.Default)

            Do While sr5.Peek() <> -1
                tmp = sr5.ReadLine()
                flist5 = tmp.Split(",")
                buf1 = Trim(flist5(0))
                buf2 = Trim(flist5(1))
                buf3 = Trim(flist5(3))
                ary_entity_mas.Add(buf1)
                ary_nordarex_code_mas.Add(buf2)
                ary_entity_name_mas.Add(buf3)
            Loop
            sr5.Close()

            'MEMO:work cty.txt
            DelFileName = strPath & "cty_01.txt"
            ' The five intermediate files exist only while this sub runs; each is deleted once the
            ' tables are built, and a missing one is simply skipped.
            If System.IO.File.Exists(DelFileName) = True Then
                Dim newFile As New System.IO.FileInfo(DelFileName)
                newFile.Delete()
            End If
            DelFileName = strPath & "cty_02.txt" 'CTY.DATファイルに改行を加えたもの
            If System.IO.File.Exists(DelFileName) = True Then
                Dim newFile As New System.IO.FileInfo(DelFileName)
                newFile.Delete()
            End If
            DelFileName = strPath & "cty_03.txt" 'MEMO:no|entity|entity_name
            If System.IO.File.Exists(DelFileName) = True Then
                Dim newFile As New System.IO.FileInfo(DelFileName)
                newFile.Delete()
            End If
            DelFileName = strPath & "cty_030.txt" 'cty_03.txtはサフィックスORの複数がまるめられた状態のただのcty情報
            If System.IO.File.Exists(DelFileName) = True Then
                Dim newFile As New System.IO.FileInfo(DelFileName)
                newFile.Delete()
            End If
            DelFileName = strPath & "Unique_callsign.txt"
            If System.IO.File.Exists(DelFileName) = True Then
                Dim newFile As New System.IO.FileInfo(DelFileName)
                newFile.Delete()
            End If

        Catch ex As Exception
            MessageBox.Show("Form1.vb_Button4()_sub_4" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

    End Sub

    ''' <summary>
    ''' Resolves nordarex_call and sets get_code, get_entity, entity_name, get_qth and get_code_flag. If
    ''' nothing matches, get_code_flag stays 0 and the other outputs keep the values from the
    ''' previous call. If the matched entity is not in the master file, the flag is 0 and they are
    ''' empty.
    ''' </summary>
    Public Sub get_nordarex_code_sub()
        ' This local shadows the module-level index field, so the digit loop below leaves that
        ' field untouched.
        Dim index As Integer
        Try
            nordarex_call = Trim(nordarex_call)
            buf = nordarex_call
            ' iFind and get_code_flag are reset on each call; index1 is reset by the exact lookup
            ' just below, so by the time it is tested it reflects this call.
            iFind = 0
            get_code_flag = 0
            'Unique_callsignにあるかを調べる
            ary_entity_Unique_callsign_find_flag = 0
            ' An exact match on the whole trimmed callsign takes priority over any prefix match;
            ' index3 records which exact entry matched.
            index1 = ary_prefix_Unique_callsign.IndexOf(buf)
            If index1 >= 0 Then
                entity = ary_entity_Unique_callsign(index1)
                iFind = 1
                ary_entity_Unique_callsign_find_flag = 1
                index3 = index1
            End If
        Catch ex As Exception
            MessageBox.Show("Form1.vb_Button5()_sub_1" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

        If iFind = 0 Then
            Try
                ' Suffixes are removed before splitting on "/". Only a whole part between slashes
                ' is removed, so "JA1ABC/PY1" keeps its "/PY1"; the "/" added at the end lets the
                ' last part match, and is taken off again.
                buf = buf & "/"
                buf = Replace(buf, "/P/", "/")
                buf = Replace(buf, "/QRP/", "/")
                buf = Replace(buf, "/MM/", "/")
                buf = Replace(buf, "/AM/", "/")
                buf = Replace(buf, "/M/", "/")
                ' Removes a single-digit part: 'W1AW/7' becomes 'W1AW/7/', then 'W1AW/', then
                ' 'W1AW'.
                For index = 0 To 9
                    buf = Replace(buf, "/" & index.ToString & "/", "/")
                Next
                buf = Left(buf, Len(buf) - 1)

                ' If a slash remains, the shorter of the first two parts is taken, the first on a
                ' tie: 'W1AW/KH6' gives 'KH6' (3 < 4), and 'KH6/W1AW' also gives 'KH6'. Parts
                ' after a second slash are ignored.
                If InStr(buf, "/") > 0 Then
                    Dim strX1() As String = buf.Split("/")
                    buf_left = strX1(0)
                    buf_right = strX1(1)
                    len_left = Len(strX1(0))
                    len_right = Len(strX1(1))

                    If len_left < len_right Then
                        buf = buf_left
                    ElseIf len_left = len_right Then
                        buf = buf_left
                    Else
                        buf = buf_right
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("Form1.vb_Button5()_sub_2" & vbCrLf & ex.Message)
                Application.Exit()
            End Try


            Try
                ' Longest-prefix search: tries the leading prefixLen characters from full length
                ' down to 1 and stops at the first hit in the bucket of that length, skipping
                ' lengths above 6. For example, 'JA1ABC' tries 'JA1ABC', 'JA1AB' and so on,
                ' stopping at 'JA' if only that is listed. With no hit, index1 ends as -1 from the
                ' length-1 search. An empty buf runs no pass and leaves the -1 from the exact
                ' lookup.
                For prefixLen As Integer = Len(buf) To 1 Step -1
                    search_callsign = Left(buf, prefixLen)
                    Select Case prefixLen
                        Case 6
                            index1 = ary_prefix_Len6.IndexOf(search_callsign)
                            If Not index1 = -1 Then
                                entity = ary_entity_Len6(index1)
                                GoTo end_len_fp_loop
                            End If

                        Case 5
                            index1 = ary_prefix_Len5.IndexOf(search_callsign)
                            If Not index1 = -1 Then
                                entity = ary_entity_Len5(index1)
                                GoTo end_len_fp_loop
                            End If

                        Case 4
                            index1 = ary_prefix_Len4.IndexOf(search_callsign)
                            If Not index1 = -1 Then
                                entity = ary_entity_Len4(index1)
                                GoTo end_len_fp_loop
                            End If

                        Case 3
                            index1 = ary_prefix_Len3.IndexOf(search_callsign)
                            If Not index1 = -1 Then
                                entity = ary_entity_Len3(index1)
                                GoTo end_len_fp_loop
                            End If

                        Case 2
                            index1 = ary_prefix_Len2.IndexOf(search_callsign)
                            If Not index1 = -1 Then
                                entity = ary_entity_Len2(index1)
                                GoTo end_len_fp_loop
                            End If

                        Case 1
                            index1 = ary_prefix_Len1.IndexOf(search_callsign)
                            If Not index1 = -1 Then
                                entity = ary_entity_Len1(index1)
                                GoTo end_len_fp_loop
                            End If

                    End Select
                Next
' GoTo leaves the For loop early but stays inside the Try, so index1 keeps the matching index for
' the next stage.
end_len_fp_loop:
            Catch ex As Exception
                MessageBox.Show("Form1.vb_Button5()_sub_3" & vbCrLf & ex.Message)
                Application.Exit()
            End Try

        End If

        Try

            ' index1 >= 0 here means that either the exact lookup or the prefix search matched.
            If index1 >= 0 Then
                get_code_flag = 1

                ' Starred and 'JD/' entity prefixes from cty.dat are renamed before the master
                ' lookup; '*Z6' becomes empty.
                Select Case entity

                    Case "*4U1V"
                        entity = "OE"
                    Case "*JW/b"
                        entity = "JW"
                    Case "*GM/s"
                        entity = "GM"
                    Case "*IG9"
                        entity = "I"
                    Case "*IT9"
                        entity = "I"
                    Case "*TA1"
                        entity = "TA"
                    Case "*Z6"
                        entity = ""

                    Case "JD/o"
                        entity = "JD1/o"
                    Case "JD/m"
                        entity = "JD1/m"
                End Select

                ' get_qth receives the same column-3 value as entity_name.
                index2 = ary_entity_mas.IndexOf(entity)
                If index2 >= 0 Then
                    get_code = ary_nordarex_code_mas(index2)
                    get_entity = ary_entity_mas(index2)
                    entity_name = ary_entity_name_mas(index2)
                    get_qth = ary_entity_name_mas(index2)
                Else
                    If ary_entity_Unique_callsign_find_flag = 1 Then
                        ' For an exact-callsign match whose entity is not in the master file,
                        ' fixed row 192 of the master lists is used; this needs at least 193 rows
                        ' loaded, or the index throws and the catch exits.
                        index3 = 192
                        get_code = ary_nordarex_code_mas(index3)
                        get_entity = ary_entity_mas(index3)
                        entity_name = ary_entity_name_mas(index3)
                        get_qth = ary_entity_name_mas(index3)
                    Else
                        ' A prefix matched, but its entity is not in the master file.
                        get_code_flag = 0
                        get_code = "" : get_entity = "" : entity_name = "" : get_qth = ""
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Form1.vb_Button5()_sub_4" & vbCrLf & ex.Message)
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' Counts how many of three Like patterns calls_chk matches: '7' or '8' followed by a letter J
    ''' to N and a digit, or 'J' followed by A to S and a digit, with anything after. The first
    ''' characters differ, so the count is 0 or 1. For example, 'JA1ABC' gives 1, while 'JT1ABC'
    ''' gives 0 because T lies outside A to S. The count is left in MyCheck_fp.
    ''' </summary>
    Public Sub check_JA_DX_sub()
        MyCheck_fp = 0
        MyCheck = calls_chk Like "7[J-N]#*"
        If MyCheck = True Then
            MyCheck_fp = MyCheck_fp + 1
        End If
        MyCheck = calls_chk Like "8[J-N]#*"
        If MyCheck = True Then
            MyCheck_fp = MyCheck_fp + 1
        End If
        MyCheck = calls_chk Like "J[A-S]#*"
        If MyCheck = True Then
            MyCheck_fp = MyCheck_fp + 1
        End If
        If MyCheck_fp > 0 Then
        End If
    End Sub

End Module
