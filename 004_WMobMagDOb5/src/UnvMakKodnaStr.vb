' Translates text character by character through two lookup tables indexed by character code. Kir
' and KirBravo each copy the input into a builder, replacing printable codes 33 to 127 with a
' table entry when one is set and leaving everything else unchanged. Each table is filled lazily
' on first use and marked with its own flag. KirBravo first consults a cached configuration value,
' which can make it return the input uppercased without touching the table.
Option Strict On
Option Explicit On

Public Class UnvMakKodnaStr
    ''' <summary>
    ''' Indexed directly by Asc of a character. Slots 1 to 128 start as a space, which means "no
    ''' substitute". Slots 0 and 129 are never filled or read.
    ''' </summary>
    Private Shared Askit(129) As Char
    Private Shared Iniciran As Boolean = False
    ''' <summary>
    ''' Must run before any lookup in Kir. A slot left as a space makes Kir keep the original
    ''' character.
    ''' </summary>
    Private Shared Sub Inic_Kir()
        Dim i As Integer
        ' Clearing to a space first means every code without an explicit assignment below passes
        ' through unchanged.
        For i = 1 To 128 : Askit(i) = " "c : Next
        Askit(Asc("A"c)) = Chr(161)
        Askit(Asc("B"c)) = Chr(163)
        Askit(Asc("V"c)) = Chr(236)
        Askit(Asc("G"c)) = Chr(173)
        Askit(Asc("D"c)) = Chr(167)
        Askit(Asc("\"c)) = Chr(131)
        Askit(Asc("E"c)) = Chr(169)
        Askit(Asc("@"c)) = Chr(234)
        Askit(Asc("Z"c)) = Chr(244)
        Askit(Asc("Y"c)) = Chr(137)
        Askit(Asc("I"c)) = Chr(184)
        Askit(Asc("J"c)) = Chr(143)
        Askit(Asc("K"c)) = Chr(199)
        Askit(Asc("L"c)) = Chr(209)
        Askit(Asc("Q"c)) = Chr(145)
        Askit(Asc("M"c)) = Chr(211)
        Askit(Asc("N"c)) = Chr(213)
        Askit(Asc("W"c)) = Chr(147)
        Askit(Asc("O"c)) = Chr(215)
        Askit(Asc("P"c)) = Chr(221)
        Askit(Asc("R"c)) = Chr(226)
        Askit(Asc("S"c)) = Chr(228)
        Askit(Asc("T"c)) = Chr(230)
        Askit(Asc("]"c)) = Chr(151)
        Askit(Asc("U"c)) = Chr(232)
        Askit(Asc("F"c)) = Chr(171)
        Askit(Asc("H"c)) = Chr(182)
        Askit(Asc("C"c)) = Chr(165)
        Askit(Asc("^"c)) = Chr(252)
        Askit(Asc("X"c)) = Chr(155)
        Askit(Asc("["c)) = Chr(246)

        Askit(Asc("a"c)) = Chr(160)
        Askit(Asc("b"c)) = Chr(162)
        Askit(Asc("v"c)) = Chr(235)
        Askit(Asc("g"c)) = Chr(172)
        Askit(Asc("d"c)) = Chr(166)
        Askit(Asc("|"c)) = Chr(130)
        Askit(Asc("e"c)) = Chr(168)
        Askit(Asc("`"c)) = Chr(233)
        Askit(Asc("z"c)) = Chr(243)
        Askit(Asc("y"c)) = Chr(136)
        Askit(Asc("i"c)) = Chr(183)
        Askit(Asc("j"c)) = Chr(142)
        Askit(Asc("k"c)) = Chr(198)
        Askit(Asc("l"c)) = Chr(208)
        Askit(Asc("q"c)) = Chr(144)
        Askit(Asc("m"c)) = Chr(210)
        Askit(Asc("n"c)) = Chr(212)
        Askit(Asc("w"c)) = Chr(146)
        Askit(Asc("o"c)) = Chr(214)
        Askit(Asc("p"c)) = Chr(216)
        Askit(Asc("r"c)) = Chr(225)
        Askit(Asc("s"c)) = Chr(227)
        Askit(Asc("t"c)) = Chr(229)
        Askit(Asc("}"c)) = Chr(150)
        Askit(Asc("u"c)) = Chr(231)
        Askit(Asc("f"c)) = Chr(170)
        Askit(Asc("h"c)) = Chr(181)
        Askit(Asc("c"c)) = Chr(164)
        Askit(Asc("~"c)) = Chr(251)
        Askit(Asc("x"c)) = Chr(154)
        Askit(Asc("{"c)) = Chr(245)

        ' Set only after the whole table is filled, so Kir rebuilds it only on its first call.
        Iniciran = True
    End Sub
    ''' <summary>
    ''' Builds the result one character at a time; for example "Ab5" becomes Chr(161), Chr(162),
    ''' then '5' unchanged because slot 53 holds a space. A Nothing input throws at wStr.Length.
    ''' </summary>
    Public Shared Function Kir(ByVal wStr As String) As String

        If Iniciran = False Then Inic_Kir()

        Dim wSt As Char
        Dim wAsc As Integer
        Dim wOut As Char
        Dim i, iMax As Integer
        Dim wStrRet As String
        ' The capacity of 160 is only a starting size; longer inputs simply grow the builder.
        Dim wSB As New Text.StringBuilder("", 160)

        iMax = wStr.Length
        For i = 0 To iMax - 1
            wSt = Convert.ToChar(wStr.Substring(i, 1))
            wAsc = Asc(wSt)
            ' Only codes 33 to 127 are looked up. Space, control characters and anything Asc
            ' reports above 127 are copied as they are.
            If wAsc > 32 And wAsc < 128 Then
                wOut = Askit(wAsc)
                ' A space in the table is the "no mapping" marker, so the source character is
                ' kept.
                If wOut = " " Then wOut = wSt
            Else
                wOut = wSt
            End If
            wSB.Append(wOut)
        Next
        wStrRet = wSB.ToString
        Return wStrRet
    End Function
    ''' <summary>
    ''' Shared and public. While it holds "X", the next KirBravo call reads the configuration, so
    ''' assigning "X" forces a re-read.
    ''' </summary>
    Public Shared TekMakBravo As String = "X"  'X nedef, N - bez mak, Y-da vo mak
    Private Shared AskitBravo(129) As Char
    Private Shared IniciranBravo As Boolean = False
    ''' <summary>
    ''' Same layout and space marker as Inic_Kir, but with its own codes. IniciranBravo is set only
    ''' at the end.
    ''' </summary>
    Private Shared Sub Inic_Kir_Bravo()
        ' 92/124   129/131       \/|   (6)
        ' 81/113   138/154      Q/q    (8)
        ' 87/119   140/156      W/w    (140,156)
        ' 93/125   141/157      ]/}    (141,157)
        ' 88/120   143/159      X/x    (143,159)
        ' 74/106   163/188      J/j    (163, 188)
        ' 89/121   189/190      Y/y
        Dim i As Integer
        For i = 1 To 128 : AskitBravo(i) = " "c : Next
        AskitBravo(Asc("\"c)) = Chr(129)
        AskitBravo(Asc("|"c)) = Chr(131)

        AskitBravo(Asc("Q"c)) = Chr(138)
        AskitBravo(Asc("W"c)) = Chr(140)
        AskitBravo(Asc("]"c)) = Chr(141)
        AskitBravo(Asc("X"c)) = Chr(143)

        AskitBravo(Asc("q"c)) = Chr(154)
        AskitBravo(Asc("w"c)) = Chr(156)
        AskitBravo(Asc("}"c)) = Chr(157)
        AskitBravo(Asc("x"c)) = Chr(159)

        AskitBravo(Asc("J"c)) = Chr(163)
        AskitBravo(Asc("j"c)) = Chr(188)
        AskitBravo(Asc("Y"c)) = Chr(189)
        AskitBravo(Asc("y"c)) = Chr(190)

        AskitBravo(Asc("A"c)) = Chr(192)
        AskitBravo(Asc("B"c)) = Chr(193)
        AskitBravo(Asc("V"c)) = Chr(194)
        AskitBravo(Asc("G"c)) = Chr(195)
        AskitBravo(Asc("D"c)) = Chr(196)
        AskitBravo(Asc("E"c)) = Chr(197)
        AskitBravo(Asc("@"c)) = Chr(198)
        AskitBravo(Asc("Z"c)) = Chr(199)
        AskitBravo(Asc("I"c)) = Chr(200)
        AskitBravo(Asc("K"c)) = Chr(202)
        AskitBravo(Asc("L"c)) = Chr(203)
        AskitBravo(Asc("M"c)) = Chr(204)
        AskitBravo(Asc("N"c)) = Chr(205)
        AskitBravo(Asc("O"c)) = Chr(206)
        AskitBravo(Asc("P"c)) = Chr(207)
        AskitBravo(Asc("R"c)) = Chr(208)
        AskitBravo(Asc("S"c)) = Chr(209)
        AskitBravo(Asc("T"c)) = Chr(210)
        AskitBravo(Asc("U"c)) = Chr(211)
        AskitBravo(Asc("F"c)) = Chr(212)
        AskitBravo(Asc("H"c)) = Chr(213)
        AskitBravo(Asc("C"c)) = Chr(214)
        AskitBravo(Asc("^"c)) = Chr(215)
        AskitBravo(Asc("["c)) = Chr(216)

        AskitBravo(Asc("a"c)) = Chr(224)
        AskitBravo(Asc("b"c)) = Chr(225)
        AskitBravo(Asc("v"c)) = Chr(226)
        AskitBravo(Asc("g"c)) = Chr(227)
        AskitBravo(Asc("d"c)) = Chr(228)
        AskitBravo(Asc("e"c)) = Chr(229)
        AskitBravo(Asc("`"c)) = Chr(230)
        AskitBravo(Asc("z"c)) = Chr(231)
        AskitBravo(Asc("i"c)) = Chr(232)
        AskitBravo(Asc("k"c)) = Chr(234)
        AskitBravo(Asc("l"c)) = Chr(235)
        AskitBravo(Asc("m"c)) = Chr(236)
        AskitBravo(Asc("n"c)) = Chr(237)
        AskitBravo(Asc("o"c)) = Chr(238)
        AskitBravo(Asc("p"c)) = Chr(239)
        AskitBravo(Asc("r"c)) = Chr(240)
        AskitBravo(Asc("s"c)) = Chr(241)
        AskitBravo(Asc("t"c)) = Chr(242)
        AskitBravo(Asc("u"c)) = Chr(243)
        AskitBravo(Asc("f"c)) = Chr(244)
        AskitBravo(Asc("h"c)) = Chr(245)
        AskitBravo(Asc("c"c)) = Chr(246)
        AskitBravo(Asc("~"c)) = Chr(247)
        AskitBravo(Asc("{"c)) = Chr(248)
        IniciranBravo = True
    End Sub

    Public Shared Function KirBravo(ByVal wStr As String) As String
        Dim wSt As Char
        Dim wAsc As Integer
        Dim wOut As Char
        Dim i, iMax As Integer
        Dim wStrRet As String
        Dim wSB As New Text.StringBuilder("", 160)

        ' Read and trimmed on first use, then cached. If the configuration itself yields "X", it
        ' is read again on every call.
        If TekMakBravo = "X" Then TekMakBravo = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Mak_Bravo").Trim
        ' Only "N" bypasses the table, and it also uppercases the input. Any other value,
        ' including "Y" or empty, goes on to the mapping below.
        If TekMakBravo = "N" Then
            Return wStr.ToUpper
        End If

        ' The table is built only after the configuration check, so while the value is "N" it is
        ' never filled.
        If IniciranBravo = False Then Inic_Kir_Bravo()

        iMax = wStr.Length
        For i = 0 To iMax - 1
            wSt = Convert.ToChar(wStr.Substring(i, 1))
            wAsc = Asc(wSt)
            ' Same range rule as Kir: codes 33 to 127 are looked up, and a space entry keeps the
            ' original character.
            If wAsc > 32 And wAsc < 128 Then
                wOut = AskitBravo(wAsc)
                If wOut = " " Then wOut = wSt
            Else
                wOut = wSt
            End If
            wSB.Append(wOut)
        Next
        wStrRet = wSB.ToString
        Return wStrRet
    End Function

End Class
