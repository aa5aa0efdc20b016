''' <summary>
''' A button that adds itself to a panel at the given position and size, with a caption looked up
''' through ResNasi.UslDaj.
''' </summary>
Public Class OpstButtonLok
    Inherits OpstButton

    Public Sub New()
        Me.BackColor = System.Drawing.Color.FromArgb(253, 200, 111)

    End Sub
    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, _
           ByVal yKoor As Integer, ByVal Sirina As Integer, _
           ByVal Visina As Integer, ByVal TekstVoButton As String)
        MyBase.New(VoContain)
        ' The color is set here because MyBase.New(VoContain) does not set it.
        Me.BackColor = System.Drawing.Color.FromArgb(253, 200, 111)

        VoContain.Controls.Add(Me)
        Me.Location = New System.Drawing.Point(xKoor, yKoor)
        Me.Size = New System.Drawing.Size(Sirina, Visina)
        StaviNaslov(TekstVoButton)
    End Sub
    ''' <summary>
    ''' Can be called later to change the caption through the same lookup.
    ''' </summary>
    Public Sub StaviNaslov(ByVal TekstVoButton As String)
        Me.Text = ResNasi.UslDaj(TekstVoButton)
    End Sub
End Class
