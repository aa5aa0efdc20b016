' Prints packing lists as plain text and control codes on a serial printer through PecIfc, which
' wraps a CFPrinting.SmartDevicePrintEngine port. PecDok.PecatiDok prints a whole list in one
' pass. It loads the header and the EKonfig settings, gathers the items into StavkiSite, and
' prints pages of 45 rows with a repeated header. It ends with a per-article summary built by
' PopolniSubRep. The EdenRed methods instead print one row per call through the shared state of
' PecIzv, opening the job on the first row and closing it in EdenRedPecatiKraj. PecIfc.Pocni must
' run before any other output call, because it loads the printer type that selects the escape
' codes.
Imports System.Data.SqlServerCe
Public Class PecDok
    ''' <summary>
    ''' Header and configuration texts for one printout. PodgotviParam sets every field to an empty
    ''' string first, so later PadRight and concatenation never meet Nothing.
    ''' </summary>
    Private Structure OpstiPolinja
        ' Podatoci za ispis od KONFIG
        Public TDolu1 As String
        Public TDolu2 As String
        Public TDolu3 As String
        Public Potpis1 As String
        Public Potpis2 As String
        Public ImePret As String
        Public Adresa As String
        Public Smetka As String
        Public Smetka2 As String
        Public Smetka3 As String
        Public Smetka4 As String
        Public Telefon As String

        ' Podatoci za PREZEMANJE ZNACAJNI 
        Public NaslovFakt As String
        Public DanBr As String

        Public ImeKup As String
        Public AdrKup As String
        Public MstKup As String
        Public PostaKup As String
        Public PrometKup As String
        Public ImeObj As String
        Public sBrDok As String
        Public NaKojaPorta As String
        Public KojaFak As String
    End Structure
    ''' <summary>
    ''' One row of the per-article summary: the total quantity and the number of item rows
    ''' (packages) merged for one article code.
    ''' </summary>
    Public Structure SubRepStavki
        Dim BarKod As String
        Dim SifArt As String
        Dim ImeArt As String
        Dim EdMera As String
        Dim Kolicina As Decimal
        Dim Paketi As Integer
    End Structure
    ''' <summary>
    ''' STSR holds the summary rows and it holds the index of the last used one. Both are shared, so
    ''' the summary keeps growing across calls until a row with Rbr 1 restarts it.
    ''' </summary>
    Private Shared STSR() As SubRepStavki
    Private Shared it As Integer
    Public Shared StavkiSite() As BazaPakListaStavCE.PakStavPolinja
    Private Shared PecSpecKom As PecIzv
    ''' <summary>
    ''' These belong to the row-by-row printing of EdenRedPecati: the flag marks an open job, and
    ''' VkTezina sums the weights printed in it.
    ''' </summary>
    Private Shared bPocnatoPec As Boolean = False
    Private Shared VkTezina As Decimal = 0

    ''' <summary>
    ''' Parameters are loaded before the port is opened because the port name comes from EKonfig.
    ''' Pocni must run before ResetPrn and ResetFont, which choose codes by the printer type that
    ''' Pocni loads; "1" as the second argument means really print.
    ''' </summary>
    Public Shared Sub PecatiDok(ByVal SifOe As String, ByVal BrojPak As String)
        Dim OpstiPod As OpstiPolinja
        Dim MojPec As PecIfc

        ' podgotvuvanje na parametri 
        PodgotviParam(OpstiPod, SifOe, BrojPak)

        MojPec = New PecIfc
        ' inicijaliziraj printer
        MojPec.Pocni(OpstiPod.NaKojaPorta, "1")
        MojPec.ResetPrn()
        MojPec.ResetFont()
        PecatiNaslov(MojPec, OpstiPod)

        ' zapocni so rabota so printerot
        PecatiStavkiNormal(MojPec, OpstiPod)

        MojPec.NovaStrana()
        ' Zavrsi so rabota so printerot
        MojPec.Gotovo()
    End Sub

    ''' <summary>
    ''' Resets every field, then reads the list header, the item rows (passed StavkiSite, which
    ''' PecatiStavkiNormal prints) and the first EKonfig row.
    ''' </summary>
    Private Shared Sub PodgotviParam(ByRef OpstiPod As OpstiPolinja, ByVal SifOe As String, ByVal BrPak As String)
        ' Default port, replaced below only when EKonfig.KojComPortPec is not empty.
        OpstiPod.NaKojaPorta = "COM1:"
        ' Pemet od bazata
        OpstiPod.TDolu1 = ""
        OpstiPod.TDolu2 = ""
        OpstiPod.TDolu3 = ""
        OpstiPod.Potpis1 = ""
        OpstiPod.Potpis2 = ""
        OpstiPod.ImePret = ""
        OpstiPod.Adresa = ""
        OpstiPod.Smetka = ""
        OpstiPod.Smetka2 = ""
        OpstiPod.Smetka3 = ""
        OpstiPod.Smetka4 = ""
        OpstiPod.Telefon = ""
        OpstiPod.NaslovFakt = ""
        OpstiPod.DanBr = ""
        OpstiPod.ImeKup = ""
        OpstiPod.AdrKup = ""
        OpstiPod.MstKup = ""
        OpstiPod.PostaKup = ""
        OpstiPod.PrometKup = ""
        OpstiPod.ImeObj = ""
        OpstiPod.sBrDok = ""
        OpstiPod.KojaFak = ""

        Dim StrPak As BazaPakListaCE.PakListaPolinja
        BazaPakListaCE.ZemiStr(SifOe, BrPak, StrPak)

        BazaPakListaStavCE.ZemiStr(False, SifOe, BrPak, StavkiSite, Nothing)

        OpstiPod.sBrDok = ""
        With OpstiPod
            ' Example: SifOe "01" and BrPak "15" give "PAKING LISTA BR. 01/15", six spaces, then
            ' the list date as dd.MM.yyyy.
            .NaslovFakt = "PAKING LISTA BR. " + SifOe + "/" + BrPak + "      " + Format(StrPak.Datum, "dd.MM.yyyy")
        End With

        Dim cmd As New SqlCeCommand
        Dim dr As SqlCeDataReader
        With cmd
            .Connection = cn
            .CommandType = CommandType.Text
            .Parameters.Clear()
            .CommandText = "Select * from EKonfig"
            dr = .ExecuteReader
        End With
        With dr
            ' Only the first EKonfig row is used. With no row, every text stays empty and the port
            ' stays COM1:.
            If .Read Then
                OpstiPod.ImePret = Konv.ObjVoStr(dr.Item("ImePret")).Trim
                OpstiPod.Adresa = Konv.ObjVoStr(dr.Item("Adresa")).Trim
                ' The EKonfig column Smetka is stored in Smetka3.
                OpstiPod.Smetka3 = Konv.ObjVoStr(dr.Item("Smetka")).Trim
                OpstiPod.Telefon = Konv.ObjVoStr(dr.Item("Telefon")).Trim
                OpstiPod.TDolu1 = Konv.ObjVoStr(dr.Item("TDolu1")).Trim
                OpstiPod.TDolu2 = Konv.ObjVoStr(dr.Item("TDolu2")).Trim
                OpstiPod.TDolu3 = Konv.ObjVoStr(dr.Item("TDolu3")).Trim
                OpstiPod.Potpis1 = Konv.ObjVoStr(dr.Item("Potpis1")).Trim
                OpstiPod.Potpis2 = Konv.ObjVoStr(dr.Item("Potpis2")).Trim
                OpstiPod.DanBr = Konv.ObjVoStr(dr.Item("DanBr")).Trim
                Dim KojP As String
                KojP = Konv.ObjVoStr(dr.Item("KojComPortPec")).Trim
                If KojP <> "" Then
                    OpstiPod.NaKojaPorta = KojP
                End If
            End If
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Prints the item rows 70 columns wide (3 + 1 + 15 + 7 + 30 + 3 + 11), breaking pages, then
    ''' the total, the summary and blank lines to fill the last page.
    ''' </summary>
    Private Shared Sub PecatiStavkiNormal(ByVal MojPec As PecIfc, ByVal OpstiPod As OpstiPolinja)
        Dim WPecRed As String
        Dim iBrojac, WULice, iStrana As Integer
        ' This local hides the shared VkTezina, so the list total here never touches the
        ' row-by-row total.
        Dim VkTezina As Decimal
        WULice = 0
        iStrana = 1
        VkTezina = 0
        ' With no items, no body, titles or summary are printed.
        If StavkiSite Is Nothing Then Exit Sub
        MojPec.PecElite(True)
        PecatiNaslovKoloniNormal(MojPec)
        For j As Integer = 0 To UBound(StavkiSite) Step 1
            WPecRed = ""
            iBrojac = j
            WULice += 1
            ' The article name is padded and then cut to exactly 30 characters and the unit to 3,
            ' so they cannot shift the quantity column. The barcode and code are only padded, so
            ' longer values push the row right.
            WPecRed = Format(StavkiSite(iBrojac).Rbr, "##0").PadLeft(3) + " " _
                    + StavkiSite(iBrojac).BarKodPak.PadRight(15) _
                    + StavkiSite(iBrojac).Sifra_Art.PadRight(7) _
                    + StavkiSite(iBrojac).ImeArt.PadRight(30).Substring(0, 30) _
                    + StavkiSite(iBrojac).EdMera.PadRight(3).Substring(0, 3) _
                    + Format(StavkiSite(iBrojac).Kolic, "###,###0.000").PadLeft(11)
            ' Rbr - 1 is the summary index: a row with Rbr 1 restarts the summary, and every other
            ' row is merged by article code.
            PopolniSubRep(StavkiSite(iBrojac).BarKodPak, StavkiSite(iBrojac).Sifra_Art, StavkiSite(iBrojac).ImeArt _
                                , StavkiSite(iBrojac).Kolic, StavkiSite(iBrojac).Rbr - 1)
            ' WULice counts rows on the current page. When it reaches 46, a rule, form feed,
            ' header, page number and column titles are printed, and the row then starts the new
            ' page as row 1, so each page holds 45 rows.
            If WULice > 45 Then
                MojPec.PecRedica("-".PadLeft(96, CChar("-")))
                WULice = 1
                iStrana = iStrana + 1
                MojPec.PecElite(False)
                MojPec.NovaStrana()
                PecatiNaslov(MojPec, OpstiPod)
                PocetokNePrvaStrana(MojPec, OpstiPod, iStrana)
                MojPec.PecElite(True)
                PecatiNaslovKoloniNormal(MojPec)
            End If
            MojPec.PecRedica(WPecRed)
            VkTezina = VkTezina + StavkiSite(iBrojac).Kolic
        Next
        MojPec.PecRedica("_".PadLeft(96, CChar("_")))
        ' "Vkupno:" padded to 58 plus the 12-column total ends at column 70, under the quantity
        ' column.
        MojPec.PecRedica("Vkupno:".PadRight(58) + Format(VkTezina, "###,###0.000").PadLeft(12))
        PecatiSubRep(MojPec)
        Dim PotR As Integer
        ' Fills the rest of the page: with 10 rows on the last page, 36 blank lines follow the
        ' summary.
        PotR = 46 - WULice
        If PotR > 0 Then MojPec.NovRed(46 - WULice)
        MojPec.PecElite(False)
    End Sub
    ''' <summary>
    ''' Merges one item row into STSR by article code, adding its quantity and counting it as one
    ''' package.
    ''' </summary>
    Private Shared Sub PopolniSubRep(ByVal Barkod As String, ByVal SifArt As String, ByVal ImeArt As String, ByVal Kolicina As Decimal, ByVal bTekovnastavka As Integer)
        ' Prebaruva dali artiklot veke postoi vo zbirot
        Dim Nasel As Boolean
        ' Index 0 recreates the array with a single entry and resets it, dropping any earlier
        ' list's summary.
        If bTekovnastavka = 0 Then
            it = 0
            ReDim STSR(bTekovnastavka)
            STSR(bTekovnastavka).SifArt = SifArt
            STSR(bTekovnastavka).ImeArt = ImeArt
            STSR(bTekovnastavka).Kolicina = Kolicina
            STSR(bTekovnastavka).Paketi = 1
        Else
            Nasel = False
            Dim itow2 As Integer
            Dim iNas As Integer
            Dim PS As String
            ' Linear search over every entry. Example: rows A 2.5, B 1, A 3 give A with 5.500 and
            ' 2 packages, and B with 1.000 and 1 package.
            For itow2 = 0 To UBound(STSR)
                PS = STSR(itow2).SifArt
                If STSR(itow2).SifArt = SifArt Then
                    iNas = itow2
                    Nasel = True
                    Exit For
                End If
            Next itow2
            If Nasel = False Then
                it = it + 1
                ReDim Preserve STSR(it)
                STSR(it).SifArt = SifArt
                STSR(it).ImeArt = ImeArt
                STSR(it).Kolicina = Kolicina
                STSR(it).Paketi = 1
            Else
                STSR(iNas).Kolicina = STSR(iNas).Kolicina + Kolicina
                STSR(iNas).Paketi = STSR(iNas).Paketi + 1
            End If

        End If
    End Sub

    ''' <summary>
    ''' Prints the bold header used on every page.
    ''' </summary>
    Private Shared Sub PecatiNaslov(ByVal MojPec As PecIfc, ByVal OpstiPod As OpstiPolinja)
        With MojPec
            .PecDebeli(True)
            ' The company name is padded to 68 columns so that today's date, not the list date,
            ' ends the line.
            .PecRedica(OpstiPod.ImePret.PadRight(68) + (Format(Date.Today, "dd.MM.yyyy")))
            .PecRedica(OpstiPod.Adresa)
            .NovRed(1)
            ' The title is right-aligned in 60 columns. Longer titles print unpadded.
            .PecRedica(OpstiPod.NaslovFakt.PadLeft(4 * 15))
            .NovRed(2)
            .PecDebeli(False)
        End With
    End Sub
    ''' <summary>
    ''' Column titles match the row layout: 3 + 1 + 15 + 37 + 3 + 11 = 70, where 37 spans the code
    ''' and the name.
    ''' </summary>
    Private Shared Sub PecatiNaslovKoloniNormal(ByVal MojPec As PecIfc)
        MojPec.PecRedica("R.".PadLeft(3) + " " + "Barkod".PadRight(15) + "Artikl".PadRight(37) + "Edm" + "Kolicina".PadLeft(11))
        MojPec.PecRedica("br.".PadLeft(3) + " " + "sifra  ime".PadLeft(25))
        MojPec.PecRedica("_".PadLeft(96, CChar("_")))
    End Sub
    ''' <summary>
    ''' The page number is printed under the repeated header on every page after the first.
    ''' </summary>
    Private Shared Sub PocetokNePrvaStrana(ByVal MojPec As PecIfc, ByVal OpstiPod As OpstiPolinja, ByVal Strana As Integer)
        With MojPec
            .PecElite(True)
            .PecRedica("Strana: " + Strana.ToString())
            .PecElite(False)
        End With
    End Sub
    ''' <summary>
    ''' Signature block: a 30-character rule, the stamp and control labels on one line, then place
    ''' and date.
    ''' </summary>
    Private Shared Sub PecatiDolu(ByVal MojPec As PecIfc, ByVal OpstiPod As OpstiPolinja)
        MojPec.PecRedica("_".PadLeft(10 * 3, CChar("_")))
        MojPec.PecRedica("Stembil i potpis na ovlasteno lice" + "Oznaka na kontrola i datum".PadLeft(40))
        MojPec.PecRedica("Mesto i datum")
    End Sub
    ''' <summary>
    ''' Summary rows are 53 columns wide (7 + 30 + 5 + 11), matching the 53-character rules.
    ''' </summary>
    Private Shared Sub PecatiSubRep(ByVal MojPec As PecIfc)
        With MojPec
            .PecElite(True)
            Dim ws As String
            .PecRedica("*".PadLeft(96, CChar("*")))
            .PecRedica("Artikl".PadRight(37) + "Pak.".PadLeft(5) + "Kolicina".PadLeft(11))
            .PecRedica("sifra  ime")
            .PecRedica("_".PadLeft(53, CChar("_")))
            For itow As Integer = 0 To UBound(STSR)
                ws = STSR(itow).SifArt.PadRight(7) _
                    + STSR(itow).ImeArt.PadRight(30).Substring(0, 30) _
                    + Format(STSR(itow).Paketi, "#0").PadLeft(5) _
                    + Format(STSR(itow).Kolicina, "###,###0.000").PadLeft(11)
                .PecRedica(ws)
            Next itow
            .PecRedica("_".PadLeft(53, CChar("_")))
            .PecElite(False)
        End With
    End Sub

    ''' <summary>
    ''' Row-by-row mode builds a 68-column row (15 + 7 + 30 + 16) that matches PecIzv's column
    ''' titles. The first call after a finished job opens the printer and prints the headers.
    ''' </summary>
    Public Shared Sub EdenRedPecati(ByVal OdBarKod As String, ByVal SifArt As String, ByVal ImeArt As String, ByVal EdMera As String, ByVal Tezina As Decimal)
        Dim PecatRed As String = OdBarKod.PadRight(15) _
        + SifArt.PadRight(7) _
        + ImeArt.PadRight(30).Substring(0, 30) _
        + Format(Tezina, "###,###0.000").PadLeft(16)
        If Not bPocnatoPec Then ' Pecati zaglavja 
            Dim NovBroj As Integer
            ' The next packing list number appears only in the title, as "PAKING LISTA BR. 1/"
            ' followed by that number.
            NovBroj = BazaPakListaCE.SledenBrojPak()
            bPocnatoPec = True
            VkTezina = 0
            PecSpecKom = New PecIzv
            PecIzv.PecatiPocni("1", NovBroj.ToString, Date.Today)
            PecIzv.PecatiNaslov()
            PecIzv.PecatiNaslovKoloniNormal()
        End If
        VkTezina = VkTezina + Tezina
        PecIzv.PecatiStavkiNormal(PecatRed)
    End Sub
    ''' <summary>
    ''' Prints the summary with the total given by the caller, and only while a job is open;
    ''' otherwise the call does nothing.
    ''' </summary>
    Public Shared Sub EdenRedSubRep(ByVal ST() As SubRepStavki, ByVal wVkTezina As Decimal)
        If bPocnatoPec Then
            PecIzv.PecatiSubRep(ST, wVkTezina)
        End If
    End Sub
    ''' <summary>
    ''' Closes the port and clears the flag, so the next EdenRedPecati starts a new document with a
    ''' new number and a zero total.
    ''' </summary>
    Public Shared Sub EdenRedPecatiKraj()
        If bPocnatoPec Then
            PecIzv.PecatiKraj()
            PecSpecKom = Nothing
            bPocnatoPec = False
        End If
    End Sub
End Class
''' <summary>
''' Sends text and printer control codes to a serial port, or nothing at all when started in mode
''' "2".
''' </summary>
Public Class PecIfc
    ''' <summary>
    ''' Created only by Pocni and only when LibPecat is not "2".
    ''' </summary>
    Private SerPec As CFPrinting.SmartDevicePrintEngine
    ''' <summary>
    ''' Printer type and companion setting from BazaKonfigCE.ZemiPrn, shared by all instances.
    ''' TekLibPecat is shared too, so the latest Pocni decides for every instance.
    ''' </summary>
    Public Shared TekKojP As String = ""
    Public Shared TekMak As String = ""
    Public Shared TekLibPecat As String = ""

    Sub Pocni(ByVal KojComPort As String, ByVal LibPecat As String)
        TekLibPecat = LibPecat
        ' Mode "2" opens no port, and every output method then sends nothing.
        If TekLibPecat = "2" Then ' Ne printaj
        Else
            SerPec = New CFPrinting.SmartDevicePrintEngine
            SerPec.Port = KojComPort
            SerPec.OpenMoj()
        End If

        ' The printer type is fetched only while it is empty, so it is read once and then reused.
        ' If ZemiPrn leaves it empty, it is asked for again on the next Pocni.
        If TekKojP = "" Then
            BazaKonfigCE.ZemiPrn(TekKojP, TekMak, "")
        End If
    End Sub
    Sub Gotovo()
        If TekLibPecat = "2" Then Exit Sub ' Ne printaj
        SerPec.CloseMoj()
        SerPec = Nothing
    End Sub
    ''' <summary>
    ''' ESC @ is the ESC/P printer initialize. Only type "E" gets a reset.
    ''' </summary>
    Sub ResetPrn()
        Select Case TekKojP
            Case "E"
                CistoPec(Chr(27) + "@")
        End Select
    End Sub
    ''' <summary>
    ''' For type "E", ESC M selects elite (12 cpi) and ESC P returns to pica (10 cpi), as in ESC/P.
    ''' Other types get ESC : to start and DC2 to end.
    ''' </summary>
    Sub PecElite(ByVal Pocetok As Boolean)
        Select Case TekKojP
            Case "E"
                If Pocetok Then
                    CistoPec(Chr(27) + "M")
                Else
                    CistoPec(Chr(27) + "P")
                End If
            Case Else
                If Pocetok Then
                    CistoPec(Chr(27) + ":")
                Else : CistoPec(Chr(18))
                End If
        End Select
    End Sub
    ''' <summary>
    ''' SI turns condensed print on and DC2 turns it off. DC2 is also the code PecElite sends to end
    ''' elite on non-"E" printers.
    ''' </summary>
    Sub PecCondensed(ByVal Pocetok As Boolean)
        If Pocetok Then
            CistoPec(Chr(15))
        Else : CistoPec(Chr(18))
        End If
    End Sub
    ''' <summary>
    ''' ESC E turns bold on and ESC F turns it off.
    ''' </summary>
    Sub PecDebeli(ByVal Pocetok As Boolean)
        If Pocetok Then
            CistoPec(Chr(27) + "E")
        Else : CistoPec(Chr(27) + "F")
        End If
    End Sub
    ''' <summary>
    ''' SO starts double-width print and DC4 cancels it.
    ''' </summary>
    Sub PecOgromni(ByVal Pocetok As Boolean)
        If Pocetok Then
            CistoPec(Chr(14))
        Else
            CistoPec(Chr(20))
        End If
    End Sub
    ''' <summary>
    ''' Turns off every text mode. Because PecElite depends on TekKojP, Pocni must run first.
    ''' </summary>
    Sub ResetFont()
        PecOgromni(False)
        PecDebeli(False)
        PecCondensed(False)
        PecElite(False)
    End Sub
    Sub PecTekst(ByVal Tekst As String)
        CistoPecBrz(Tekst)
    End Sub
    Sub PecRedica(ByVal Tekst As String)
        CistoPecBrz(Tekst + vbCrLf)
    End Sub
    ''' <summary>
    ''' A count of zero or less sends nothing.
    ''' </summary>
    Sub NovRed(ByVal BrReda As Integer)
        For i As Integer = 0 To BrReda - 1
            CistoPec(vbCrLf)
        Next
    End Sub
    ''' <summary>
    ''' Form feed ejects the current page.
    ''' </summary>
    Sub NovaStrana()
        CistoPec(Chr(12))
    End Sub
    Sub CistoPec(ByVal Tekst As String)
        CistoPecBrz(Tekst)
    End Sub
    ''' <summary>
    ''' Tries up to three times. A PrintMoj result of 0 is a failure: a message box is shown and the
    ''' send is retried, while any other result ends the loop. After three failures the text is
    ''' dropped and the caller is not told; mode "2" leaves at once.
    ''' </summary>
    Sub CistoPecBrz(ByVal Tekst As String)
        For iW As Integer = 1 To 3
            Dim WRez As Integer
            If TekLibPecat = "2" Then ' Ne printaj
                Exit For
            Else
                WRez = SerPec.PrintMoj(Tekst)
            End If
            If WRez = 0 Then
                MsgBox("Proveri go printerot i kablite")
            Else : Exit For
            End If
        Next
    End Sub
    Sub Ejec()
        If TekLibPecat = "2" Then Exit Sub ' Ne printaj
    End Sub
End Class
''' <summary>
''' Shared printer state for row-by-row printing. Calls go PecatiPocni, PecatiNaslov,
''' PecatiNaslovKoloniNormal, PecatiStavkiNormal for each row, PecatiSubRep, then PecatiKraj.
''' </summary>
Public Class PecIzv
    ''' <summary>
    ''' A single PecIfc serves all calls. PecatiPocni opens its port and PecatiKraj closes it.
    ''' </summary>
    Public Shared MojPec As PecIfc = New PecIfc
    Public Structure OpstiPolinja
        ' Podatoci za ispis od KONFIG
        Public TDolu1 As String
        Public TDolu2 As String
        Public TDolu3 As String
        Public Potpis1 As String
        Public Potpis2 As String
        Public ImePret As String
        Public Adresa As String
        Public Smetka As String
        Public Smetka2 As String
        Public Smetka3 As String
        Public Smetka4 As String
        Public Telefon As String

        ' Podatoci za PREZEMANJE 
        Public NaslovFakt As String
        Public DanBr As String

        Public ImeKup As String
        Public AdrKup As String
        Public MstKup As String
        Public PostaKup As String
        Public PrometKup As String
        Public ImeObj As String
        Public sBrDok As String
        Public NaKojaPorta As String
        Public KojaFak As String
        Public LibPecat As String ' Da ne se ispruva
    End Structure
    Public Shared OpstiPod As OpstiPolinja
    ''' <summary>
    ''' Set by PecatiPocni before PodgotviParam builds the title from it.
    ''' </summary>
    Private Shared dDatum As String

    ''' <summary>
    ''' Does the same as PecDok.PodgotviParam but writes the shared OpstiPod, takes the date from
    ''' dDatum and loads no items.
    ''' </summary>
    Private Shared Sub PodgotviParam(ByVal SifOe As String, ByVal BrPak As String)
        OpstiPod.NaKojaPorta = "COM1:"
        ' Pemet od bazata
        OpstiPod.TDolu1 = ""
        OpstiPod.TDolu2 = ""
        OpstiPod.TDolu3 = ""
        OpstiPod.Potpis1 = ""
        OpstiPod.Potpis2 = ""
        OpstiPod.ImePret = ""
        OpstiPod.Adresa = ""
        OpstiPod.Smetka = ""
        OpstiPod.Smetka2 = ""
        OpstiPod.Smetka3 = ""
        OpstiPod.Smetka4 = ""
        OpstiPod.Telefon = ""
        OpstiPod.NaslovFakt = ""
        OpstiPod.DanBr = ""
        OpstiPod.ImeKup = ""
        OpstiPod.AdrKup = ""
        OpstiPod.MstKup = ""
        OpstiPod.PostaKup = ""
        OpstiPod.PrometKup = ""
        OpstiPod.ImeObj = ""
        OpstiPod.sBrDok = ""
        OpstiPod.KojaFak = ""

        OpstiPod.sBrDok = ""
        With OpstiPod
            .NaslovFakt = "PAKING LISTA BR. " + SifOe + "/" + BrPak + "      " + dDatum
        End With

        Dim cmd As New SqlCeCommand
        Dim dr As SqlCeDataReader
        With cmd
            .Connection = cn
            .CommandType = CommandType.Text
            .Parameters.Clear()
            .CommandText = "Select * from EKonfig"
            dr = .ExecuteReader
        End With
        With dr
            If .Read Then
                OpstiPod.ImePret = Konv.ObjVoStr(dr.Item("ImePret")).Trim
                OpstiPod.Adresa = Konv.ObjVoStr(dr.Item("Adresa")).Trim
                OpstiPod.Smetka3 = Konv.ObjVoStr(dr.Item("Smetka")).Trim
                OpstiPod.Telefon = Konv.ObjVoStr(dr.Item("Telefon")).Trim
                OpstiPod.TDolu1 = Konv.ObjVoStr(dr.Item("TDolu1")).Trim
                OpstiPod.TDolu2 = Konv.ObjVoStr(dr.Item("TDolu2")).Trim
                OpstiPod.TDolu3 = Konv.ObjVoStr(dr.Item("TDolu3")).Trim
                OpstiPod.Potpis1 = Konv.ObjVoStr(dr.Item("Potpis1")).Trim
                OpstiPod.Potpis2 = Konv.ObjVoStr(dr.Item("Potpis2")).Trim
                OpstiPod.DanBr = Konv.ObjVoStr(dr.Item("DanBr")).Trim
                Dim KojP As String
                KojP = Konv.ObjVoStr(dr.Item("KojComPortPec")).Trim
                If KojP <> "" Then
                    OpstiPod.NaKojaPorta = KojP
                End If
            End If
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' The date is formatted first because PodgotviParam reads it. The port is then opened with
    ''' "1", meaning really print.
    ''' </summary>
    Public Shared Sub PecatiPocni(ByVal SifOe As String, ByVal BrPak As String, _
                           ByVal Datum As Date)
        dDatum = Format(Datum, "dd.MM.yyyy")
        PodgotviParam(SifOe, BrPak)
        MojPec.Pocni(OpstiPod.NaKojaPorta, "1")
        MojPec.ResetPrn()
        MojPec.ResetFont()
    End Sub
    Public Shared Sub PecatiNaslov()
        With MojPec
            .PecDebeli(True)
            .PecRedica(OpstiPod.ImePret.PadRight(68) + (Format(Date.Today, "dd.MM.yyyy")))
            .PecRedica(OpstiPod.Adresa)
            .NovRed(1)
            .PecRedica(OpstiPod.NaslovFakt.PadLeft(4 * 15))
            .NovRed(2)
            .PecDebeli(False)
        End With
    End Sub
    ''' <summary>
    ''' 15 + 37 + 3 + 13 = 68 columns, matching the rows built by PecDok.EdenRedPecati. The rule is
    ''' 96 characters wide.
    ''' </summary>
    Public Shared Sub PecatiNaslovKoloniNormal()
        With MojPec
            .PecElite(True)
            .PecRedica("Barkod".PadRight(15) + "Artikl".PadRight(37) + "Edm" + "Kolicina".PadLeft(13))
            .PecRedica("sifra  ime".PadLeft(25))
            .PecRedica("_".PadLeft(8 * 12, CChar("_")))
            .PecElite(False)
        End With
    End Sub
    ''' <summary>
    ''' Each row is printed in elite and followed by a switch back, so text printed between rows
    ''' returns to the normal pitch.
    ''' </summary>
    Public Shared Sub PecatiStavkiNormal(ByVal sRed As String)
        With MojPec
            .PecElite(True)
            .PecRedica(sRed)
            .PecElite(False)
        End With
    End Sub
    Public Shared Sub PocetokNePrvaStrana(ByVal Strana As Integer)
        With MojPec
            .PecElite(True)
            .PecRedica("Strana: " + Strana.ToString())
            .PecElite(False)
        End With
    End Sub
    ''' <summary>
    ''' Prints the total and the per-article summary supplied by the caller. "Vkupno " (7) plus 61
    ''' columns ends at 68, under the quantity column. Names are padded to 30 but not cut, so longer
    ''' names widen their row.
    ''' </summary>
    Public Shared Sub PecatiSubRep(ByVal ST() As PecDok.SubRepStavki, ByVal vkTezina As Decimal)
        With MojPec
            .PecElite(True)
            Dim ws As String
            .PecRedica("_".PadLeft(96, CChar("_")))
            .PecRedica("Vkupno " + Format(vkTezina, "###,###0.000").PadLeft(61))
            .NovRed(3)
            .PecRedica("*".PadLeft(96, CChar("*")))
            .PecRedica("Artikl".PadRight(37) + "Pak.".PadLeft(5) + "Kolicina".PadLeft(11))
            .PecRedica("sifra  ime")
            .PecRedica("_".PadLeft(48, CChar("_")))
            For itow As Integer = 0 To UBound(ST)
                ws = ST(itow).SifArt.PadRight(7) _
                    + ST(itow).ImeArt.PadRight(30) _
                    + Format(ST(itow).Paketi, "#0").PadLeft(5) _
                    + Format(ST(itow).Kolicina, "###,###0.000").PadLeft(11)
                .PecRedica(ws)
            Next itow
            .PecRedica("_".PadLeft(48, CChar("_")))
            .PecElite(False)
        End With
    End Sub

    ''' <summary>
    ''' Prints two blank lines, ejects the page with a form feed, then closes the port.
    ''' </summary>
    Public Shared Sub PecatiKraj()
        With MojPec
            .PecElite(True)
            .NovRed(2)
            .PecElite(False)
            .NovaStrana()
            .Gotovo()
        End With
    End Sub
End Class
