''' <summary>
''' Takes a command, TABLELIST, TEXT and optional MODE and TYPEFORM from the arguments, and sizes an
''' output buffer for the matching liblouis call through NativeMethods. It then prints the result to
''' standard output. A nonzero return from the native call counts as success; usage and failure
''' messages go to standard error, and the exit code is 0 or 1.
''' </summary>
Module Program

    ''' <summary>
    ''' Runs one command: translate, chartodots, dotstochar or hyphenate, then TABLELIST and the
    ''' text. Returns 0, or 1 when the command is unknown, arguments are missing or liblouis fails.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        If args.Length < 3 Then Return Usage()
        Dim tableList = args(1), text = args(2), result As Integer
        Select Case args(0)
            Case "translate"
                ' Translated output can be longer than the input, so the buffer is four times the
                ' input length plus 16: for "Hello world" (11 characters) that is 60.
                Dim inlen = text.Length, outlen = text.Length * 4 + 16
                Dim outbuf As New StringBuilder(outlen)
                Dim typeform(outlen - 1) As NativeMethods.Typeforms
                ' Without a fifth argument every typeform entry keeps the enum's default value;
                ' with one, the parsed value fills the whole array, so it applies to all of the
                ' text.
                If args.Length > 4 Then Array.Fill(typeform, CType([Enum].Parse(GetType(NativeMethods.Typeforms), args(4)), NativeMethods.Typeforms))
                result = NativeMethods.lou_translateString(tableList, text, inlen, outbuf, outlen, typeform, Nothing, ParseMode(args))
                If result <> 0 Then Console.WriteLine(outbuf.ToString(0, outlen))
            Case "chartodots"
                Dim outbuf As New StringBuilder(text.Length)
                result = NativeMethods.lou_charToDots(tableList, text, outbuf, text.Length, ParseMode(args))
                If result <> 0 Then Console.WriteLine(outbuf.ToString(0, text.Length))
            Case "dotstochar"
                Dim outbuf As New StringBuilder(text.Length)
                result = NativeMethods.lou_dotsToChar(tableList, text, outbuf, text.Length, ParseMode(args))
                If result <> 0 Then Console.WriteLine(outbuf.ToString(0, text.Length))
            Case "hyphenate"
                Dim hyphens As New StringBuilder(text.Length + 1)
                result = NativeMethods.lou_hyphenate(tableList, text, text.Length, hyphens, ParseMode(args))
                ' Each character gets a "-" in front of it when the hyphens entry at its index is
                ' "1", which turns "international" into "in-ter-na-tion-al".
                If result <> 0 Then Console.WriteLine(String.Concat(text.Select(Function(c, i) If(hyphens(i) = "1"c, "-", "") & c)))
            Case Else
                Return Usage()
        End Select
        ' Unknown commands have already returned through Usage, so only a native call that
        ' returned 0 reaches the failure message.
        If result <> 0 Then Return 0
        Console.Error.WriteLine(args(0) & " failed")
        Return 1
    End Function

    ''' <summary>MODE, the fourth argument: TranslationModes names joined by commas, or a number.</summary>
    Private Function ParseMode(ByVal args As String()) As Integer
        Return If(args.Length > 3, CInt([Enum].Parse(GetType(NativeMethods.TranslationModes), args(3))), 0)
    End Function

    Private Function Usage() As Integer
        Console.Error.WriteLine("usage: LibLouisTest translate|chartodots|dotstochar|hyphenate TABLELIST TEXT [MODE] [TYPEFORM]")
        Return 1
    End Function
End Module
