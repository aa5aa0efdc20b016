' Radio button that carries a code string, OpcKod, and raises Kliknat on each click. The
' positioned constructor places it on a panel, localizes its text through ResNasi.UslDaj and sets
' the code.
Imports System
Imports System.Drawing
Imports System.Windows.Forms


Public Class OpstRadioButton
    Inherits RadioButton

    Private bVoPanel As OpstPanel
    ''' <summary>
    ''' Has no arguments, so a handler has to keep its own reference to the button to read OpcKod.
    ''' </summary>
    Public Event Kliknat()
    ''' <summary>
    ''' Empty unless set by the positioned constructor or OpcKod.
    ''' </summary>
    Dim bOpcKod As String = ""

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal VoPanel As OpstPanel)
        MyBase.New()
        bVoPanel = VoPanel
    End Sub

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
        ByVal Sirina As Int32, ByVal Visina As Int32, _
        ByVal TekstVoButton As String, ByVal wOpcKod As String)
        MyBase.New()
        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Visina)
        Me.Text = ResNasi.UslDaj(TekstVoButton)
        bOpcKod = wOpcKod
    End Sub

    Public Overridable Function SlednaKontrola(ByVal OdKontrol As Control) As Control
        SlednaKontrola = Nothing
    End Function
    Public Property OpcKod() As String
        Get
            Return bOpcKod
        End Get
        Set(ByVal Value As String)
            bOpcKod = Value
        End Set
    End Property

    Private Sub OpstButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        RaiseEvent Kliknat()
    End Sub

End Class
