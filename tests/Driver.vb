Imports System.IO
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as a user would: a temp program folder (strPath) holding the two data
''' files, Form1 shown so that Load runs, menu items clicked, and each modal box or form handled
''' from a Timer while the program's own modal loop runs.
''' </summary>
Friend Module Driver
    Private ReadOnly pending As New List(Of Timer)
    Private failure As Exception

    ''' <summary>A new program folder with cty.dat and ctydat2thwcode.mas; strPath points at it.</summary>
    Function NewProgramFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "BravaNo_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each name In {"cty.dat", "ctydat2thwcode.mas"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), Path.Combine(dir, name))
        Next
        strPath = dir & "\"
        Return dir
    End Function

    ''' <summary>Writes a Hamlog-style ADIF file, CRLF line ends; each QSO is call, date, band, mode, QSL_RCVD.</summary>
    Function WriteAdi(dir As String, name As String, ParamArray qsos()() As String) As String
        Dim adi As New Text.StringBuilder("Hamlog ADIF export" & vbCrLf & "<ADIF_VER:5>3.0.4" & vbCrLf & "<EOH>" & vbCrLf)
        For Each q In qsos
            adi.Append($"<CALL:{q(0).Length}>{q(0)}<QSO_DATE:8>{q(1)}<TIME_ON:4>1200<BAND:{q(2).Length}>{q(2)}")
            adi.Append($"<MODE:{q(3).Length}>{q(3)}<QSL_RCVD:1>{q(4)}<EOR>" & vbCrLf)
        Next
        Dim file = Path.Combine(dir, name)
        IO.File.WriteAllText(file, adi.ToString())
        Return file
    End Function

    Function StartForm1() As Form1
        Dim f1 As New Form1
        f1.Show()
        Return f1
    End Function

    ''' <summary>Once a form of this type shows, runs act on it (if any) and closes it if act left it open.</summary>
    Sub WhenShown(typeName As String, Optional act As Action(Of Form) = Nothing)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If f.GetType().Name = typeName AndAlso f.Visible Then
                        t.Stop()
                        f.BeginInvoke(New MethodInvoker(
                            Sub()
                                Try
                                    If act IsNot Nothing Then act(f)
                                Catch ex As Exception
                                    If failure Is Nothing Then failure = ex
                                Finally
                                    If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                End Try
                            End Sub))
                        Exit Sub
                    End If
                Next
            End Sub
        pending.Add(t)
        t.Start()
    End Sub

    ''' <summary>Runs a click that opens modal forms, then stops the handlers and rethrows what failed in them.</summary>
    Sub Run(click As Action)
        failure = Nothing
        Try
            click()
        Finally
            For Each t In pending
                t.Dispose()
            Next
            pending.Clear()
        End Try
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>開く with the file dialog answered: the file name typed and Open clicked, or Cancel.</summary>
    Sub OpenAdi(f1 As Form1, file As String)
        WhenShown("DialogForm",
            Sub(d)
                If file Is Nothing Then
                    d.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick()
                Else
                    d.Controls.OfType(Of ComboBox)().Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = file
                    d.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Open").PerformClick()
                End If
            End Sub)
        Run(Sub() f1.OpenToolStripMenuItem.PerformClick())
    End Sub

    ''' <summary>The cell of a summary CSV in the entity's row and the column its two header lines name.</summary>
    Function Cell(file As String, entity As String, band As String, mode As String) As String
        Dim lines = IO.File.ReadAllLines(file)
        Dim h1 = lines(0).Split(","c), h2 = lines(1).Split(","c)
        Dim col = Enumerable.Range(0, h1.Length).Single(Function(i) h1(i) = band AndAlso h2(i).Trim() = mode)
        Return lines.Skip(2).Select(Function(l) l.Split(","c)).First(Function(r) r(0) = entity)(col)
    End Function

    ''' <summary>The grid's value in the entity's row and the named column, without the padding space.</summary>
    Function GridCell(g As DataGridView, entity As String, column As String) As String
        Dim row = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) Trim(CStr(r.Cells(0).Value)) = entity)
        Return Trim(CStr(row.Cells(g.Columns(column).Index).Value))
    End Function

    ''' <summary>Makes the entity/column cell current and raises the grid event named, as a click does.</summary>
    Sub ClickCell(g As DataGridView, entity As String, column As String, onEvent As String, e As EventArgs)
        Dim row = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) Trim(CStr(r.Cells(0).Value)) = entity)
        g.CurrentCell = row.Cells(g.Columns(column).Index)
        GetType(DataGridView).GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {e})
    End Sub
End Module
