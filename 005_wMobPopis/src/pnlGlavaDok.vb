' Header panel for a count list. It shows the list number with a coloured state label and one
' editable description box, and it drives navigation by raising events to the owning form. On
' start, NajdiAktPopis either loads the entry that BazaPopisCE.ZemiPoslNepraten reports for
' TekovnaOrgEd or shows the number from BazaBrDokCE.SledenBroj as new. In the description box, '.'
' goes forward and '*' opens the frmIzberiDok picker; a picked list goes out through BaraIzmDok
' before BaraIzlez(Napred). Focus is steered back to the description box through a one-shot 100 ms
' timer.
Imports System.Data.SqlServerCe
Public Class pnlGlavaDok

    Public Sub New(ByVal VoForma As frmGlavna)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        bVoForma = VoForma
        'Add any initialization after the InitializeComponent() call

        DrugoInic()
    End Sub

#Region " Vnatresni promenlivi "
    Private WithEvents txtBrojLista As OpstParLblLblOpis
    Private WithEvents txtIdentifBr As OpstParLblTxt
    Private WithEvents cmdForward As OpstButtonLok
    Private WithEvents cmdPreglSiteDok As OpstButtonLok
    Private WithEvents cmdIzlezOdAplik As OpstButtonLok
    Private WithEvents cmdNovaLista As OpstButtonLok
    Private bVoForma As frmGlavna
#End Region
#Region " Nastani "
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event BaraIzmDok(ByVal KojDokr As BazaPopisCE.PopisPolinja)
#End Region
#Region " Vnatresni promenlivi "
    ''' <summary>
    ''' Chooses the colours and label that PrikSostDok gives the list number.
    ''' </summary>
    Private bSostMask As UnvMask.SostMaskCE
    Private bOrigBrojFra As Integer
    Private bDatum As Date
    Private bBrPec As Integer = 0
    Private bePrenesen As String = ""
    Private bListaID As Integer
    Private bOpis As String = ""
    ''' <summary>
    ''' Set by any ordinary key in the description box and cleared when fields are loaded or reset,
    ''' so it records an edit since the last load.
    ''' </summary>
    Private bCepnat As Boolean = False
    Private WithEvents bTimer As New Timer
    ''' <summary>
    ''' True only while the picker dialog is shown modally; read through VoIzberiE.
    ''' </summary>
    Private bVoIzberiSum As Boolean = False
    ''' <summary>
    ''' Kept after the dialog closes, so ForsBaraNistoOdIzberiDok can reach it and the next
    ''' OdiNaIzbor can dispose it.
    ''' </summary>
    Private frmIzberi As frmIzberiDok

#End Region
    ''' <summary>
    ''' Lays out the controls, then loads the current list and queues focus.
    ''' </summary>
    Private Sub DrugoInic()
        Dim nBigYKont As Integer = 73
        Me.txtBrojLista = New OpstParLblLblOpis(Me, 72, nBigYKont - 20, 55, ResNasi.Daj("broj-lista") + ":", 70, "")
        Me.txtBrojLista.TextAlign = ContentAlignment.TopCenter
        Me.txtBrojLista.Enabled = False
        Me.txtBrojLista.Font = New System.Drawing.Font("Tahoma", 12, FontStyle.Regular)
        Me.txtBrojLista.Height += 10
        Me.txtIdentifBr = New OpstParLblTxt(Me, 72, nBigYKont + 25, 120, ResNasi.Daj("opis"))
        Dim nBigYKom As Integer = 150
        cmdPreglSiteDok = New OpstButtonLok(Me, 10, nBigYKom, 105, 40, ResNasi.Daj("izberi-dok") + " (*)")
        cmdNovaLista = New OpstButtonLok(Me, 130, nBigYKom, 105, 40, ResNasi.Daj("nova-lista"))
        Me.cmdIzlezOdAplik = New OpstButtonLok(Me, 10, nBigYKom + 50, 105, 40, "k-izlez")
        Me.cmdForward = New OpstButtonLok(Me, 130, nBigYKom + 50, 105, 40, "->")

        ' Every focus on the description box selects its whole text, so typing replaces it.
        ' Selekt_GotFocus casts the sender to TextBox.
        AddHandler txtIdentifBr.GotFocus, AddressOf Selekt_GotFocus
        NajdiAktPopis()
        FokusPrvPrekuTab()
    End Sub
#Region " Aktivacija part/par na pocetok "
    ''' <summary>
    ''' If BrPopis is still 0 after the lookup, nothing was found and the next number is shown as a
    ''' new list. Otherwise the record with that number is read, copied into the fields and
    ''' announced.
    ''' </summary>
    Public Sub NajdiAktPopis()
        Dim BrPopis As Integer = 0
        BazaPopisCE.ZemiPoslNepraten(TekovnaOrgEd, BrPopis)
        Dim SostP As BazaPopisCE.PopisPolinja

        If BrPopis = 0 Then
            Me.txtBrojLista.Text = BazaBrDokCE.SledenBroj(TekovnaOrgEd)
            bSostMask = UnvMask.SostMaskCE.DefiniranNov
        Else
            bSostMask = UnvMask.SostMaskCE.DefiniranOdBaza
            Me.txtBrojLista.Text = BrPopis.ToString
            BazaPopisCE.ZemiStr(TekovnaOrgEd, Me.txtBrojLista.Text, SostP)
            NapolniPolinja(SostP)
            ' When reached from the constructor, no handler can be attached yet, so this event
            ' only reaches listeners on a later call.
            RaiseEvent BaraIzmDok(SostP)
        End If
        FokusPrvPrekuTab()
        PrikSostDok()
    End Sub
#End Region
#Region " Fokusiranje kontrola po odredena sifra "
    ''' <summary>
    ''' Starts the timer only if it is not already running, so several calls within 100 ms lead to a
    ''' single focus move.
    ''' </summary>
    Public Sub FokusPrvPrekuTab()
        If Not bTimer.Enabled Then
            bTimer.Interval = 100
            bTimer.Enabled = True
        End If
    End Sub
    Private Sub bTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles bTimer.Tick
        ' Stopped before focusing, so each start gives exactly one tick.
        bTimer.Enabled = False
        FokusPrvPoNovo()
    End Sub
    Private Sub FokusPrvPoNovo()
        Me.txtIdentifBr.Focus()
    End Sub
#End Region
#Region " Odnovo dokument "
    ''' <summary>
    ''' Clears the shown values and resets the date to today. bSostMask and its colours are left as
    ''' they were.
    ''' </summary>
    Public Sub OdnovoDok()
        Me.txtBrojLista.Text = ""
        Me.txtIdentifBr.Text = ""
        bDatum = Date.Today
        bOpis = ""
        bBrPec = 0
        bePrenesen = ""
        bListaID = 0
        bCepnat = False
    End Sub
#End Region
#Region " Preklucuvanje na sledno tabulator "
    ''' <summary>
    ''' NovaKont is never assigned, so this returns Nothing for every control passed in, and focus
    ''' is not moved.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim NovaKont As System.Windows.Forms.Control = Nothing
        If Kontrola Is txtIdentifBr Then
            Return Nothing
        End If
        If Not NovaKont Is Nothing Then NovaKont.Focus()
        Return NovaKont
    End Function
    ''' <summary>
    ''' Like SlednaKontrola, returns Nothing for any control and moves no focus.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim NovaKont As System.Windows.Forms.Control
        Dim vo_kont As System.Windows.Forms.Control = Nothing
        If Kontrola Is txtIdentifBr Then
            Return Nothing
        End If
        If Not vo_kont Is Nothing Then vo_kont.Focus()
        NovaKont = vo_kont
        Return NovaKont
    End Function
#End Region
#Region " GotFocusi i ostanato "
    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        txt.SelectAll()
    End Sub
    Private Sub Me_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        FokusPrvPrekuTab()
    End Sub
    ''' <summary>
    ''' Handled keys never reach the box. For example, typing '*' opens the picker and leaves the
    ''' text as it was, while typing 'a' adds the letter and marks the header as changed.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIdentifBr.KeyPress
        If e.KeyChar = "." Then
            e.Handled = True
            CistoNapred()
        ElseIf e.KeyChar = "*" Then
            e.Handled = True
            OdiNaIzbor()
        Else
            bCepnat = True
        End If
    End Sub
#End Region
#Region " Properties "
    ''' <summary>
    ''' Setting the state repaints the number label immediately.
    ''' </summary>
    Public Property SostMask() As UnvMask.SostMaskCE
        Get
            Return Me.bSostMask
        End Get
        Set(ByVal Value As UnvMask.SostMaskCE)
            Me.bSostMask = Value
            Me.PrikSostDok()
        End Set
    End Property
    ''' <summary>
    ''' Reads back whatever text the number box holds, converted with Konv.TxtVoInt.
    ''' </summary>
    Public Property BrojLista() As Integer
        Get
            Return Konv.TxtVoInt(Me.txtBrojLista.Text)
        End Get
        Set(ByVal Value As Integer)
            Me.txtBrojLista.Text = Value.ToString
        End Set
    End Property
    Public Property BrPec() As Integer
        Get
            Return Me.bBrPec
        End Get
        Set(ByVal Value As Integer)
            Me.bBrPec = Value
        End Set
    End Property
    Public Property ePrenesen() As String
        Get
            Return Me.bePrenesen
        End Get
        Set(ByVal Value As String)
            bePrenesen = Value
        End Set
    End Property
    ''' <summary>
    ''' Get returns the live text of the description box. Set stores only bOpis and leaves the box
    ''' unchanged.
    ''' </summary>
    Public Property Opis() As String
        Get
            Return Me.txtIdentifBr.Text
        End Get
        Set(ByVal Value As String)
            bOpis = Value
        End Set
    End Property
    Public Property ListaID() As Integer
        Get
            Return bListaID
        End Get
        Set(ByVal Value As Integer)
            bListaID = Value
        End Set
    End Property
    Public Property Cepnat() As Boolean
        Get
            Return bCepnat
        End Get
        Set(ByVal Value As Boolean)
            bCepnat = Value
        End Set
    End Property
    Public ReadOnly Property DatumPopis() As Date
        Get
            Return Me.bDatum
        End Get
    End Property
#End Region
#Region " Kliknuvanja po kopcina "

    Private Sub cmdPreglSiteDok_Kliknat() Handles cmdPreglSiteDok.Kliknat
        OdiNaIzbor()
    End Sub

    Private Sub cmdIzlezOdAplik_Kliknat() Handles cmdIzlezOdAplik.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    Private Sub cmdNovaLista_Kliknat() Handles cmdNovaLista.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.NovaLista)
    End Sub
#End Region
    Private Sub OdiNaIzbor()
        ' Each call builds a fresh picker and disposes the one before it.
        If Not frmIzberi Is Nothing Then frmIzberi.Dispose()
        frmIzberi = New frmIzberiDok(ResNasi.Daj("i-izberi-pop"))
        bVoIzberiSum = True
        frmIzberi.ShowDialog()
        bVoIzberiSum = False
        Dim SostPop As BazaPopisCE.PopisPolinja
        SostPop = frmIzberi.IzbranDokrPod
        ' A Broj_Lista above 0 counts as a choice. Anything else, such as a dialog closed without
        ' a selection, raises Nisto.
        If SostPop.Broj_Lista > 0 Then
            RaiseEvent BaraIzmDok(SostPop)
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
        Else
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nisto)
        End If
    End Sub
    ''' <summary>
    ''' Closes an open picker through ForsEscape. Any exception is swallowed, including the case
    ''' where no picker has been created yet and frmIzberi is Nothing.
    ''' </summary>
    Public Sub ForsBaraNistoOdIzberiDok()
        Try
            frmIzberi.ForsEscape()
        Catch ex As Exception

        End Try
    End Sub
#Region " Napolnuvanje objekt za izmena "
    ''' <summary>
    ''' Copies a stored record into the panel; it does not change bSostMask.
    ''' </summary>
    Public Sub NapolniPolinja(ByVal KojPopis As BazaPopisCE.PopisPolinja)
        Me.txtBrojLista.Text = KojPopis.Broj_Lista.ToString
        Me.txtIdentifBr.Text = KojPopis.Opis
        Me.bDatum = KojPopis.Datum
        Me.bBrPec = KojPopis.Br_Pec
        bePrenesen = KojPopis.Prenesen
        bListaID = KojPopis.PopisId
        bCepnat = False
    End Sub
#End Region

    Public Shared ReadOnly Property BojaPozadinaNov() As Color
        Get
            Return Color.Green
        End Get
    End Property
    Public Shared ReadOnly Property BojaTekstNov() As Color
        Get
            Return Color.Black
        End Get
    End Property
    Public Shared ReadOnly Property BojaPozadinaIzm() As Color
        Get
            Return Color.Yellow
        End Get
    End Property
    Public Shared ReadOnly Property BojaTekstIzm() As Color
        Get
            Return Color.Red
        End Get
    End Property
#Region " Prikaz na sostojba na dokument "
    ''' <summary>
    ''' New lists get green with black text and the "nova" label. Lists read from the database get
    ''' yellow with red text and the "ima-stavki" label. Any other state gets the new colours and an
    ''' empty label.
    ''' </summary>
    Private Sub PrikSostDok()
        If Me.bSostMask = UnvMask.SostMaskCE.DefiniranNov Then
            txtBrojLista.PoleOpis = ResNasi.Daj("nova")
            txtBrojLista.BackColor = BojaPozadinaNov
            txtBrojLista.ForeColor = BojaTekstNov
        ElseIf Me.bSostMask = UnvMask.SostMaskCE.DefiniranOdBaza Then
            txtBrojLista.PoleOpis = ResNasi.Daj("ima-stavki")
            txtBrojLista.BackColor = BojaPozadinaIzm
            txtBrojLista.ForeColor = BojaTekstIzm
        Else
            txtBrojLista.PoleOpis = ""
            txtBrojLista.BackColor = BojaPozadinaNov
            txtBrojLista.ForeColor = BojaTekstNov
        End If
    End Sub
#End Region

#Region " Public vrakjanja rabote "
    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
        Me.txtIdentifBr.ReadOnly = DaliReadOnly
    End Sub
    ''' <summary>
    ''' Refuses changes to a printed list (BrPec above 0) unless frmGlavna.IzmenaIspecatenMoze
    ''' allows it, and always refuses when ePrenesen is "D". For example, BrPec = 2 with
    ''' IzmenaIspecatenMoze False gives False, while BrPec = 0 with ePrenesen "N" gives True.
    ''' </summary>
    Public Function MozeDaSeMenuva() As Boolean
        If Me.BrPec > 0 AndAlso Not frmGlavna.IzmenaIspecatenMoze Then
            Return False
        End If
        If ePrenesen = "D" Then
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Digni preku naprned"
    Private Sub cmdForward_Kliknat() Handles cmdForward.Kliknat
        CistoNapred()
    End Sub
    Private Sub CistoNapred()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
    End Sub
#End Region
#Region " Ja vrakja vrednosto dali pitanje do izberi e vo ekran "
    ''' <summary>
    ''' Lets the owner see whether the modal picker is open before calling ForsBaraNistoOdIzberiDok.
    ''' </summary>
    Public ReadOnly Property VoIzberiE() As Boolean
        Get
            Return bVoIzberiSum
        End Get
    End Property
#End Region
End Class
