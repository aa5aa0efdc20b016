' Prints one article label on a serial printer, in one of two ways. The XML constructor loads a
' layout: each column of the first row of the file's first table is a key and its cell is the
' value, and each pair is fed to EtikParam.NapolniParamPoVrednost to fill the private Param
' structure. PecEtikFlex builds the printer command lines itself from Param and the article's
' name, code, barcode and price, and draws text as images through TekstKakoSlika. PecEtikMZ320
' ignores Param and fills placeholders in a template file under modPrv.PatekaXml instead. Both
' methods open the given port if needed, write to it, wait and then close it.
Imports System.IO.Ports
Imports System.IO
Imports WMobMagDOb5.BazaKatartCE


Public Class Etiketi
    ''' <summary>
    ''' Starts with default field values. Only the XML constructor fills it, and PecEtikFlex reads
    ''' it without knowing whether loading succeeded.
    ''' </summary>
    Private Param As EtikParam.EtikParamStru
    Public Sub New()
        CistoNew("")
    End Sub
    Public Sub New(ByVal PatekaXML As String)
        CistoNew(PatekaXML)
    End Sub

    ''' <summary>
    ''' Loading happens only when the trimmed path is non-empty and names an existing file.
    ''' Otherwise Param stays at its defaults and the caller gets no signal.
    ''' </summary>
    Private Sub CistoNew(ByVal Pateka As String)
        Pateka = Pateka.Trim

        If Pateka = "" Then Exit Sub
        If Not ProveriFajl(Pateka) Then Exit Sub
        NapolniXML(Pateka)

    End Sub

    ''' <summary>
    ''' Read and parse errors are shown in a message box and turned into False instead of
    ''' propagating.
    ''' </summary>
    Private Function NapolniXML(ByVal Pateka As String) As Boolean
        Dim Uspeh As Boolean = False
        Try
            Dim MyDataSet As New DataSet
            MyDataSet.ReadXml(Pateka)

            NapolniParam(MyDataSet)
            Uspeh = True
        Catch IOEx As System.IO.IOException
            MsgBox(IOEx.Message, MsgBoxStyle.Critical, "IOEX: NapolniXML")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "EX: NapolniXML")
        End Try

        NapolniXML = Uspeh

    End Function
    ''' <summary>
    ''' Only the first row of the first table is used, and an empty table leaves Param untouched. A
    ''' column named ETIK_SIRINA with cell "400" becomes NapolniParamPoVrednost("ETIK_SIRINA",
    ''' "400", Param), updating the class field itself. An exception stops the loop but keeps the
    ''' fields already set.
    ''' </summary>
    Private Sub NapolniParam(ByVal dsOdXML As DataSet)
        Dim col As DataColumn, sParam As String, vrednost As String
        If dsOdXML.Tables(0).Rows.Count = 0 Then Exit Sub
        Try
            For Each col In dsOdXML.Tables(0).Columns
                sParam = col.ColumnName
                vrednost = Konv.ObjVoStr(dsOdXML.Tables(0).Rows(0).Item(sParam))
                EtikParam.NapolniParamPoVrednost(sParam, vrednost, Param)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "EX: NapolniParam")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the file exists. An invalid path makes FileInfo throw, which is shown
    ''' and treated as False.
    ''' </summary>
    Private Function ProveriFajl(ByVal Pateka As String) As Boolean
        Dim Uspeh As Boolean = False
        Try
            Dim FileInfo1 As FileInfo = New FileInfo(Pateka)
            Uspeh = FileInfo1.Exists
        Catch IOEx As System.IO.IOException
            MsgBox(IOEx.Message, MsgBoxStyle.Critical, "IOEX: Proverka")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "EX: Proverka")
        End Try

        ProveriFajl = Uspeh
    End Function

    ''' <summary>
    ''' Needs a layout loaded by the XML constructor. It copies Param into locals, splits the price
    ''' and builds the fonts. It then writes one command block line by line: the header with the
    ''' label height, the name image, an optional barcode, the price between CONCAT and ENDCONCAT,
    ''' the currency image, the code and BrTrg lines, and finally FORM and PRINT.
    ''' </summary>
    Public Function PecEtikFlex(ByRef pComPort As SerialPort, ByVal wArtPolinja As ArtPolinja) As Boolean

        Dim wEtik_Sirina, wEtik_Visina As Integer

        wEtik_Sirina = Param.Etik_Sirina
        wEtik_Visina = Param.Etik_Visina

        'SIFRA_ART_VIDLIVA
        '        SIFRA_ART_X
        '        SIFRA_ART_Y
        '        SIFRA_ART_FONT_NAME
        'SIFRA_ART_FONT_SIZE
        '        SIFRA_ART_FONT_BOLD
        '        SIFRA_ART_FONT_ITALIC
        '        SIFRA_ART_FONT_UNDERLINED
        '        SIFRA_ART_ALIGNMENT
        '        SIFRA_ART_LINEALIGNMENT
        '        SIFRA_ART_RAMKA
        '        SIFRA_ART_PARAM
        '        IMEART_X
        '        IMEART_Y
        '        IMEART_SIRINA
        '        IMEART_VISINA
        '        IMEART_ALIGNMENT
        '        IMEART_LINEALIGNMENT
        '        IMEART_RAMKA
        '        IMEART_FONT_NAME
        'IMEART_FONT_SIZE
        '        IMEART_FONT_BOLD
        '        IMEART_FONT_ITALIC
        '        IMEART_FONT_UNDERLINED
        '        IMEART_KIRILICA
        '        IMEART_FONT_LATIN
        '        BARKOD_TIP
        '        BARKOD_POZICIJA
        '        BARKOD_VISINA
        '        BARKOD_X
        '        BARKOD_Y
        '        BARKOD_PARAM
        '        BARKOD_TEXT_PARAM
        '        CENA_X
        '        CENA_Y
        '        CENA_PARAM
        '        CENA_PARI_PARAM
        '        VALUTA_X
        '        VALUTA_Y
        '        VALUTA_SIRINA
        '        VALUTA_VISINA
        'VALUTA_FONT_SIZE
        '        VALUTA_KIRILICA
        '        VALUTA_OPIS

        Dim ImeArt_X, ImeArt_Y, ImeArt_Sirina, ImeArt_Visina As Integer
        Dim ImeArt_Alignment, ImeArt_LineAlignment As String, ImeArt_Ramka As Boolean
        Dim ImeArt_Font_Name, ImeArt_Font_Latin As String, ImeArt_Font_Size As Single
        Dim ImeArt_Font_Bold, ImeArt_Font_Italic, ImeArt_Font_Underlined, ImeArt_Kirilica As Boolean

        ImeArt_X = Param.ImeArt_X
        ImeArt_Y = Param.ImeArt_Y
        ImeArt_Sirina = Param.ImeArt_Sirina
        ImeArt_Visina = Param.ImeArt_Visina
        ImeArt_Alignment = Param.ImeArt_Alignment
        ImeArt_LineAlignment = Param.ImeArt_LineAlignment
        ImeArt_Ramka = Param.ImeArt_Ramka
        ImeArt_Font_Name = Param.ImeArt_Font_Name
        ImeArt_Font_Latin = Param.ImeArt_Font_Latin
        ImeArt_Font_Size = Param.ImeArt_Font_Size
        ImeArt_Font_Bold = Param.ImeArt_Font_Bold
        ImeArt_Font_Italic = Param.ImeArt_Font_Italic
        ImeArt_Font_Underlined = Param.ImeArt_Font_Underlined
        ImeArt_Kirilica = Param.ImeArt_Kirilica


        Dim BarKod_Tip As String, BarKod_Pozicija As String, BarKod_Visina As Integer
        Dim BarKod_X As Integer, BarKod_Y As Integer, BarKod_Param As String, BarKod_Text_Param As String

        BarKod_Tip = Param.BarKod_Tip
        BarKod_Pozicija = Param.BarKod_Pozicija
        BarKod_Visina = Param.BarKod_Visina
        BarKod_X = Param.BarKod_X
        BarKod_Y = Param.BarKod_Y
        BarKod_Param = Param.BarKod_Param
        BarKod_Text_Param = Param.BarKod_Text_Param

        Dim Cena_X As Integer, Cena_Y As Integer, Cena_Param As String, Cena_Pari_Param As String

        Cena_X = Param.Cena_X
        Cena_Y = Param.Cena_Y
        Cena_Param = Param.Cena_Param
        Cena_Pari_Param = Param.Cena_Pari_Param

        Dim Valuta_X, Valuta_Y, Valuta_Sirina, Valuta_Visina, Valuta_Font_Size, Sifra_Art_X, Sifra_Art_Y As Integer
        Dim Valuta_Opis, Sifra_Art_Param As String

        Valuta_X = Param.Valuta_X
        Valuta_Y = Param.Valuta_Y
        Valuta_Sirina = Param.Valuta_Sirina
        Valuta_Visina = Param.Valuta_Visina
        Valuta_Font_Size = Param.Valuta_Font_Size
        Sifra_Art_X = Param.Sifra_Art_X
        Sifra_Art_Y = Param.Sifra_Art_Y
        Sifra_Art_Param = Param.Sifra_Art_Param

        Valuta_Opis = Param.Valuta_Opis

        ' A Nothing string compares equal to "" in Visual Basic, so a layout without
        ' IMEART_FONT_NAME also falls back to Arial.
        If ImeArt_Font_Name = "" Then ImeArt_Font_Name = "Arial"

        Dim ImeArt As String, Bar As String, NekojBarKod As String
        Dim Sifra_Art As String, Cena As String, CenaInt As Decimal, CenaDec As Decimal
        Dim wCena_Int As Decimal
        Dim gl As String
        Dim HexBr As String

        ImeArt = wArtPolinja.ImeArt.Trim
        Sifra_Art = wArtPolinja.Sifra_Art.Trim
        Bar = wArtPolinja.Nom.Trim

        ' Price split: 12.5 rounds to 12.50, Floor gives 12, and the remainder times 100 gives 50,
        ' so Cena is "12" and gl is "50". For 7.05 the remainder 5 is padded to "05".
        wCena_Int = System.Math.Round(wArtPolinja.Cena, 2)
        CenaInt = System.Math.Floor(Convert.ToDouble(wCena_Int))
        CenaDec = (wCena_Int - CenaInt) * 100
        Cena = CenaInt.ToString("0")
        gl = CenaDec.ToString("0").PadLeft(2, "0"c)

        HexBr = ""


        Dim MaxLnTxt As Integer
        MaxLnTxt = 8

        Dim StilImeArt As Drawing.FontStyle


        If ImeArt_Font_Bold Then
            StilImeArt = FontStyle.Bold
        Else
            StilImeArt = FontStyle.Regular
        End If


        ' The currency font also uses the article-name font name. A size of 0, as left by a
        ' missing key, makes the Font constructor throw ArgumentException before the port is
        ' opened, so nothing is sent.
        Dim fntArtT As New System.Drawing.Font(ImeArt_Font_Name, ImeArt_Font_Size, StilImeArt)
        Dim fntValuta As New System.Drawing.Font(ImeArt_Font_Name, Valuta_Font_Size, Drawing.FontStyle.Regular)

        ' The port is opened only if it is closed. It is closed again at the end, so it does not
        ' stay open after a successful print.
        If Not pComPort.IsOpen Then pComPort.Open()

        With pComPort
            .WriteLine("! 0 200 200 " & wEtik_Visina & " 1")
            .WriteLine("IN-DOTS")
            .WriteLine("LEFT")
            .WriteLine("BAR-SENSE")

            ' The single ImeArt_Kirilica flag decides whether both the article name and, further
            ' down, Valuta_Opis go through KonvMKU_UNICODE.CistoKonv before being drawn.
            If ImeArt_Kirilica Then
                KonvMKU_UNICODE.CistoKonv(ImeArt, ImeArt)
            End If
            TekstKakoSlika.PrintTxtKakoSlikaHex_Brzo(ImeArt, pComPort, fntArtT, ImeArt_X, ImeArt_Y, ImeArt_Sirina, ImeArt_Visina, MaxLnTxt)

            ' The barcode is sent only when Nom is non-empty, between a BARCODE-TEXT line carrying
            ' BarKod_Text_Param and a BARCODE-TEXT OFF line. With Tip "V", Param "1 1", height 50,
            ' X 20, Y 100 and Nom "123", the command is "VB 128  1 1 50 20 100 123", with two
            ' spaces after 128. Any other Tip drops the leading V.
            If Bar <> "" Then
                NekojBarKod = Konv.ObjVoStr(IIf(BarKod_Tip = "V", "V", "")) & "B 128 "

                NekojBarKod = NekojBarKod & " " & BarKod_Param & " " & BarKod_Visina & " " & BarKod_X & " " & BarKod_Y & " "
                NekojBarKod = NekojBarKod & Bar
                .WriteLine("BARCODE-TEXT " & BarKod_Text_Param)
                .WriteLine(NekojBarKod)
                .WriteLine("BARCODE-TEXT OFF")
            End If
            .WriteLine("CONCAT " & Cena_X & " " & Cena_Y)

            Dim BrCifri As Integer
            BrCifri = Cena.Length
            ' Whole parts shorter than five digits get leading spaces from " ".PadRight(10 - 2 *
            ' length): 8 for "7", 6 for "12" and 2 for "1234". Five or more digits are sent
            ' unpadded.
            If BrCifri < 5 Then
                Cena = " ".PadRight(10 - 2 * BrCifri) & Cena
            End If

            .WriteLine(Cena_Param & " " & Cena)

            .WriteLine(Cena_Pari_Param & " " & gl)

            .WriteLine("ENDCONCAT")

            If ImeArt_Kirilica Then
                KonvMKU_UNICODE.CistoKonv(Valuta_Opis, Valuta_Opis)
            End If
            TekstKakoSlika.PrintTxtKakoSlikaHex_Brzo(Valuta_Opis, pComPort, fntValuta, Valuta_X, Valuta_Y, Valuta_Sirina, Valuta_Visina, 0)

            Sifra_Art = "(" & Sifra_Art & ")"

            .WriteLine("T " & Sifra_Art_Param & " " & Sifra_Art_X & " " & Sifra_Art_Y & " " & Sifra_Art)
            ' Reuses the barcode X, with a Y of BarKod_Y minus 25, and is sent whether or not a
            ' barcode was printed.
            .WriteLine("T 7 0 " & BarKod_X & " " & (BarKod_Y - 25) & " TK:" & wArtPolinja.BrTrg)

            .WriteLine("FORM")
            .WriteLine("PRINT")

            System.Threading.Thread.Sleep(500)
        End With

        pComPort.Close()
        fntArtT.Dispose()
        fntValuta.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' Does not use Param. It reads the whole template, replaces its tokens with the article's
    ''' values and sends the result in one Write. When the template is missing it shows a message
    ''' and returns False without touching the port.
    ''' </summary>
    Public Function PecEtikMZ320(ByRef pComPort As SerialPort, ByVal wArtPolinja As ArtPolinja) As Boolean

        Dim Path As String

        Dim ImeArt, Bar As String
        Dim Sifra_Art As String, Cena As String, CenaInt As Decimal, CenaDec As Decimal
        Dim wCena_Int As Decimal
        Dim CenaPar As String
        Dim gl As String


        ImeArt = wArtPolinja.ImeArt.Trim
        Sifra_Art = wArtPolinja.Sifra_Art.Trim
        Bar = wArtPolinja.Nom.Trim

        wCena_Int = System.Math.Round(wArtPolinja.Cena, 2)
        CenaInt = System.Math.Floor(Convert.ToDouble(wCena_Int))
        CenaDec = (wCena_Int - CenaInt) * 100
        Cena = CenaInt.ToString("0")
        gl = CenaDec.ToString("0").PadLeft(2, "0"c)

        CenaPar = ""

        Path = modPrv.PatekaXml & "MZ320.Lbl"
        If System.IO.File.Exists(Path) Then

            Dim wIme1, wIme2 As String

            Dim sr As StreamReader = New StreamReader(Path)
            Dim LabelTxt As String

            LabelTxt = sr.ReadToEnd()
            sr.Close()

            ' Every "000" is first swapped for the ChrW(1) marker, so the following "00"
            ' replacement cannot consume the whole-price slot. For example, "000.00" becomes
            ' marker + ".00", then marker + "." + gl, and the marker later becomes the padded
            ' whole part. Replace covers the whole text, so every such digit run anywhere in the
            ' template is substituted.
            Dim CenaOznaka As String = ChrW(1)
            LabelTxt = LabelTxt.Replace("000", CenaOznaka)
            LabelTxt = LabelTxt.Replace("00", gl)

            ' Whole parts are right-aligned in three characters: "7" becomes "  7" and "12"
            ' becomes " 12". Three or more digits go in unchanged.
            If Cena.Length = 1 Then
                LabelTxt = LabelTxt.Replace(CenaOznaka, "  " & Cena)
            ElseIf Cena.Length = 2 Then
                LabelTxt = LabelTxt.Replace(CenaOznaka, " " & Cena)
            Else
                LabelTxt = LabelTxt.Replace(CenaOznaka, Cena)
            End If

            wIme1 = ""
            wIme2 = ""

            RazdeliString(ImeArt, wIme1, wIme2, 18)

            LabelTxt = LabelTxt.Replace("#ImeArt1", wIme1)
            LabelTxt = LabelTxt.Replace("#ImeArt2", wIme2)

            LabelTxt = LabelTxt.Replace("#Barkod", Bar)

            LabelTxt = LabelTxt.Replace("#SifraArt", "(" & Sifra_Art & ")")

            If Not pComPort.IsOpen Then pComPort.Open()
            With pComPort
                .Write(LabelTxt)
                System.Threading.Thread.Sleep(500)

            End With

            System.Threading.Thread.Sleep(500)
        Else
            MsgBox("File Does Not Exist" & Path)
            Return False
        End If

        pComPort.Close()
        Return True
    End Function

    ''' <summary>
    ''' Splits the trimmed wIme for two-line printing; if it fits in wSir characters, all of it goes
    ''' to wIme1. Otherwise the loop walks back from position wSir to a space and breaks there,
    ''' dropping that space. With wSir 18, "Whole milk 1 litre carton" finds the space at position
    ''' 13, giving "Whole milk 1" and "litre carton". wIme2 has no length limit.
    ''' </summary>
    Private Shared Sub RazdeliString(ByVal wIme As String, ByRef wIme1 As String, ByRef wIme2 As String, ByVal wSir As Integer)
        Dim wLen As Integer
        Dim i As Integer
        Dim wProna As Boolean
        Dim wIme_tmp As String
        wIme_tmp = Trim(wIme)
        wLen = Len(wIme_tmp)
        wProna = False
        If wLen <= wSir Then
            wIme1 = wIme_tmp
            wIme2 = ""
            Exit Sub
        End If
        For i = 1 To wSir
            If Mid(wIme_tmp, wSir - (i - 1), 1) = " " Then
                wProna = True
                wIme1 = Mid(wIme_tmp, 1, wSir - i)
                wIme2 = Mid(wIme_tmp, wSir - i + 2)
                Exit For
            End If
        Next
        ' With no space in the first wSir characters, the text is cut hard: a 20-letter word
        ' splits into 18 and 2.
        If Not wProna Then
            wIme1 = Mid(wIme_tmp, 1, wSir)
            wIme2 = Mid(wIme_tmp, wSir + 1)
        End If
    End Sub
End Class
