' Text box with a caption label to its left and a description label to its right; Vidliv shows or
' hides all three and PoleOpis reads or writes the description.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstParLblTxtOpis
    Inherits OpstTextBox

    Private lblPole As Label
    Private lblPoleOpis As Label

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
        ByVal Sirina As Int32, ByVal TextLblPole As String, _
        ByVal SirinaOpis As Int32, ByVal TextPoleOpis As String)
        MyBase.New(VoContain)

        ' The base constructor only stores the panel for key navigation; adding here also sets
        ' Me.Parent, which the labels below use.
        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)

        lblPole = New Label()
        Dim xKoorCeloPole As Int32 = 2

        Me.Parent.Controls.Add(lblPole)
        lblPole.Location = New Point(xKoorCeloPole, yKoor)
        ' Caption runs from x=2 to 5 pixels before the box, e.g. xKoor 80 gives width 73.
        lblPole.Size = New Size(xKoor - xKoorCeloPole - 5, Me.Size.Height)
        lblPole.Text = ResNasi.UslDaj(TextLblPole)

        lblPoleOpis = New Label()
        Me.Parent.Controls.Add(lblPoleOpis)
        ' E.g. xKoor 80 and Sirina 60 put the description at x=145.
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
