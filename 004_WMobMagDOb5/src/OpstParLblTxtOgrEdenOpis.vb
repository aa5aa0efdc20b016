''' <summary>
''' One-character restricted field with a second, description label to the right of the box. Odnovo
''' clears both the description and the entry, and PoleOpis sets the description directly without
''' passing it through ResNasi.UslDaj.
''' </summary>
Public Class OpstParLblTxtOgrEdenOpis
    Inherits OpstParLblTxtOgrEden
    Private lblPoleOpis As Label

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, _
                    ByVal yKoor As Integer, ByVal Sirina As Integer, _
                    ByVal TextLblPole As String, ByVal Dozv1Vredn As String, _
                    ByVal SirinaOpis As Integer, ByVal TextPoleOpis As String)
        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole, Dozv1Vredn)

        lblPoleOpis = New Label
        ' Me.Parent is the panel here because the base constructor already added the box to it.
        Me.Parent.Controls.Add(lblPoleOpis)
        lblPoleOpis.Location = New Point(xKoor + Sirina + 5, yKoor)
        lblPoleOpis.Size = New Size(SirinaOpis, Me.Size.Height)
        lblPoleOpis.Text = ResNasi.UslDaj(TextPoleOpis)

    End Sub
    Public Sub Odnovo()
        lblPoleOpis.Text = "" : Me.Text = ""
    End Sub

    Public WriteOnly Property PoleOpis() As String
        Set(ByVal Value As String)
            lblPoleOpis.Text = Value
        End Set
    End Property

End Class
