' Base text box for the app's forms. With a panel attached, Enter, F23 and Down call the panel's
' SlednaKontrola and Up calls PrethodnaKontrola, marking the key handled; GledajSleden set to
' False turns this off. MojReadOnly switches read-only state and colour unless MozeReadOnly
' forbids it.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstTextBox
    Inherits TextBox

    Private bDelOdKluc As Boolean = False
    Private bMozeReadOnly As Boolean = True
    ''' <summary>
    ''' ImaPromena and DelOdKluc are only stored here; this class never reads them.
    ''' </summary>
    Private bImaPromena As Boolean = False
    Private bGledajSleden As Boolean = True

    ''' <summary>
    ''' Nothing after the parameterless constructor, in which case navigation keys pass through
    ''' unhandled.
    ''' </summary>
    Protected bVoPanel As OpstPanel

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal VoPanel As OpstPanel)
        MyBase.New()
        bVoPanel = VoPanel
    End Sub

    ''' <summary>
    ''' Overridable hooks: the base VoRed returns True and VoFormat does nothing.
    ''' </summary>
    Public Overridable Function VoRed() As Boolean
        Return True
    End Function
    Public Overridable Sub VoFormat()

    End Sub
    Public Property DelOdKluc() As Boolean
        Get
            Return bDelOdKluc
        End Get
        Set(ByVal Value As Boolean)
            bDelOdKluc = Value
        End Set
    End Property
    Public Property MozeReadOnly() As Boolean
        Get
            Return bMozeReadOnly
        End Get
        Set(ByVal Value As Boolean)
            bMozeReadOnly = Value
        End Set
    End Property
    Public Property ImaPromena() As Boolean
        Get
            Return bImaPromena
        End Get
        Set(ByVal Value As Boolean)
            bImaPromena = Value
        End Set
    End Property
    Public Property GledajSleden() As Boolean
        Get
            Return bGledajSleden
        End Get
        Set(ByVal Value As Boolean)
            bGledajSleden = Value
        End Set
    End Property
    ''' <summary>
    ''' With MozeReadOnly False nothing changes; otherwise read-only boxes get the system control
    ''' colour and editable ones WhiteSmoke.
    ''' </summary>
    Public Sub MojReadOnly(ByVal DaliReadOnly As Boolean)
        If Not bMozeReadOnly Then Exit Sub
        Me.ReadOnly = DaliReadOnly
        If Me.ReadOnly Then
            Me.BackColor = SystemColors.Control
        Else
            Me.BackColor = Color.WhiteSmoke
        End If
    End Sub

    Protected Sub me_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If Not bGledajSleden Then Exit Sub
        Call Cisto_Key(e)
    End Sub
    Private Sub OpstTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Not bGledajSleden Then Exit Sub
        ' Kopce.EnterEKakoCharUslovno decides which typed characters count as Enter; those are
        ' swallowed and passed on as SlednaKontrola.
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then
            If bVoPanel Is Nothing Then Exit Sub
            e.Handled = True
            bVoPanel.SlednaKontrola(Me)
        End If
    End Sub
    Protected Sub Cisto_Key(ByVal e As KeyEventArgs)
        ' F23 is treated the same as Enter.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 Then
            If bVoPanel Is Nothing Then Exit Sub
            e.Handled = True
            bVoPanel.SlednaKontrola(Me)
        ElseIf e.KeyCode = Keys.Down Then
            If bVoPanel Is Nothing Then Exit Sub
            e.Handled = True
            bVoPanel.SlednaKontrola(Me)
        ElseIf e.KeyCode = Keys.Up Then
            If bVoPanel Is Nothing Then Exit Sub
            e.Handled = True
            bVoPanel.PrethodnaKontrola(Me)
        End If
    End Sub

End Class
