Imports System.Data.SqlClient
Imports wMobPopis.wMobTrans
Imports wMobPopis.Konv


Partial Public Class pnlVer

    'NOVO
    Public Shared AppOvaa As String = "wMobPopis5"

    ''' <summary>
    ''' Shown verbatim in the disabled fields by Prikazi; nothing else in the panel reads these
    ''' three values.
    ''' </summary>
    Private wVer As String = "2.5"
    Private wBuild As String = "10232"
    Private wDatum As String = "10.03.2011"

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi

    'Voska za da moze da nema problemi so iskacuvanje
    Private bVoForma As OpstForm

    ''' <summary>
    ''' Raised with Kraj by the exit button; the panel does not hide or close itself.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)


    Private txtApp As OpstParLblTxt
    Private txtVer As OpstParLblTxt
    Private txtBuild As OpstParLblTxt
    Private txtDatum As OpstParLblTxt

    Private WithEvents cmdZemiVer As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok

    ''' <summary>
    ''' The overlay controls are created here at declaration, so DrugoInic and the Resize handler
    ''' can configure them without null checks.
    ''' </summary>
    Private txtTest As New TextBox
    Private WithEvents pnlTest As New Panel
    Private WithEvents cmdZatvoriTest As New Button
    Private WithEvents cmdPovtoriTest As New Button

    Public Sub New(ByVal VoForma As OpstForm)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bVoForma = VoForma

        ' Must follow InitializeComponent, because DrugoInic adds controls and fills the fields.
        DrugoInic()

    End Sub

    Private Sub DrugoInic()

        ' Fields are stacked 25 pixels apart (y = 10, 35, 60, 85) at x=80 and width 110; captions
        ' come from ResNasi.Daj except the fixed "Build:".
        txtApp = New OpstParLblTxt(Me, 80, 10, 110, ResNasi.Daj("aplikacija") + ":")
        txtVer = New OpstParLblTxt(Me, 80, 35, 110, ResNasi.Daj("verzija") + ":")
        txtBuild = New OpstParLblTxt(Me, 80, 60, 110, "Build:")
        txtDatum = New OpstParLblTxt(Me, 80, 85, 110, ResNasi.Daj("datum") + ":")


        cmdIzlez = New OpstButtonLok(Me, 120, 190, 100, 30, "k-izlez")
        cmdZemiVer = New OpstButtonLok(Me, 10, 190, 100, 30, "k-zemiver") 'NOVO

        ' With no FTP server configured, the version download button is hidden and only the exit
        ' button remains.
        If zemiUrl.ftpServer.Trim = "" Then
            'NOVO
            cmdZemiVer.Visible = False
        End If

        '---------------------------------------

        With txtTest
            .Multiline = True
            .Dock = DockStyle.Fill
            .BackColor = Color.Black
            .ForeColor = Color.Lime
            .ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            .WordWrap = True
            ' A failure creating the font leaves the default font instead of aborting
            ' initialization.
            Try
                .Font = New Font("Arial", 8, FontStyle.Regular)
            Catch ex As Exception
            End Try
        End With

        With pnlTest
            ' The overlay starts hidden; TestirajWebServis shows it and cmdZatvoriTest_Click hides
            ' it again.
            .Visible = False
            .Controls.Add(txtTest)
            .Controls.Add(cmdZatvoriTest)
            .Controls.Add(cmdPovtoriTest)

            .BackColor = Color.LightGray
        End With

        Prikazi()

    End Sub

    Private Sub Prikazi()

        txtApp.Text = AppOvaa 'NOVO
        txtVer.Text = wVer
        txtBuild.Text = wBuild
        txtDatum.Text = wDatum

        txtApp.Enabled = False 'NOVO
        txtVer.Enabled = False
        txtBuild.Enabled = False
        txtDatum.Enabled = False


        ' pnlTest is added only here, after it has been filled; its size and position are set in
        ' pnlVer_Resize.
        Me.Controls.Add(pnlTest)

    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' Focus is forwarded to the exit button so that the I/T/B shortcuts handled in its KeyPress
    ''' event work.
    ''' </summary>
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        cmdIzlez.Focus()
    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat
        Me.CistoPonisti()
    End Sub

    Private Sub CistoPotvrdi()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub

    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        DirectCast(sender, TextBox).SelectAll()
    End Sub

    Private Sub PrikaziWebAdr()
        MsgBox(zemiUrl.GetWebServiceUrl)
    End Sub

    ''' <summary>
    ''' Povtorno=True skips the confirmation, as the repeat button does. In the prompt, No is the
    ''' default button, so Enter declines. An empty resource text falls back to a built-in question.
    ''' </summary>
    Private Sub TestirajWebServis(Optional ByVal Povtorno As Boolean = False)


        Dim odg As DialogResult
        Dim DaliProdolzi As Boolean = False

        If Povtorno = False Then

            Dim testPoraka As String
            testPoraka = ResNasi.Daj("dalitestweb")

            If testPoraka.Trim = "" Then
                testPoraka = "Da go testiram WEB Servisot?"
            End If

            odg = MessageBox.Show(testPoraka, "Test", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

            If odg = Windows.Forms.DialogResult.Yes Then
                DaliProdolzi = True
            End If
        Else
            DaliProdolzi = True
        End If

        If DaliProdolzi = True Then
            pnlTest.BringToFront()
            pnlTest.Visible = True

            ' Repeat stays disabled while the synchronous Proba call runs, and is enabled again on
            ' both the success and the error path.
            cmdPovtoriTest.Enabled = False

            Javi("*** Se povrzuvam so Servisot...", True)
            Try

                Dim ws As New wMobTrans.wMobService
                Dim Rez As String

                Javi("OK ***", False, True)
                ws.Url = zemiUrl.GetWebServiceUrl()

                Javi("URL: " + ws.Url, False)

                Javi(".:: Vospostavuvam komunikacija...", False)
                ' Blocks the UI thread until the service answers; the DoEvents in Javi is what
                ' lets the earlier progress lines paint first.
                Rez = ws.Proba()

                cmdPovtoriTest.Enabled = True

                Javi("OK ::." + vbCrLf, False, True)

                Javi("Odgovor: " + Rez, False)
                Javi(vbCrLf + "*** GOTOVO ***", False)

            Catch ex As Exception
                ' The error goes both to a message box and to the overlay log.
                MsgBox("GRESKA: " + ex.Message, MsgBoxStyle.Critical, "Test")

                Javi("****GRESKA****", False)
                Javi("* " + ex.Message, False)

                cmdPovtoriTest.Enabled = True
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Upper and lower case are both accepted; any other key is ignored.
    ''' </summary>
    Private Sub cmdIzlez_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdIzlez.KeyPress
        If e.KeyChar = "I" OrElse e.KeyChar = "i" Then
            PrikaziWebAdr()
        ElseIf e.KeyChar = "T" OrElse e.KeyChar = "t" Then
            TestirajWebServis()
        ElseIf e.KeyChar = "B" OrElse e.KeyChar = "b" Then
            TestirajBaza()

        End If
    End Sub

    Private Sub TestirajBaza()

        ' Yes tests through the web service, No connects directly with SqlConnection, and Cancel
        ' does nothing.
        Dim Rez As MsgBoxResult = MsgBox("Testiranje na konekcija so baza:" + vbCrLf + "-----------------------" + vbCrLf + _
                                           "YES = Preku WEB Service" + vbCrLf + _
                                           "NO = Preku SQL", MsgBoxStyle.YesNoCancel)


        If Rez = MsgBoxResult.Yes Then
            TestirajBazaWEB()
        ElseIf Rez = MsgBoxResult.No Then
            TestirajBazaSQL()
        End If

    End Sub

    ''' <summary>
    ''' Fills the four ByRef arguments. Configuration values come first; if reading them throws, the
    ''' caller's starting values (empty strings) remain. Only missing values are prompted for.
    ''' Returns False when server, user or password is empty. An empty database name is only
    ''' reported and does not stop the login.
    ''' </summary>
    Private Function Login(ByRef Server As String, ByRef Baza As String, ByRef Korisnik As String, ByRef Pass As String, ByVal Preku As String) As Boolean

        Dim msg As String

        Try
            Korisnik = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeKor")
            Baza = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeBaza")
            Server = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("IPAdr")
        Catch ex As Exception
        End Try


        If Server.Trim = "" Then
            Server = InputBox("Vnesete IP adresa ili DNS Ime na serverot:", "LOGIN [" + Preku + "]")

        End If

        If Server.Trim = "" Then
            MsgBox("Ne vnesovte adresa na serverot")
            Return False
        End If

        If Baza.Trim = "" Then
            Baza = InputBox("Vnesete go imeto na bazata:", "LOGIN [" + Preku + "]")
        End If

        If Baza.Trim = "" Then
            MsgBox("Ne vnesovte baza!")
        End If

        ' Header with server and database, shown at the top of the user and password prompts.
        msg = "ImeServer = " + Server + vbCrLf + _
        "ImeBaza = " + Baza + vbCrLf + vbCrLf

        If Korisnik.Trim = "" Then
            Korisnik = InputBox(msg + "Vnesete korisnicko ime:", "LOGIN [" + Preku + "]")
        End If

        If Korisnik.Trim = "" Then
            MsgBox("Ne vnesovte korisnik!")
            Return False
        End If

        ' The password is always asked for, even when every other value came from configuration.
        Pass = InputBox(msg + "Vnesete lozinka za korisnik [ " + Korisnik + " ]:", _
                        "LOGIN [" + Preku + "]")

        If Pass.Trim = "" Then
            Return False
        End If

        Return True

    End Function

    Private Sub TestirajBazaWEB()

        Dim Konekc As String
        Dim ImeKor As String = ""
        Dim ImeBaza As String = ""
        Dim ImeServer As String = ""
        Dim Pass As String = ""

        If Login(ImeServer, ImeBaza, ImeKor, Pass, "WEB") <> True Then
            Return
        End If

        ' The result has the form "server=S;database=D;user ID=U;password=P". It is sent to the
        ' web service rather than opened here.
        Konekc = "server=" + ImeServer + _
                        ";database=" + ImeBaza + _
                        ";user ID=" + ImeKor + _
                        ";password=" + Pass

        Try
            Dim ws As New wMobService
            Dim msg1, msg2 As String
            Dim daliOK As Boolean = False

            ws.Url = zemiUrl.GetWebServiceUrl()

            msg1 = ""
            msg2 = ""
            daliOK = False

            ' The code treats msg2 as the ImePret value when the call returns True and msg1 as the
            ' error text when it returns False.
            daliOK = ws.DajImePret(Konekc, msg2, msg1)

            If daliOK = False Then
                MsgBox("Greska: " + msg1, MsgBoxStyle.Exclamation)
            Else
                MsgBox("ImePret: " + msg2, MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TestirajBazaSQL()
        Dim Konekc As String
        Dim ImeKor As String = ""
        Dim ImeBaza As String = ""
        Dim ImeServer As String = ""
        Dim Pass As String = ""

        ' Created before Login, so the outer Catch can always call Close on it.
        Dim SqlKonekcija As New SqlConnection

        If Login(ImeServer, ImeBaza, ImeKor, Pass, "SQL") <> True Then
            Return
        End If

        Try
            ' The inner Try reports connection failures and returns. Failures in the query show
            ' the error and close the connection.
            Try

                With SqlKonekcija
                    .ConnectionString = "server=" + ImeServer + _
                                        ";database=" + ImeBaza + _
                                        ";user ID=" + ImeKor + _
                                        ";password=" + Pass
                    .Open()
                End With


            Catch ex As Exception
                MsgBox("Ne se povrza so centralna baza!" + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Critical)
                Return
            End Try


            Dim cmdKonfig As New SqlCommand
            With cmdKonfig
                .Connection = SqlKonekcija
                .CommandText = "SELECT ImePret FROM Konfig"
                .CommandType = CommandType.Text
            End With


            Dim rdrKonf As SqlDataReader
            rdrKonf = cmdKonfig.ExecuteReader
            Dim wImePret As String

            ' Only the first row of Konfig is used; if the table is empty, no message is shown.
            If rdrKonf.Read = True Then
                wImePret = ObjVoStr(rdrKonf.Item("ImePret"))
                MsgBox("ImePret: " + wImePret, MsgBoxStyle.Information)
            End If
            rdrKonf.Close()
            SqlKonekcija.Close()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            ' A failing Close inside the error handler is swallowed, so the handler cannot throw.
            Try
                SqlKonekcija.Close()
            Catch ex1 As Exception
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' The overlay takes the full width minus 10 and is 150 high, centred. Example: a 240x280 panel
    ''' gives 230x150 at (120-115, 140-75) = (5, 65), with the close button at x=215.
    ''' </summary>
    Private Sub pnlVer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        '[pnlTest]
        With pnlTest
            .Size = New Size(Me.Width - 10, 150)
            .Location = New Point(CInt(Me.Width / 2) - CInt(.Width / 2), CInt(Me.Height / 2) - CInt(.Height / 2))
        End With

        '[cmdZatvoriTest] [pnlTest]
        With cmdZatvoriTest
            ' The captions and fonts of the overlay buttons are set here, so they exist only after
            ' the first Resize.
            .Size = New Size(15, 15)
            .Text = "X"
            .Location = New Point(pnlTest.Width - .Width, 0)
        End With

        '[cmdPovtoriTest] [pnlTest]
        With cmdPovtoriTest
            .Size = New Size(70, 15)
            .Font = New Font("Arial", 8, FontStyle.Regular)
            .Location = New Point(0, 0)
            .Text = "Povtori test"
        End With

        '[txtTest] [pnlTest]
        txtTest.Height = pnlTest.Height - cmdZatvoriTest.Height - 1

    End Sub

    ''' <summary>
    ''' With OdNovo=True, Poraka replaces the log. Otherwise it is appended after a line break, or
    ''' on the same line when Append=True. Example: "A", then ("B", False, True), then ("C", False)
    ''' gives "AB" + CrLf + "C". DoEvents repaints so each step shows during blocking calls.
    ''' </summary>
    Private Sub Javi(ByVal Poraka As String, Optional ByVal OdNovo As Boolean = True, Optional ByVal Append As Boolean = False)


        If OdNovo = True Then
            txtTest.Text = Poraka
        Else
            txtTest.Text += ObjVoStr(IIf(Append = True, "", vbCrLf)) + Poraka
            txtTest.ScrollToCaret()
        End If

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clears and hides the log, then refocuses the panel; through its GotFocus handler, focus goes
    ''' back to the exit button.
    ''' </summary>
    Private Sub cmdZatvoriTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZatvoriTest.Click
        txtTest.Text = ""
        pnlTest.Visible = False
        pnlTest.SendToBack()
        Me.Focus()
        Application.DoEvents()
    End Sub

    Private Sub cmdZemiVer_Kliknat() Handles cmdZemiVer.Kliknat
        Dim frm As frmZemiVer = New frmZemiVer("Zemi Verzija")
        frm.ShowDialog()
        ' The modal dialog is disposed explicitly once ShowDialog returns.
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the test again without the confirmation question.
    ''' </summary>
    Private Sub cmdPovtoriTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPovtoriTest.Click
        TestirajWebServis(True)
    End Sub

End Class
