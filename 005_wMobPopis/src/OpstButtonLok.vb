''' <summary>
''' Button that adds itself to the given panel at the given position and size, with its text taken
''' through ResNasi.UslDaj.
''' </summary>
Public Class OpstButtonLok
    Inherits OpstButton

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal Visina As Integer, ByVal TekstVoButton As String)
        MyBase.New(VoContain)

        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)

        Me.Size = New Size(Sirina, Visina)

        Me.Text = ResNasi.UslDaj(TekstVoButton)
    End Sub


End Class
