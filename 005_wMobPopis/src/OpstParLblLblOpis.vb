' Row of three labels: the class itself is the middle value label, with a caption to its left and
' a description to its right on the same panel. Vidliv shows or hides all three, and PoleOpis
' reads or writes the right-hand text.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstParLblLblOpis
    Inherits Label

    Private lblPole As Label
    Private lblPoleOpis As Label

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
        ByVal Sirina As Int32, ByVal TextLblPole As String, _
        ByVal SirinaOpis As Int32, ByVal TextPoleOpis As String)

        ' Must come first: both side labels are added through Me.Parent, which is only set once
        ' this label is in the panel.
        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)

        lblPole = New Label()
        Dim xKoorCeloPole As Int32 = 2

        Me.Parent.Controls.Add(lblPole)
        lblPole.Location = New Point(xKoorCeloPole, yKoor)
        ' Caption runs from x=2 to 5 pixels before this label, e.g. xKoor 80 gives width 73;
        ' height is this label's height times TekProm.LabelaMnozitel.
        lblPole.Size = New Size(xKoor - xKoorCeloPole - 5, CInt(Me.Size.Height * TekProm.LabelaMnozitel))
        lblPole.Text = ResNasi.UslDaj(TextLblPole)

        lblPoleOpis = New Label()
        Me.Parent.Controls.Add(lblPoleOpis)
        ' Description starts 5 pixels after the value label's right edge, e.g. xKoor 80 and Sirina
        ' 60 give x=145.
        lblPoleOpis.Location = New Point(xKoor + Sirina + 5, yKoor)
        lblPoleOpis.Size = New Size(SirinaOpis, CInt(Me.Size.Height * TekProm.LabelaMnozitel))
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
