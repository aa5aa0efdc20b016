' Starts the application. Main fills public module fields that the rest of the program reads, in
' this order: file configuration, the local SQL CE database (cn), device and language settings, a
' server check, then many option flags from BazaKonfigCE. After that it shows frmGlavna modally.
' Resources are loaded twice, first in the default culture and again once the configured language
' is known. The Finally block in Main closes cn and the server session only if the local
' connection was made. PovrziSeCE and PovrziSeSrv open the local and server connections, and
' ZemiParamOdSrv reads one server setting.
Imports System.Data.SqlServerCe 'Za SqlCe objekti
Imports System.IO 'za path
Imports wMobSerPec.BarKodovi.Unv

Module modPrv
    ''' <summary>
    ''' Holds the main form once Main creates it.
    ''' </summary>
    Private GlavnaForma As Form
    ''' <summary>
    ''' Shared local database connection. PovrziSeCE opens it, and the Finally block in Main closes
    ''' it.
    ''' </summary>
    Public cn As SqlCeConnection
    ''' <summary>
    ''' "D" or "N". Main derives it from the pocket_pc setting.
    ''' </summary>
    Public DaliPocketPC As String = "N"
    ''' <summary>
    ''' Defaults for PovrziSeSrv. Main replaces the user name and password with values from
    ''' BazaKonfigCE.
    ''' </summary>
    Public ImeNaSQLServerot As String = "sqlserver.example"
    Public ImeNaBazata As String = "wtrgVIN"
    Public ImeNaUserot As String = "Korisnik1"
    Public Passwordot As String = "PASSWORD_PLACEHOLDER"
    Private Kultura As String = "MK"
    ''' <summary>
    ''' Folder of the running assembly, with a trailing backslash.
    ''' </summary>
    Public PatekaKonfig As String = Path.GetDirectoryName( _
    System.Reflection.Assembly.GetExecutingAssembly().Location) & "\"
    Public PatekaXml As String = "\wIzves\"
    ''' <summary>
    ''' Main replaces this path with Konfig.ImeBazaSpec when that value is not blank.
    ''' </summary>
    Public ImeBazaCE As String = "\wmob\wMobMagDob.sdf"

    Public PrikPaketiZaImaKomerc As String


    Public Enum Jazici
        MK
        Alb
        Angl
        SR
        HR
    End Enum
    ''' <summary>
    ''' Only SymbolMC70 devices get a subtype assigned.
    ''' </summary>
    Public Enum PodTipUredi
        Standard
        SymbolMC5574
    End Enum
    Public Enum KoiUredi
        Unitech
        Ipaq
        Dalsavan
        BezBKCitac
        SymbolMC70
        SymbolMC50
        SymbolMC30
        TedikoHHP
    End Enum
    Public PodTipUred As PodTipUredi
    Public KojUred As KoiUredi

    Public MojBarKod As IfcBarKodUnv

    ''' <summary>
    ''' Option flags, mostly "D"/"N" strings. The initial values are defaults, and Main overwrites
    ''' most of them with the raw configuration value. Only a few are reset to a default when the
    ''' value comes back empty.
    ''' </summary>
    Public PrikNabCena As String = "D"
    Public PoKojaCena As String = "P" 'P-po mag, N-Po nab
    Public CeniSoDDV As String = "D"
    Public TipKontrBr As String = "MADAT"
    Public OrgSoLotovi As String = "D"
    Public OrgEdRabati3 As String = ""
    Public UcesDodOdArt As String = ""
    Public SpecTitle As String = ""
    Public TekovnaOrgEd As String = ""
    Public MozeFaktBezNarac As String = ""
    Public DokCZaPrenOdSoArt As String = ""
    Public PrasPaketiPriScan As String = ""
    Public PrevzBezLokac As String = ""
    Public DefTipNar As String = ""
    ''' <summary>
    ''' Stays Nothing unless PrasPaketiPriScan holds something other than "", "D" or "N".
    ''' </summary>
    Public acTipDokPrasPak As String() = Nothing
    Dim TipNarSamoMag As String = ""
    Public acTipNarSamoMag As String() = Nothing
    Public ProvNajstarLot As String = ""
    Public ElkSme As String = ""
    Public PovrziPriAppStart As String = "D"
    Public DanCenaKatDob As String = "N"
    Public DanCenaNabCKatArt As String = "D"
    Public VratiDokCena As String = "N"
    Public VratiMagCena As String = "D"
    Public ProvDozvArt As String = "N"
    Public TekKomint As String = ""
    Public ListaTipNar As String = ""
    Public KlkChrSifArtPrivBar As Integer = 6
    Public PosebniStavkiIstaSifra As String = "N"
    Public ZalOdDrugaOE As String = ""
    Public ProvOptZal As String = "N"
    Public PocChrTezinaPrivBar As Integer = 8
    Public DolzTezinaPrivBar As Integer = 5
    Public SifArtVoPrivBar As String = "D"
    Public TipNarPovrat As String = ""
    Public DaliResize As String = "N"
    Public ProcNabCenaZaDob As Decimal = 0
    Public SifraDobZaProcNabCena As String = ""
    Public VratiDanMagCenaVoDok As String = ""
    Public TipDokMoraNar As String = ""
    Public ZaokrFra As Integer = 0
    Public TipDokPovrat As String = ""
    Public DaliDDVObvrznik As Boolean = True
    Public ProveriMagCena As String = "N"
    Public DozvNerazreseni As String = "D"
    Public StatDokFors As String = ""
    Public ProvDozvKomint As String = "N"
    Public Kgr_AltKolic As String = "N"
    Public BarKodBlok As Boolean = False
    Public Jazik As Jazici = Jazici.MK
    ''' <summary>
    ''' Main exits early, without the main form, when the local database cannot be opened, the
    ''' server parameter read fails, or the user answers No after a failed option load.
    ''' </summary>
    Public Sub Main()
        Dim i As Integer
        Dim RezPov As Boolean = False
        Dim sPod As String
        AnalizaArgumenti()

        Try
            ' Failures while reading the file configuration are ignored, and startup continues
            ' with the current values.
            Konfig.ZemiOsnPodOdKonfig()
        Catch
        End Try

        If Not Konfig.ImeBazaSpec.Trim = "" Then ImeBazaCE = Konfig.ImeBazaSpec

        ' The default culture "MK" is loaded first so that messages during the database connection
        ' are already localized.
        ResNasi.PostaviIminja(Kultura)
        ResNasi.ResTekDaj()
        Try
            Dim Vo2 As Boolean = False
            ' The loop body runs at most once, because i starts at 0. A False from PovrziSeCE
            ' leaves Main at once. An exception from it is swallowed and leaves Vo2 False, so the
            ' option block below is skipped.
            Do While (Vo2 = False) And (i < 1)
                i += 1
                If (1 = 1) Then
                    Try
                        If PovrziSeCE(False) = True Then
                            RezPov = True
                            Vo2 = True
                        Else
                            Exit Sub
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    Exit Do
                End If
            Loop
            ImeNaUserot = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeKor")
            Passwordot = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("password")
            sPod = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PodTipUred")
            Dim SoPocket As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("pocket_pc")
            KojUred = KoiUredi.Unitech
            ' "AL", "AN", "SR" and "HR" select a language. Any other value keeps MK and the
            ' current culture, and the resources are then reloaded.
            Dim sKultura As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Jazik")
            If sKultura = "AL" Then
                Jazik = Jazici.Alb
                Kultura = sKultura
            ElseIf sKultura = "AN" Then
                Jazik = Jazici.Angl
                Kultura = sKultura
            ElseIf sKultura = "SR" Then
                Jazik = Jazici.SR
                Kultura = sKultura
            ElseIf sKultura = "HR" Then
                Jazik = Jazici.HR
                Kultura = sKultura
            End If
            ResNasi.PostaviIminja(Kultura)
            ResNasi.ResTekDaj()

            ' pocket_pc letters map to devices: P Dalsavan, X BezBKCitac, S SymbolMC70, 3
            ' SymbolMC30, K SymbolMC50, A TedikoHHP, D Ipaq. Anything else, including empty, stays
            ' Unitech. For example, "K" gives SymbolMC50 and DaliPocketPC "D".
            If SoPocket <> "" Then
                If SoPocket = "P" Then
                    KojUred = KoiUredi.Dalsavan
                ElseIf SoPocket = "X" Then
                    KojUred = KoiUredi.BezBKCitac
                ElseIf SoPocket = "S" Then
                    KojUred = KoiUredi.SymbolMC70
                    ' A PodTipUred value of "5" marks the SymbolMC5574 subtype. Any other value is
                    ' Standard.
                    If sPod = "5" Then
                        PodTipUred = PodTipUredi.SymbolMC5574
                    Else
                        PodTipUred = PodTipUredi.Standard
                    End If
                ElseIf SoPocket = "3" Then
                    KojUred = KoiUredi.SymbolMC30
                ElseIf SoPocket = "K" Then
                    KojUred = KoiUredi.SymbolMC50
                ElseIf SoPocket = "A" Then
                    KojUred = KoiUredi.TedikoHHP
                End If
                DaliPocketPC = SoPocket
                ' DaliPocketPC ends up "D" only for "D", "K" and "S". It stays "N" when pocket_pc
                ' is empty.
                If DaliPocketPC = "D" Then
                    KojUred = KoiUredi.Ipaq
                Else
                    If KojUred = KoiUredi.SymbolMC50 OrElse KojUred = KoiUredi.SymbolMC70 Then
                        DaliPocketPC = "D"
                    Else
                        DaliPocketPC = "N"
                    End If
                End If
            End If

            ' The options are read only after the local connection succeeded.
            If Vo2 = True Then
                TekovnaOrgEd = "1"
                BazaKonfigCE.ZemiStr(Nothing)
                ' Failing to reach the server ends the program. The Finally block still closes cn
                ' because RezPov is True.
                If ZemiParamOdSrv() = False Then
                    MsgBox(ResNasi.Daj("no-connection"))
                    Exit Sub
                End If
                MozeFaktBezNarac = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("MozeFaktBezNarac")
                DokCZaPrenOdSoArt = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DokCZaPrenOdSoArt")
                PovrziPriAppStart = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PovrziPriAppStart")
                ElkSme = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Elk")
                Dim TempKontrBr As String
                TempKontrBr = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("TipKontrBr")
                ' TipKontrBr keeps "MADAT" when the setting is empty.
                If TempKontrBr <> "" Then
                    TipKontrBr = TempKontrBr
                End If

                ListaTipNar = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ListaTipNar").Trim

                ' When the option load fails, the user sees the server address and database name.
                ' No ends startup and Yes continues.
                If PovrziPriAppStart = "D" Then
                    If TekParam.ZemiOpciiodKonfigSQL = False Then
                        Dim s As String = ResNasi.Daj("no-connection") & _
                                    vbNewLine & "Server: " & BazaKonfigCE.TekOpcii.IPAdr & _
                                    vbNewLine & "Baza: " & BazaKonfigCE.TekOpcii.ImeBaza

                        Dim r As MsgBoxResult = MsgBox(s, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Komunikacija")
                        If r = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                End If

                PrasPaketiPriScan = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PrasPaketiPriScan").Trim
                ' PrevzBezLokac is always "D" here, whatever the configuration says.
                PrevzBezLokac = "D"
                ' A comma list such as "10,20" becomes {"10","20"}. The plain flags "D" and "N"
                ' produce no list.
                If PrasPaketiPriScan <> "" AndAlso PrasPaketiPriScan <> "D" AndAlso PrasPaketiPriScan <> "N" Then
                    acTipDokPrasPak = PrasPaketiPriScan.Split(CChar(","))
                End If
                DaliResize = Konv.ObjVoStr(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DaliResize"))
                ' Large screens force resizing. At least 500 high and 400 wide overrides the
                ' configured value with "D".
                If Screen.PrimaryScreen.WorkingArea.Height >= 500 And _
                Screen.PrimaryScreen.WorkingArea.Width >= 400 Then
                    DaliResize = "D"
                End If
                TipNarSamoMag = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("TipNarSamoMag")
                ' Splitting an empty string gives a single empty element, so this array is not
                ' Nothing after this line.
                acTipNarSamoMag = TipNarSamoMag.Split(CChar(","))
                ProvNajstarLot = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ProvNajstarLot")
                ZalOdDrugaOE = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ZalOdDrugaOE")
                ProvOptZal = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ProvOptZal")
                DanCenaKatDob = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DanCenaKatDob")
                DanCenaNabCKatArt = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DanCenaNabCKatArt")
                VratiDokCena = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("VratiDokCena")
                VratiMagCena = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("VratiMagCena")
                ProvDozvArt = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ProvDozvArt")
                KlkChrSifArtPrivBar = Konv.TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("KlkChrSifArtPrivBar"))
                ' Zero or negative values fall back to 6, 8 and 5 respectively.
                If KlkChrSifArtPrivBar <= 0 Then KlkChrSifArtPrivBar = 6
                PosebniStavkiIstaSifra = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PosebniStavkiIstaSifra")
                PocChrTezinaPrivBar = Konv.TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PocChrTezinaPrivBar"))
                If PocChrTezinaPrivBar <= 0 Then PocChrTezinaPrivBar = 8
                DolzTezinaPrivBar = Konv.TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DolzTezinaPrivBar"))
                If DolzTezinaPrivBar <= 0 Then DolzTezinaPrivBar = 5
                SifArtVoPrivBar = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("SifArtVoPrivBar")
                ' Only these five flags get a fallback for blank values. The other fields keep
                ' whatever was read.
                If ProvDozvArt.Trim = "" Then ProvDozvArt = "N"
                If DanCenaKatDob = "" Then DanCenaKatDob = "N"
                If DanCenaNabCKatArt = "" Then DanCenaNabCKatArt = "D"
                If VratiDokCena = "" Then VratiDokCena = "N"
                If VratiMagCena = "" Then VratiMagCena = "D"
                PrikPaketiZaImaKomerc = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PrikPaketiZaImaKomerc")
                TipNarPovrat = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("TipNarPovrat")
                DefTipNar = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DefTipNar")
                ProcNabCenaZaDob = Konv.ObjVoDec(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ProcNabCenaZaDob"))
                SifraDobZaProcNabCena = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("SifraDobZaProcNabCena").Trim
                VratiDanMagCenaVoDok = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("VratiDanMagCenaVoDok")
                TipDokMoraNar = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("TipDokMoraNar")
                TipDokPovrat = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("TipDokPovrat")
                ProveriMagCena = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ProveriMagCena")
                DozvNerazreseni = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DozvNerazreseni")
                StatDokFors = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Stat_Dok_Fors")
                ProvDozvKomint = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ProvDozvKomint")
                Kgr_AltKolic = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Kgr_AltKolic")
                ProcitajVagaKonfig()

                ' Main blocks here until the main form closes, and the cleanup in Finally then
                ' runs.
                Dim frm As New frmGlavna(pnlVer.AppOvaa)
                GlavnaForma = frm
                frm.ShowDialog()

            End If
        Catch ex As Exception
            MsgBox("Sub Main: " & ex.Message)
        Finally
            ' Cleanup errors are ignored so that shutdown always completes.
            Try
                If RezPov = True Then
                    cn.Close()
                    cn.Dispose()

                    MojBarKod = Nothing ' Izminato 04.11.05
                    ZatvoriServerSQL(True, False) ' Izminato 06.11.05
                End If
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Returns False without trying when the user name is blank. Any SqlCeException gives False.
    ''' Other exceptions reach the caller.
    ''' </summary>
    Public Function PovrziSeCE(ByVal OdPrekin As Boolean) As Boolean
        If ImeNaUserot.Trim = "" Then Return False
        Dim s As String
        Try
            cn = New SqlCeConnection("Data Source=" & ImeBazaCE)
            cn.Open()
        Catch ex As SqlCeException
            UnvCE.PrikaziCEGreska(ex)
            ' Only for this native error code does the program offer compaction. After a
            ' successful compaction the user must restart.
            If ex.NativeError = 25017 Then
                MessageBox.Show("Bazata e ostetena." & vbNewLine & "Pritisni ENTER za oporavok/kompaktiranje")
                If UnvCE.KompaktBaza(False, s) = True Then
                    MessageBox.Show("BAZATA E USPESNO KOMPAKTIRANA " & vbNewLine & "POVIKAJ GO PROGRAMOT POVTORNO")
                Else
                    MsgBox("NE MOZE DA SE OTVORI BAZATA -- " & vbNewLine & s)
                End If
            End If
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Uses wAdrServer when it is given and otherwise the module default. It logs in with the
    ''' module user and password and allows 120 seconds to connect.
    ''' </summary>
    Public Function PovrziSeSrv(ByVal OdPrekin As Boolean, ByRef cnSrv As SqlClient.SqlConnection, ByVal wAdrServer As String) As Boolean
        Dim cnstring As String
        Dim s As String
        If wAdrServer = "" Then
            s = ImeNaSQLServerot
        Else
            s = wAdrServer
        End If
        cnstring = "server=" & s & ";database=" & ImeNaBazata & ";user ID=" & ImeNaUserot & _
                        ";password=" & Passwordot & "; Connection Timeout=120"
        ' cnSrv is assigned before Open, so the caller gets the connection object even when
        ' opening fails. The failure is shown and False is returned.
        cnSrv = New SqlClient.SqlConnection(cnstring)
        Try
            cnSrv.Open()
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return False
    End Function
    Private Sub AnalizaArgumenti()
    End Sub
    Function ImaKon() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Returns False only when UnvSQL.KonektirajSeServer cannot connect. A failed query still
    ''' returns True with ZaokrFra set to 0.
    ''' </summary>
    Private Function ZemiParamOdSrv() As Boolean
        Dim DRSrv As SqlClient.SqlDataReader
        Dim CSrv As New SqlClient.SqlCommand
        Dim cnSrv As SqlClient.SqlConnection
        If UnvSQL.KonektirajSeServer(cnSrv, False) = False Then
            Return False
        End If
        Try
            With CSrv
                .Connection = cnSrv
                .CommandType = CommandType.Text
                .CommandText = "SELECT Zaokr_Fra FROM Konfig"
                DRSrv = .ExecuteReader
            End With
            With DRSrv
                If .Read Then
                    ' Only the first row of Konfig is used. With no rows ZaokrFra keeps its
                    ' current value.
                    ZaokrFra = Konv.ObjVoInt(.Item("Zaokr_Fra"))
                End If
                .Close()
            End With
        Catch ex As Exception
            Try
                DRSrv.Close()
            Catch ex1 As Exception
            End Try
            ZaokrFra = 0
        End Try
        ' The server session is closed whether or not the query succeeded.
        ZatvoriServerSQL(False, False)
        Return True
    End Function

End Module
