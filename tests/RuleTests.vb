Imports System.IO

''' <summary>The callsign rules that 変換 rests on (Module1.get_nordarex_code_sub), on the sample cty.dat.</summary>
Public Class RuleTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own folder and a freshly
    ''' read cty.dat. The line appended in the last test therefore reaches no other test.
    ''' </summary>
    Public Sub New()
        NewProgramFolder()
        read_cty_dat_sub()
    End Sub

    Private Shared Function Lookup(callsign As String) As String
        ' Cleared first so that a value left by an earlier lookup cannot pass an assertion.
        ' get_code_flag is not cleared; it reads 0 when nothing matched.
        get_entity = "" : get_code = ""
        nordarex_call = callsign
        get_nordarex_code_sub()
        Return get_entity & "," & get_code & "," & get_code_flag
    End Function

    <Fact>
    Public Sub ExactCallComesBeforeItsPrefixAndEntitiesAreRemapped()
        ' JD1ZZA and JD1ZZC share JD1 but give JD1/m and JD1/o, because the full-call entry takes
        ' precedence over the prefix.
        Assert.Equal("JD1/m,177,1", Lookup("JD1ZZA"))
        Assert.Equal("JD1/o,192,1", Lookup("JD1ZZC"))
        Assert.Equal("TA,390,1", Lookup("TC1ZZ"))
        Assert.Equal("TA,390,1", Lookup("TA1ABC"))
        Assert.Equal("K,291,1", Lookup("W1AW"))
        Assert.Equal("JA,339,1", Lookup("JA1ZZZ"))
    End Sub

    <Fact>
    Public Sub SuffixesAreRemovedAndThePortableSideIsTheShorter()
        Assert.Equal("JA,339,1", Lookup("JA1ABC/P"))
        Assert.Equal("JA,339,1", Lookup("JA1ABC/MM"))
        Assert.Equal("JA,339,1", Lookup("JA1ABC/AM"))
        Assert.Equal("JA,339,1", Lookup("JA1ABC/QRP"))
        Assert.Equal("JA,339,1", Lookup("JA1ABC/M"))
        ' /4 is dropped like /P, leaving DL1ABC.
        Assert.Equal("DL,230,1", Lookup("DL1ABC/4"))
        ' For a slashed call the shorter side gives the prefix, so KH6 beats JA1ABC on either
        ' side. For DL1/KH6 both sides have three characters, and the first side, DL1, wins.
        Assert.Equal("KH6,110,1", Lookup("KH6/JA1ABC"))
        Assert.Equal("KH6,110,1", Lookup("JA1ABC/KH6"))
        Assert.Equal("DL,230,1", Lookup("DL1/KH6"))
        Assert.Equal("PY,108,1", Lookup("JA1ABC/PY1"))
    End Sub

    <Fact>
    Public Sub TheLongestPrefixWinsAndAnUnknownCallMatchesNothing()
        Assert.Equal("KH6,110,1", Lookup("KH6XYZ"))
        ' KH1XYZ falls back to K, so the longest prefix that matches is used.
        Assert.Equal("K,291,1", Lookup("KH1XYZ"))
        Assert.Equal("KH6,110,1", Lookup("AH6AB"))
        Assert.Equal(",,0", Lookup("ZS1ABC"))
        ' An entity that cty.dat has and the master file lacks gives no code, not the last call's.
        File.AppendAllText(strPath & "cty.dat", "New Zealand: 32: 60: OC: -41.83: -173.27: -12.0: ZL: ZL,ZM;" & vbCrLf)
        read_cty_dat_sub()
        ' This lookup leaves JA values behind. The direct call below skips Lookup's clearing, so
        ' the empty result shows that get_nordarex_code_sub clears them itself.
        Lookup("JA1ABC")
        nordarex_call = "ZL1ABC"
        get_nordarex_code_sub()
        Assert.Equal(",,0", get_entity & "," & get_code & "," & get_code_flag)
    End Sub
End Class
