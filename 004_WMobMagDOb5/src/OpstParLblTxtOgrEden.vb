''' <summary>
''' Caption-and-box field limited to one character, which must be one of the characters in
''' Dozv1Vredn.
''' </summary>
Public Class OpstParLblTxtOgrEden
    Inherits OpstParLblTxt
    Private bDozv1Vredn As String


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, _
                    ByVal yKoor As Integer, ByVal Sirina As Integer, _
                    ByVal TextLblPole As String, ByVal Dozv1Vredn As String)

        MyBase.New(VoContain, xKoor, yKoor, Sirina, TextLblPole)
        bDozv1Vredn = Dozv1Vredn
        Me.MaxLength = 1
    End Sub

    Private Sub OpstParLblTxtOgrEden_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ' An empty Dozv1Vredn disables the check. Otherwise an empty box keeps focus, and a
        ' character not found in Dozv1Vredn is cleared and keeps focus.
        If bDozv1Vredn = "" Then
        ElseIf Me.Text = "" Then
            e.Cancel = True
        ElseIf bDozv1Vredn.IndexOf(Me.Text) < 0 Then
            e.Cancel = True
            Me.Text = ""
        End If

    End Sub

End Class
