Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Table lists and spacing are passed as ANSI strings, and text as UTF-16. With best-fit mapping
''' off, a table path holding a character the ANSI code page lacks throws instead of being silently
''' replaced.
''' </summary>
Class NativeMethods

    ''' <summary>
    ''' Powers of two so modes can be combined with Or and passed as the Integer mode, e.g.
    ''' noContractions Or dotsIO = 5.
    ''' </summary>
    Public Enum TranslationModes
        ''' <summary>no contractions (just translate chars to braille cells)</summary>
        noContractions = 1
        ''' <summary>use compbrl at cursor location</summary>
        compbrlAtCursor = 2
        ''' <summary>input is dots, not English</summary>
        dotsIO = 4
        ''' <summary>for dots computer braille</summary>
        comp8Dots = 8
        ''' <summary>do only a first translation pass</summary>
        pass1Only = 16
        ''' <summary>compbrl on cursor line (also requires compbrlAtCursor)</summary>
        compbrlLeftCursor = 32
        ''' <summary>otherTrans on cursor line</summary>
        otherTrans = 64
        ''' <summary>use the original unicode braille pattern base (0x2800) (affects [\d-\d] in character definitions and the back translation of lou_backTranslateString)</summary>
        ucBrl = 128
    End Enum

    ''' <summary>
    ''' Bit flags combined with Or. UShort keeps each element of the typeform array 16 bits wide
    ''' when marshalled.
    ''' </summary>
    Public Enum Typeforms As UShort
        plain_text = 0
        italic = 1 << 0
        underline = 1 << 1
        bold = 1 << 2
        emph_4 = 1 << 3
        emph_5 = 1 << 4
        emph_6 = 1 << 5
        emph_7 = 1 << 6
        emph_8 = 1 << 7
        emph_9 = 1 << 8
        emph_10 = 1 << 9
        computer_braille = 1 << 10
        no_translate = 1 << 11
        ''' <summary>
        ''' The highest flag is 4096, so all flags together still fit in a UShort.
        ''' </summary>
        no_contract = 1 << 12
    End Enum

    'Translate a string or text file. Braille cells are represented as 8-dot patterns based at Unicode U+2800
    <DllImport("liblouis.dll", CharSet:=CharSet.Unicode, BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
    Public Shared Function lou_translateString _
            (<MarshalAs(UnmanagedType.LPStr)> ByVal tableList As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal inbuf As String, ByRef inlen As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal outbuf As StringBuilder, ByRef outlen As Integer,
        ByVal typeform() As Typeforms, <MarshalAs(UnmanagedType.LPStr)> ByVal spacing As String, ByVal mode As Integer) As Integer
    End Function

    'Translate a string or text file. Input is string of cell numbers
    <DllImport("liblouis.dll", CharSet:=CharSet.Unicode, BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
    Public Shared Function lou_dotsToChar _
            (<MarshalAs(UnmanagedType.LPStr)> ByVal tableList As String, ByVal inbuf() As Short,
            <Out()> <MarshalAs(UnmanagedType.LPWStr)> ByVal outbuf As StringBuilder,
            ByVal length As Integer, ByVal mode As Integer) As Integer
    End Function
    ''' <summary>
    ''' Overload that takes the dot patterns as a String instead of a Short array. The Out
    ''' StringBuilder needs a capacity of at least length before the call.
    ''' </summary>
    <DllImport("liblouis.dll", CharSet:=CharSet.Unicode, BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
    Public Shared Function lou_dotsToChar _
            (<MarshalAs(UnmanagedType.LPStr)> ByVal tableList As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal inbuf As String,
            <Out()> <MarshalAs(UnmanagedType.LPWStr)> ByVal outbuf As StringBuilder,
            ByVal length As Integer, ByVal mode As Integer) As Integer
    End Function

    'Translate a string or text file. Output is string of cell numbers
    <DllImport("liblouis.dll", CharSet:=CharSet.Unicode, BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
    Public Shared Function lou_charToDots _
            (<MarshalAs(UnmanagedType.LPStr)> ByVal tableList As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal inbuf As String, ByVal outbuf() As Short,
             ByVal length As Integer, ByVal mode As Integer) As Integer
    End Function
    ''' <summary>
    ''' Overload that returns the dot patterns as characters in a StringBuilder, which must have a
    ''' capacity of at least length.
    ''' </summary>
    <DllImport("liblouis.dll", CharSet:=CharSet.Unicode, BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
    Public Shared Function lou_charToDots _
            (<MarshalAs(UnmanagedType.LPStr)> ByVal tableList As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal inbuf As String,
             <Out()> <MarshalAs(UnmanagedType.LPWStr)> ByVal outbuf As StringBuilder,
             ByVal length As Integer, ByVal mode As Integer) As Integer
    End Function

    'Return wordsizes and hyphenatedword for a string
    <DllImport("liblouis.dll", CharSet:=CharSet.Unicode, BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
    Public Shared Function lou_hyphenate _
            (<MarshalAs(UnmanagedType.LPStr)> ByVal tableList As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal inbuf As String, ByVal inlen As Integer, <Out()> <MarshalAs(UnmanagedType.LPStr)> ByVal hyphens As StringBuilder, ByVal mode As Integer) As Integer
    End Function
End Class
