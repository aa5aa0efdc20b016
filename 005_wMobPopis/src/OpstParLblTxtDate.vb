' Date field with a caption: the box comes from OpstTextDate, so it opens showing today's short
' date, and CistoNew places it and a caption label on one row of the panel. Both constructors hand
' the panel to the base, so Enter, Up and Down reach the panel's navigation methods; Vidliv shows
' or hides box and caption together.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstParLblTxtDate
    Inherits OpstTextDate

    Public lblPole As Label

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String)
        MyBase.New(VoContain)
        ' Caption defaults to x=2.
        Call CistoNew(VoContain, xKoor, yKoor, Sirina, TextLblPole, 2)
    End Sub
    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String, ByVal xKoorLbl As Int32)
        MyBase.New(VoContain)
        Call CistoNew(VoContain, xKoor, yKoor, Sirina, TextLblPole, xKoorLbl)
    End Sub
    Public Sub CistoNew(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String, ByVal xKoorLbl As Int32)

        VoContain.Controls.Add(Me)
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)

        lblPole = New Label()
        Dim xKoorCeloPole As Int32 = xKoorLbl

        VoContain.Controls.Add(lblPole)
        lblPole.Location = New Point(xKoorCeloPole, yKoor)
        ' Caption ends 5 pixels before the box, e.g. label at 2 and box at 70 give width 63.
        lblPole.Size = New Size(xKoor - xKoorCeloPole - 5, Me.Size.Height)
        lblPole.Text = ResNasi.UslDaj(TextLblPole)
    End Sub

    Public Sub Vidliv(ByVal DaliVidliv As Boolean)
        Me.Visible = DaliVidliv
        lblPole.Visible = DaliVidliv
    End Sub

    Private Sub OpstParLblTxt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
    End Sub

End Class
