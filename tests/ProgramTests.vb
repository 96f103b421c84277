''' <summary>
''' One class, so that xunit runs these one at a time: liblouis keeps process-wide state and is
''' not thread-safe.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Captures what Main writes to standard output and puts the previous writer back in Finally,
    ''' even if Main throws; TrimEnd removes the newline that Console.WriteLine adds.
    ''' </summary>
    Private Shared Function Run(ByVal ParamArray args As String()) As (Code As Integer, Output As String)
        Dim original = Console.Out, output As New IO.StringWriter()
        Console.SetOut(output)
        Try
            Return (Program.Main(args), output.ToString().TrimEnd())
        Finally
            Console.SetOut(original)
        End Try
    End Function

    <Fact>
    Sub TranslateContractsText()
        Assert.Equal((0, ",hello _w"), Run("translate", "en-us-g2.ctb", "Hello world"))
    End Sub

    <Fact>
    Sub TypeformChangesTranslation()
        ' Mode "0" is parsed as a number, so a typeform can be given without choosing any
        ' translation mode.
        Assert.Equal((0, ".,hello ._w"), Run("translate", "en-us-g2.ctb", "Hello world", "0", "italic"))
    End Sub

    <Fact>
    Sub CharToDotsGivesUnicodeBraille()
        Assert.Equal((0, "⠓⠑⠇⠇⠕"), Run("chartodots", "en-us-g2.ctb", "hello", "ucBrl"))
    End Sub

    <Fact>
    Sub DotsToCharReadsUnicodeBraille()
        Assert.Equal((0, "hello"), Run("dotstochar", "en-us-g2.ctb", "⠓⠑⠇⠇⠕"))
    End Sub

    <Fact>
    Sub HyphenateMarksSyllables()
        Assert.Equal((0, "in-ter-na-tion-al"), Run("hyphenate", "en-us-g2.ctb,hyph_en_US.dic", "international"))
    End Sub

    <Fact>
    Sub MissingTableFails()
        ' The failure text goes to standard error, which Run does not capture, so the expected
        ' output is empty.
        Assert.Equal((1, ""), Run("translate", "no-such-table.ctb", "Hello world"))
    End Sub
End Class
