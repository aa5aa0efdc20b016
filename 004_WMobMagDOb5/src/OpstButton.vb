''' <summary>
''' A button with a fixed back color that raises Kliknat both on a click and on Enter, so handlers
''' need only one event for either input.
''' </summary>
Public Class OpstButton
    Inherits System.Windows.Forms.Button


    Public Event Kliknat()
    Private bVoPanel As OpstPanel
    Public Sub New()
        Me.BackColor = System.Drawing.Color.FromArgb(253, 200, 111)
    End Sub

    ''' <summary>
    ''' Returns Nothing here; subclasses may override it.
    ''' </summary>
    Public Overridable Function SlednaKontrola(ByVal OdKontrol As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim Nesto As System.Windows.Forms.Control
        Nesto = Nothing
        SlednaKontrola = Nesto

    End Function

    ''' <summary>
    ''' This constructor does not run the parameterless one, so it sets no back color; it only keeps
    ''' the panel.
    ''' </summary>
    Public Sub New(ByVal VoPanel As OpstPanel)


        bVoPanel = VoPanel

    End Sub

    Protected Sub me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If EnterE(e.KeyCode) Then
            RaiseEvent Kliknat()

        End If
    End Sub

    Private Sub OpstButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Kliknat()
    End Sub

End Class
