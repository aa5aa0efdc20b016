' Startup module that holds global settings and the local SQL CE connection. Main loads the
' configuration file, may override the database path, and opens the local database through
' PovrziSeCE. It then loads cached parameters and derives the language, device type and barcode
' flags. Finally it shows frmGlavna modally; when that returns, the Finally block closes the
' connection. PovrziSeSrv opens a separate SQL Server connection into the caller's variable, and
' Zavrsi closes the local one.
Option Strict On
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient

Module modPrv

    ''' <summary>
    ''' Assigned and opened by PovrziSeCE, and closed either in Main's Finally block or in Zavrsi.
    ''' </summary>
    Public cn As SqlCeConnection
    Public cnSrv As SqlConnection

    Public DaliPocketPC As String = "S"

    Public ImeNaSQLServerot As String = "192.168.0.1"
    Public ImeNaBazata As String = "wtrgae"
    ''' <summary>
    ''' Also gates the local database: PovrziSeCE returns False without connecting when this is
    ''' blank.
    ''' </summary>
    Public ImeNaUserot As String = "operater"
    Public Passwordot As String = "<password>"

    Public Kultura As String = "MK"

    Public GlavnaForma As frmGlavna

    ''' <summary>
    ''' The directory of the running assembly plus a trailing backslash, so file names can be
    ''' appended directly.
    ''' </summary>
    Public PatekaKonfig As String = System.IO.Path.GetDirectoryName( _
               System.Reflection.Assembly.GetExecutingAssembly().Location) & "\"

    Public PatekaXml As String = "\wIzves\"
    Public ImeBazaCE As String = "\wmob\wMobPopis.sdf"

    Public KolkuPoDelOdImeArt As Int32

    Public MojBarKod As IfcBarKodUnv

    Public PrikNabCena As String = "D"
    Public PrimiNepoznatiSifri As String = "N"

    Public SpecTitle As String = ""

    Public TekovnaOrgEd As String = ""
    Public AlfaSifArt As String = "N"

    Public Enum KoiUredi
        Unitech
        Ipaq
        Dalsavan
        BezBKCitac
        SymbolMC70
        SymbolMC50
        SymbolMC30
    End Enum
    Public Enum PodTipUredi
        Standard
        SymbolMC5574
    End Enum

    Public KojUred As KoiUredi
    Public PodTipUred As PodTipUredi

    ''' <summary>
    ''' Main resets this to 6 whenever the stored value converts to zero or less.
    ''' </summary>
    Public KlkChrSifArtPrivBar As Int32 = 6

    Public DaliResize As String = "N"
    Public BarKodBlok As Boolean = False

    Public Sub Main()
        Dim PovrzanSo As Boolean = False

        AnalizaArgumenti()

        Try
            ' A failure to read the configuration is swallowed, so startup continues with the
            ' defaults declared above.
            Konfig.ZemiOsnPodOdKonfig()
        Catch
        End Try


        If Konfig.ImeBazaSpec.Trim <> "" Then
            ImeBazaCE = Konfig.ImeBazaSpec
        End If

        Try
            Dim Uspeal As Boolean = False
            Dim Iter As Int32 = 0

            ' The loop runs at most once because Iter becomes 1 on the first pass. A False result
            ' from PovrziSeCE leaves Main through Exit Sub, and PovrzanSo is still False, so
            ' Finally closes nothing. An exception is swallowed instead, leaving Uspeal False,
            ' which later stops the main form from opening.
            While Not Uspeal And Iter < 1
                Iter = Iter + 1
                If True Then
                    Try
                        If PovrziSeCE(False) Then
                            PovrzanSo = True
                            Uspeal = True
                        Else
                            Exit Sub
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    Exit While
                End If
            End While

            ' Loads the cached parameters, which every CacheParamCE read below depends on.
            CacheParamCE.PodigniParamOdBaza()

            Kultura = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("Jazik").Trim
            ' Only EN, AL and MK are accepted; anything else, including blank, falls back to MK
            ' before the resource names are set.
            If Kultura <> "EN" AndAlso Kultura <> "AL" AndAlso Kultura <> "MK" Then
                Kultura = "MK"
            End If
            ResNasi.PostaviIminja(Kultura)
            ResNasi.ResTekDaj()

            Dim TipUred As String = CacheParamCE.ZemiNekoePolePoImeAkoGoIma("pocket_pc")
            Dim PTipUred As String = CacheParamCE.ZemiNekoePolePoImeAkoGoIma("PodTipUred")
            ' Stays Unitech when pocket_pc is blank or matches no case.
            KojUred = KoiUredi.Unitech
            If TipUred <> "" Then
                Select Case TipUred
                    Case "P"
                        KojUred = KoiUredi.Dalsavan
                    Case "X"
                        KojUred = KoiUredi.BezBKCitac
                    Case "S"
                        KojUred = KoiUredi.SymbolMC70
                        If PTipUred = "5" Then
                            PodTipUred = PodTipUredi.SymbolMC5574
                        Else
                            PodTipUred = PodTipUredi.Standard
                        End If
                    Case "K"
                        KojUred = KoiUredi.SymbolMC50
                End Select

                ' Examples: "K" gives SymbolMC50 and DaliPocketPC "D". "D" matches no case, so the
                ' device becomes Ipaq and DaliPocketPC stays "D". "S" gives SymbolMC70 and
                ' DaliPocketPC "N". PodTipUred is set only for "S"; otherwise it keeps the enum
                ' default, Standard.
                DaliPocketPC = TipUred

                If DaliPocketPC = "D" Then
                    KojUred = KoiUredi.Ipaq
                ElseIf KojUred = KoiUredi.SymbolMC50 Then
                    DaliPocketPC = "D"
                Else
                    DaliPocketPC = "N"
                End If

            End If

            ' Only the exact value "D", after trimming, enables the barcode block.
            If CacheParamCE.ZemiNekoePolePoImeAkoGoIma("BlokBarKod").Trim = "D" Then
                BarKodBlok = True
            Else
                BarKodBlok = False

            End If

            KolkuPoDelOdImeArt = Konv.TxtVoInt(CacheParamCE.ZemiNekoePolePoImeAkoGoIma("kolku_podelodimeart"))

            PrimiNepoznatiSifri = CacheParamCE.ZemiNekoePolePoImeAkoGoIma("PrimiNepoznatiSifri")

            KlkChrSifArtPrivBar = Konv.TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("KlkChrSifArtPrivBar"))
            If KlkChrSifArtPrivBar <= 0 Then KlkChrSifArtPrivBar = 6

            DaliResize = Konv.ObjVoStr(CacheParamCE.ZemiNekoePolePoImeAkoGoIma("DaliResize"))

            ' True only when the local database opened, so the org unit and main form are never
            ' touched without a connection.
            If Uspeal Then

                TekovnaOrgEd = BazaBrDokCE.SvojaOrgEd()
                AlfaSifArt = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("AlfaSifArt")

                Dim f1 As New frmGlavna(pnlVer.AppOvaa)
                GlavnaForma = f1
                ' Blocks until the main form closes; Main then continues to Finally, which closes
                ' cn.
                f1.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Sub Main: " & ex.Message)
        Finally
            Try
                If PovrzanSo Then
                    cn.Close()
                    cn.Dispose()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the database opened and BazaSiteCE.CmdInicSite completed. On a
    ''' SqlCeException it closes the connection, shows the error and returns False. For native error
    ''' 25017 it first attempts a compaction and asks the user to start the program again. Other
    ''' exception types are not caught here.
    ''' </summary>
    Public Function PovrziSeCE(ByVal OdPrekin As Boolean) As Boolean
        Dim Greska As String = Nothing

        If ImeNaUserot.Trim = "" Then Return False

        Try
            cn = New SqlCeConnection("Data Source=" + ImeBazaCE)
            cn.Open()

            BazaSiteCE.CmdInicSite()

        Catch ExSql As SqlCeException
            If Not cn Is Nothing Then
                cn.Close()
                cn.Dispose()
            End If
            UnvCE.PrikaziCEGreska(ExSql)

            If ExSql.NativeError = 25017 Then
                MessageBox.Show("Bazata e ostetena." + Chr(13) + Chr(10) + "Pritisni ENTER za oporavok/kompaktiranje")
                If UnvCE.KompaktBaza(False, Greska) Then
                    MessageBox.Show("BAZATA E USPESNO KOMPAKTIRANA " & Chr(13) + Chr(10) & "POVIKAJ GO PROGRAMOT POVTORNO")
                Else
                    MsgBox("NE MOZE DA SE OTVORI BAZATA -- " & Chr(13) & Chr(10) & Greska)
                End If

            End If
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' The ByRef parameter shares its name with the module field cnSrv, so the field changes only
    ''' if the caller passes it. The connection timeout is 120 seconds.
    ''' </summary>
    Public Function PovrziSeSrv(ByRef cnSrv As SqlConnection, ByVal wAdrServer As String, _
               ByVal wImeBaza As String, ByVal wImeUser As String, _
               ByVal wPwd As String) As Boolean

        Dim stConn As String = "server=" & wAdrServer & _
               ";database=" & wImeBaza & _
               ";user ID=" & wImeUser & _
               ";password=" & wPwd & _
               "; Connection Timeout=120"

        cnSrv = New SqlConnection(stConn)

        Try
            cnSrv.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' The unopened SqlConnection stays assigned to the caller's variable after the failure
            ' is reported.
            Return False
        End Try
        Return True
    End Function

    Private Sub AnalizaArgumenti()

    End Sub

    Public Function ImaKon() As Boolean
        ' Always returns True.
        ImaKon = True
    End Function

    ''' <summary>
    ''' Errors while closing are ignored, so this can be called whether or not the connection was
    ''' ever opened.
    ''' </summary>
    Public Sub Zavrsi()
        Try
            If Not cn Is Nothing Then
                cn.Close()
                cn.Dispose()
            End If
        Catch
        End Try

        Try
            If Not GlavnaForma Is Nothing Then
                MsgBox("Zatvaram")
            End If
        Catch
        End Try
        
    End Sub

    Public Sub PocniNovDok()
        ' Requires GlavnaForma, which Main assigns just before showing the main form.
        GlavnaForma.PocniNovDokPrazen()
    End Sub

End Module
