''' <summary>
''' Text box with a caption label on its left and a description label on its right, all three on the
''' given panel. Vidliv shows or hides them together, and PoleOpis reads or writes the description
''' text.
''' </summary>
Public Class OpstParLblTxtOpis
    Inherits OpstTextBox
    Private lblPole As Label
    Public lblPoleOpis As Label

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, _
                    ByVal yKoor As Integer, ByVal Sirina As Integer, _
                    ByVal TextLblPole As String, _
                    ByVal SirinaOpis As Integer, _
                    ByVal TextPoleOpis As String)

        MyBase.New(VoContain)
        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)

        lblPole = New Label
        Dim xKoorLbl As Integer = 2

        Me.Parent.Controls.Add(lblPole)
        lblPole.Location = New Point(xKoorLbl, yKoor)
        ' The caption starts at x 2 and ends 5 pixels before the box, so xKoor 80 gives a width of
        ' 73.
        lblPole.Size = New Size(xKoor - xKoorLbl - 5, Me.Size.Height)
        lblPole.Text = ResNasi.UslDaj(TextLblPole)


        lblPoleOpis = New Label
        Me.Parent.Controls.Add(lblPoleOpis)
        ' The description starts 5 pixels after the box's right edge, e.g. at 125 for xKoor 80 and
        ' Sirina 40.
        lblPoleOpis.Location = New Point(xKoor + Sirina + 5, yKoor)
        lblPoleOpis.Size = New Size(SirinaOpis, Me.Size.Height)
        lblPoleOpis.Text = ResNasi.UslDaj(TextPoleOpis)

    End Sub

    Public Sub Vidliv(ByVal DaliVidliv As Boolean)
        Me.Visible = DaliVidliv
        lblPoleOpis.Visible = DaliVidliv
        lblPole.Visible = DaliVidliv
    End Sub


    Public Property PoleOpis() As String
        Get

            Return lblPoleOpis.Text
        End Get
        Set(ByVal Value As String)
            lblPoleOpis.Text = Value
        End Set
    End Property

End Class
