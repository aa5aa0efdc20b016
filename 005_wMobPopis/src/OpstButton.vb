''' <summary>
''' Button that funnels clicks, Enter or F23 key-downs and key presses accepted by
''' Kopce.EnterEKakoCharUslovno into one parameterless Kliknat event. SlednaKontrola returns Nothing
''' unless a subclass overrides it.
''' </summary>
Public Class OpstButton
    Inherits Button
    Public Event Kliknat()

    'PREKU OVOJ PANEL SE ZEMAT KONTROLITE O GLOBAL WHO IS WHO
    Private bVoPanel As OpstPanel

    Public Sub New()
        MyBase.New()

    End Sub
    Public Overridable Function SlednaKontrola(ByVal OdKontrol As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Return Nothing
    End Function


    ''' <summary>
    ''' Stores the panel in the private bVoPanel; the parameterless constructor leaves it Nothing.
    ''' </summary>
    Public Sub New(ByVal VoPanel As OpstPanel)
        MyBase.New()
        bVoPanel = VoPanel

    End Sub

    Protected Sub me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 Then RaiseEvent Kliknat()
    End Sub
    Private Sub Me_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then RaiseEvent Kliknat()
    End Sub


    Private Sub OpstButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        RaiseEvent Kliknat()
    End Sub

End Class
