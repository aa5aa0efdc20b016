' One-character field: MaxLength is 1, and when an allowed-character string is given, leaving the
' box is blocked while it is empty or holds a character not in that string.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class OpstParLblTxtOgrEden
    Inherits OpstParLblTxt

    Private bDozv1Vredn As String

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Int32, ByVal yKoor As Int32, _
                   ByVal Sirina As Int32, ByVal TextLblPole As String, ByVal Dozv1Vredn As String)
        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole)
        bDozv1Vredn = Dozv1Vredn
        MyBase.MaxLength = 1
    End Sub

    Private Sub OpstParLblTxtOgrEden_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        ' No allowed string means no check here.
        If bDozv1Vredn = "" Then Exit Sub
        If Me.Text = "" Then
            e.Cancel = True
            Exit Sub
        End If
        ' With "DN", "D" passes, while "d" or "X" cancels and clears the box.
        If bDozv1Vredn.IndexOf(Me.Text) < 0 Then
            e.Cancel = True
            Me.Text = ""
        End If
    End Sub

End Class
