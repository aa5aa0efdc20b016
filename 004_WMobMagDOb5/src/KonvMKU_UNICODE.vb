' Converts text to a string of UTF-16 code units through a shared 128-entry table indexed by
' character code, where each entry holds a high byte and a low byte. InicMap fills the table with
' an identity mapping, then DodajMap overwrites selected letters and punctuation so they get high
' byte &H4 and a new low byte. CistoKonv builds the table on first use, maps each character to a
' byte pair, and decodes the pairs with Encoding.Unicode. Characters below &H20 or from &H80 to
' &HFF are copied unchanged.
Imports System.Text

Public Class KonvMKU_UNICODE
    Private Structure MapAscUnicode
        Public OrigChar As Char
        Public Prvbajt As Byte
        Public VtorBajt As Byte
    End Structure
    ''' <summary>
    ''' Holds 128 entries (indices 0 to 127), one for each character code that CistoKonv looks up.
    ''' </summary>
    Private Shared acMap(127) As MapAscUnicode
    ''' <summary>
    ''' Set only at the end of InicMap, so CistoKonv rebuilds the table until one full
    ''' initialisation has finished.
    ''' </summary>
    Private Shared IniciranAcMap As Boolean = False
    Public Shared Sub InicMap()


        Dim i As Integer
        For i = 0 To 127
            acMap(i).OrigChar = Chr(&HFF)
        Next i


        ' Identity defaults: high byte 0 and low byte equal to the code. Any character not
        ' overwritten below therefore comes out unchanged.
        For i = 0 To 127
            acMap(i).OrigChar = CChar(Chr(i))
            acMap(i).Prvbajt = &H0
            acMap(i).VtorBajt = CByte(i)
        Next i

        'drugi specifikacii(za nas)
        '?1040-?1071
        DodajMap("A", &H4, &H10)
        ' Worked example: "a" (&H61) becomes bytes &H30, &H04, which decode to code unit &H0430.
        DodajMap("a", &H4, &H30)

        DodajMap("B", &H4, &H11)
        DodajMap("b", &H4, &H31)

        DodajMap("V", &H4, &H12)
        DodajMap("v", &H4, &H32)

        DodajMap("G", &H4, &H13)
        DodajMap("g", &H4, &H33)

        DodajMap("D", &H4, &H14)
        DodajMap("d", &H4, &H34)


        ' Punctuation is remapped as well, so "\ | @ ` ] } ^ ~ [ {" no longer come out as
        ' themselves after conversion.
        DodajMap("\", &H4, &H3)
        DodajMap("|", &H4, &H53)


        DodajMap("E", &H4, &H15)
        DodajMap("e", &H4, &H35)


        DodajMap("@", &H4, &H16)
        DodajMap("`", &H4, &H36)


        DodajMap("Z", &H4, &H17)
        DodajMap("z", &H4, &H37)


        DodajMap("Y", &H4, &H5)
        DodajMap("y", &H4, &H55)


        DodajMap("I", &H4, &H18)
        DodajMap("i", &H4, &H38)


        DodajMap("J", &H4, &H8)
        DodajMap("j", &H4, &H58)


        DodajMap("K", &H4, &H1A)
        DodajMap("k", &H4, &H3A)


        DodajMap("L", &H4, &H1B)
        DodajMap("l", &H4, &H3B)


        DodajMap("Q", &H4, &H9)
        DodajMap("q", &H4, &H59)


        DodajMap("M", &H4, &H1C)
        DodajMap("m", &H4, &H3C)


        DodajMap("N", &H4, &H1D)
        DodajMap("n", &H4, &H3D)


        DodajMap("W", &H4, &HA)
        DodajMap("w", &H4, &H5A)


        DodajMap("O", &H4, &H1E)
        DodajMap("o", &H4, &H3E)


        DodajMap("P", &H4, &H1F)
        DodajMap("p", &H4, &H3F)


        DodajMap("R", &H4, &H20)
        DodajMap("r", &H4, &H40)


        DodajMap("S", &H4, &H21)
        DodajMap("s", &H4, &H41)


        DodajMap("T", &H4, &H22)
        DodajMap("t", &H4, &H42)


        DodajMap("U", &H4, &H23)
        DodajMap("u", &H4, &H43)


        DodajMap("]", &H4, &HC)
        DodajMap("}", &H4, &H5C)


        DodajMap("^", &H4, &H27)
        DodajMap("~", &H4, &H47)


        DodajMap("X", &H4, &HF)
        DodajMap("x", &H4, &H5F)


        DodajMap("C", &H4, &H26)
        DodajMap("c", &H4, &H46)


        DodajMap("H", &H4, &H25)
        DodajMap("h", &H4, &H45)


        DodajMap("F", &H4, &H24)
        DodajMap("f", &H4, &H44)


        DodajMap("[", &H4, &H28)
        DodajMap("{", &H4, &H48)


        'dokoi nema DodajMap nedefiniran e a LevBajt se zema da e 0

        IniciranAcMap = True
    End Sub
    ''' <summary>
    ''' Overwrites one table entry; the last call for a given character wins. The character's code
    ''' must be 0 to 127 or the array index fails.
    ''' </summary>
    Private Shared Sub DodajMap(ByVal wChar As Char, ByVal PrvBajt As Byte, ByVal VtorBajt As Byte)

        Dim RedAc As Integer
        RedAc = Asc(wChar)
        'Asc("B") = &H42


        acMap(RedAc).OrigChar = wChar
        acMap(RedAc).Prvbajt = PrvBajt
        acMap(RedAc).VtorBajt = VtorBajt
    End Sub
    ''' <summary>
    ''' Returns True and sets wTargetStr to the converted text; on any exception it shows the
    ''' message and returns False with wTargetStr left empty. An empty input gives a zero-length
    ''' byte array, an empty result and True.
    ''' </summary>
    Public Shared Function CistoKonv(ByVal wOrigStr As String, ByRef wTargetStr As String) As Boolean
        If Not (IniciranAcMap) Then InicMap()

        Dim RezBool As Boolean = False
        ' Cleared before the Try, so a failure part-way never leaves a partly converted string in
        ' the caller's variable.
        wTargetStr = ""

        Dim myEncoder As Encoding = Encoding.Unicode
        Try
            Dim nBr, UkBr, izBr As Integer
            Dim VK_LeftBajt As Byte
            Dim VK_DesBajt As Byte

            nBr = wOrigStr.Length
            ' Two bytes per character; for example a 3-character input needs a 6-byte buffer.
            UkBr = nBr * 2
            Dim RezByteNiza(UkBr - 1) As Byte
            For izBr = 0 To nBr - 1

                ' Convert.ToByte throws OverflowException for characters above &HFF, so such input
                ' ends in the Catch branch.
                VK_DesBajt = Convert.ToByte(Convert.ToChar(wOrigStr.Substring(izBr, 1)))
                If VK_DesBajt < &H20 OrElse VK_DesBajt > &H7F Then
                    VK_LeftBajt = &H0
                Else
                    If acMap(VK_DesBajt).OrigChar = Chr(&HFF) Then
                        VK_LeftBajt = &H0
                    Else
                        VK_LeftBajt = acMap(VK_DesBajt).Prvbajt
                        VK_DesBajt = acMap(VK_DesBajt).VtorBajt
                    End If
                End If
                ' Low byte first, then high byte: the little-endian order that Encoding.Unicode
                ' expects.
                RezByteNiza(izBr * 2) = VK_DesBajt
                RezByteNiza((izBr * 2) + 1) = VK_LeftBajt
            Next

            wTargetStr = myEncoder.GetString(RezByteNiza, 0, UkBr)
            RezBool = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return RezBool
    End Function
    Private Shared Function qwe() As Boolean
        Dim myEncoder As Encoding = Encoding.Unicode


    End Function
End Class
