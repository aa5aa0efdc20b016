''' <summary>
''' Shows a modal yes/no prompt with a title, two message lines, a Yes button and an optional No
''' button, and returns the choice through DialogResult. Each constructor stores which button is the
''' default and calls InitComp, which builds the controls and can leave the No button off the form.
''' The captions, title and messages are then set through the wrapper properties. On the first
''' activation the default button gets focus. A click, or a key that Kopce.EnterE accepts, on either
''' button sets DialogResult to Yes or No, which ends ShowDialog.
''' </summary>
Public Class MsgKraj
    Inherits Form
    ''' <summary>
    ''' Defaults to Da, so the parameterless constructor gives the Yes button the first focus.
    ''' </summary>
    Private bDefKopce As DaNe = DaNe.Da
    Friend WithEvents KopceDA As Button
    Friend WithEvents KopceNE As Button
    Friend WithEvents lblPoraka As Label
    Friend WithEvents lblPoraka2 As Label

    ''' <summary>
    ''' Builds the form with the No button shown and Yes as the default focus.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitComp(True)
    End Sub
    ''' <summary>
    ''' bDefKopce decides which button gets the focus when the form is first activated.
    ''' </summary>
    Public Sub New(ByVal DefKopce As DaNe)
        MyBase.New()
        Me.bDefKopce = DefKopce
        InitComp(True)
    End Sub

    ''' <summary>
    ''' With PrikaziKopceNE False the No button is still created but never added to the form, so
    ''' only Yes can close it; NE still reads and writes its caption.
    ''' </summary>
    Public Sub New(ByVal DefKopce As DaNe, ByVal PrikaziKopceNE As Boolean)
        MyBase.New()
        Me.bDefKopce = DefKopce
        InitComp(PrikaziKopceNE)
    End Sub

    ''' <summary>
    ''' These properties read and write the control texts directly, so they rely on InitComp having
    ''' created the controls, which every constructor does before returning.
    ''' </summary>
    Public Property DA() As String
        Get
            DA = Me.KopceDA.Text
        End Get
        Set(ByVal Value As String)
            Me.KopceDA.Text = Value
        End Set
    End Property
    Public Property NE() As String
        Get
            NE = Me.KopceNE.Text
        End Get
        Set(ByVal Value As String)
            Me.KopceNE.Text = Value
        End Set
    End Property
    Public Property Naslov() As String
        Get
            Naslov = Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
    Public Property Poraka() As String
        Get
            Poraka = Me.lblPoraka.Text
        End Get
        Set(ByVal Value As String)
            Me.lblPoraka.Text = Value
        End Set
    End Property
    Public Property Poraka2() As String
        Get
            Poraka2 = Me.lblPoraka2.Text
        End Get
        Set(ByVal Value As String)
            Me.lblPoraka2.Text = Value
        End Set
    End Property

    Private bMozeEsc As Boolean = True
    Public Property MozeEsc() As Boolean
        Get
            MozeEsc = Me.bMozeEsc
        End Get
        Set(ByVal Value As Boolean)
            Me.bMozeEsc = Value
        End Set
    End Property

    ''' <summary>
    ''' Places every control at fixed coordinates on a 210 by 200 fixed-border dialog: the two 85 by
    ''' 60 buttons sit side by side at x 9 and x 114, below the two message labels.
    ''' </summary>
    Private Sub InitComp(ByVal PrikaziKopceNe As Boolean)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MsgKraj))
        Me.KopceDA = New System.Windows.Forms.Button
        Me.KopceNE = New System.Windows.Forms.Button
        Me.lblPoraka = New System.Windows.Forms.Label
        Me.lblPoraka2 = New System.Windows.Forms.Label
        '
        'KopceDA
        '
        Me.KopceDA.Location = New System.Drawing.Point(9, 100)
        Me.KopceDA.Size = New System.Drawing.Size(85, 60)
        '
        'Kopce NE
        '
        Me.KopceNE.Location = New System.Drawing.Point(114, 100)
        Me.KopceNE.Size = New System.Drawing.Size(85, 60)
        '
        'lblPoraka
        '
        Me.lblPoraka.Location = New System.Drawing.Point(10, 18)
        Me.lblPoraka.Size = New System.Drawing.Size(220, 30)
        '
        'lblPoraka2
        '
        Me.lblPoraka2.Location = New System.Drawing.Point(10, 58)
        Me.lblPoraka2.Size = New System.Drawing.Size(220, 30)
        '
        'MsgKraj
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Font = New System.Drawing.Font("Tahoma", 8!, System.Drawing.FontStyle.Regular)
        Me.Location = New System.Drawing.Point(15, 40)
        Me.Size = New System.Drawing.Size(210, 200)
        Me.BackColor = Color.Pink

        Me.Controls.Add(Me.lblPoraka)
        Me.Controls.Add(Me.lblPoraka2)
        Me.Controls.Add(Me.KopceDA)
        If PrikaziKopceNe Then
            Me.Controls.Add(Me.KopceNE)
        End If

        ' This runs after all controls are added, so the resize covers every one of them,
        ' including the No button when it is shown. The form then grows to hold them.
        frmGlavna.ResizeControls(Me)
        If DaliResize = "D" Then Me.AutoSize = True
    End Sub

    Private Sub KopceDA_Click(ByVal sender As Object, ByVal e As EventArgs) Handles KopceDA.Click
        ZatvoriSoDa()
    End Sub

    Private Sub KopceNE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles KopceNE.Click
        ZatvoriSoNe()
    End Sub

    ''' <summary>
    ''' Set on the first activation so focus is placed only once; later activations, such as
    ''' returning to the form, leave focus on whatever control the user chose.
    ''' </summary>
    Private bFokusPostaven As Boolean = False
    Private Sub MsgKraj_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        If bFokusPostaven Then Return
        bFokusPostaven = True
        If bDefKopce = DaNe.Da Then
            Me.KopceDA.Focus()
        Else
            Me.KopceNE.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Lets the Enter-type key confirm the focused button the same way a click does.
    ''' </summary>
    Private Sub KopceDA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles KopceDA.KeyDown
        If Kopce.EnterE(e.KeyCode) Then
            ZatvoriSoDa()
        End If
        Return
    End Sub

    Private Sub KopceNE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles KopceNE.KeyDown
        If Kopce.EnterE(e.KeyCode) Then
            ZatvoriSoNe()
        End If
        Return
    End Sub

    ''' <summary>
    ''' Assigning DialogResult to a form shown with ShowDialog closes it and returns that value, so
    ''' no explicit Close call is needed.
    ''' </summary>
    Private Sub ZatvoriSoDa()
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub ZatvoriSoNe()
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub
End Class
