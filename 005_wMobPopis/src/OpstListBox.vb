' List box that adds itself to an OpstPanel and stays 25 pixels tall until it gets focus, when it
' grows to 120 pixels, shrinking back when focus leaves.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class OpstListBox
    Inherits ListBox

    Private bVoPanel As OpstPanel
    Private Const StdVisina As Int32 = 25

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, ByVal Sirina As Int32)
        MyBase.New()
        bVoPanel = VoContain

        Dim xK As Int32 = 2
        ' A negative x falls back to 2 pixels.
        If xKoor >= 0 Then xK = xKoor

        VoContain.Controls.Add(Me)
        Me.Location = New Point(xK, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)
        ' Replaces the default height kept by the line above; the focus handlers switch between
        ' this and 120.
        Me.Height = StdVisina
    End Sub

    Private Sub Me_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Me.Height = 120
    End Sub

    Private Sub Me_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Me.Height = StdVisina
    End Sub
End Class
