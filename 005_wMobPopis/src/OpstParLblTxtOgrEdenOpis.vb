' One-character field with a description label to its right; Odnovo clears both box and
' description, and PoleOpis only writes the description.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstParLblTxtOgrEdenOpis
    Inherits OpstParLblTxtOgrEden

    Private lblPoleOpis As Label

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String, ByVal Dozv1Vredn As String, _
                    ByVal SirinaOpis As Int32, ByVal TextPoleOpis As String)
        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole, Dozv1Vredn)

        lblPoleOpis = New Label()
        ' Me.Parent is already VoContain, since the base constructor added the box to it.
        Me.Parent.Controls.Add(lblPoleOpis)
        ' Starts 5 pixels after the box's right edge, e.g. box at 80 with width 20 puts it at 105.
        lblPoleOpis.Location = New Point(xKoor + Sirina + 5, yKoor)
        lblPoleOpis.Size = New Size(SirinaOpis, Me.Size.Height)
        lblPoleOpis.Text = ResNasi.UslDaj(TextPoleOpis)

    End Sub

    Public Sub Odnovo()
        lblPoleOpis.Text = ""
        Me.Text = ""
    End Sub

    Public WriteOnly Property PoleOpis() As String
        Set(ByVal Value As String)
            lblPoleOpis.Text = Value
        End Set
    End Property

End Class
