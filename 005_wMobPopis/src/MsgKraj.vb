''' <summary>
''' A small fixed-size modal dialog, built in code by InitComp when it is constructed, with two
''' message labels and a Yes button plus an optional No button. The string properties read and write
''' the labels, the button captions and the title directly. MozeEsc only stores a flag for callers.
''' The first time the form is activated, focus moves to the default button, which is Da unless the
''' constructor says otherwise. A click, Enter or F23, or a key character accepted by
''' Kopce.EnterEKakoCharUslovno, sets DialogResult to Yes or No, and that closes the modal form.
''' </summary>
Public Class MsgKraj

    Private bDefKopce As DaNe = DaNe.Da

    Private bMozeEsc As Boolean = True
    'konstruktor
    Sub New()
        MyBase.New()
        InitComp(True)
    End Sub

    Sub New(ByVal DefKopce As DaNe)
        MyBase.New()
        bDefKopce = DefKopce
        InitComp(True)
    End Sub

    Sub New(ByVal DefKopce As DaNe, ByVal PrikaziKopceNE As Boolean)
        MyBase.New()
        bDefKopce = DefKopce
        InitComp(PrikaziKopceNE)
    End Sub


    Public Property DA() As String
        Get
            Return KopceDA.Text
        End Get
        Set(ByVal Value As String)
            KopceDA.Text = Value
        End Set
    End Property

    Public Property NE() As String
        Get
            Return KopceNE.Text
        End Get
        Set(ByVal Value As String)
            KopceNE.Text = Value
        End Set
    End Property

    Public Property Naslov() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
    Public Property Poraka() As String
        Get
            Return lblPoraka.Text
        End Get
        Set(ByVal Value As String)
            lblPoraka.Text = Value
        End Set
    End Property

    Public Property Poraka2() As String
        Get
            Return lblPoraka2.Text
        End Get
        Set(ByVal Value As String)
            lblPoraka2.Text = Value
        End Set
    End Property
    Public Property MozeEsc() As Boolean
        Get
            Return bMozeEsc
        End Get
        Set(ByVal Value As Boolean)
            bMozeEsc = Value
        End Set
    End Property


    Private Sub InitComp(ByVal PrikaziKopceNe As Boolean)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MsgKraj))


        KopceDA = New System.Windows.Forms.Button
        KopceNE = New System.Windows.Forms.Button
        lblPoraka = New System.Windows.Forms.Label
        lblPoraka2 = New System.Windows.Forms.Label

        KopceDA.Location = New System.Drawing.Point(24, 60)
        KopceDA.Size = New System.Drawing.Size(70, 24)
        KopceNE.Location = New System.Drawing.Point(114, 60)
        KopceNE.Size = New System.Drawing.Size(70, 24)
        lblPoraka.Location = New System.Drawing.Point(10, 18)
        lblPoraka.Size = New System.Drawing.Size(220, 16)
        lblPoraka2.Location = New System.Drawing.Point(10, 38)
        lblPoraka2.Size = New System.Drawing.Size(220, 16)

        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Font = New System.Drawing.Font("Tahoma", 8, System.Drawing.FontStyle.Regular)
        Me.Location = New System.Drawing.Point(15, 40)
        Me.Size = New System.Drawing.Size(210, 120)
        Me.BackColor = System.Drawing.Color.Pink


        Me.Controls.Add(lblPoraka)
        Me.Controls.Add(lblPoraka2)
        Me.Controls.Add(KopceDA)

        If PrikaziKopceNe Then Me.Controls.Add(KopceNE)

    End Sub

    Private bFokusPostaven As Boolean = False
    ''' <summary>
    ''' Focus goes to the default button chosen by the constructor, once the form is shown.
    ''' </summary>
    Private Sub MsgKraj_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        If bFokusPostaven Then Return
        bFokusPostaven = True
        If Me.bDefKopce = DaNe.Da Then
            KopceDA.Focus()
        Else
            KopceNE.Focus()
        End If
    End Sub

    Private Sub KopceDA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KopceDA.Click
        ZatvoriSoDa()

    End Sub

    Private Sub KopceNE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KopceNE.Click
        ZatvoriSoNe()

    End Sub
    Private Sub KopceDA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles KopceDA.KeyDown

        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 Then
            ZatvoriSoDa()
        End If

    End Sub
    Private Sub KopceNE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles KopceNE.KeyDown

        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 Then
            ZatvoriSoNe()
        End If


    End Sub

    Private Sub KopceDA_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles KopceDA.KeyPress
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then
            ZatvoriSoDa()
        End If

    End Sub
    Private Sub KopceNE_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles KopceNE.KeyPress
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then
            ZatvoriSoNe()
        End If

    End Sub

    Private Sub ZatvoriSoDa()
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub ZatvoriSoNe()
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub


End Class
