' Turns a menu option code into an action. Most recognised codes open their screen as a modal
' dialog, passing the title, while "m-snimi" calls UnvCE.Snimi directly. An unrecognised code does
' nothing. Any exception from creating or showing a screen appears in a message box instead of
' reaching the caller.
Option Strict On
Option Explicit On 

Public Class MeniAktSiteCE
    Shared Sub MeniAkt(ByVal AktMoznost As String, ByVal Naslov As String, _
     ByVal NekojParam As String, ByVal NekojDrugParam As String, ByVal NekojTretParam As String)

        Try
            ' Codes are compared with = under the default binary comparison, so the case and every
            ' character must match exactly. For example, "m-daj-g" opens the GPRS screen, but
            ' "m-daj" matches no branch.
            If AktMoznost = "m-zem" Then
                Dim FZemi As New frmZemiWeb(Naslov)
                FZemi.ShowDialog()

            ElseIf AktMoznost = "m-daj-g" Then
                Dim FPratiGPRS As New frmPratiGPRS(Naslov)
                FPratiGPRS.ShowDialog()

            ElseIf AktMoznost = "m-oe-dok" Then
                Dim FTKDok As New frmTekOeDok(Naslov)
                FTKDok.ShowDialog()

            ElseIf AktMoznost = "m-konfig" Then
                Dim FTeklokjConf As New frmKonfig(Naslov)
                FTeklokjConf.ShowDialog()

            ElseIf AktMoznost = "m-brisi" Then
                Dim FBrisiSe As New frmBrisiSe(Naslov)
                FBrisiSe.ShowDialog()

            ElseIf AktMoznost = "m-ver" Then
                Dim fVer As New frmVer(Naslov)
                fVer.ShowDialog()

            ElseIf AktMoznost = "m-snimi" Then
                ' Saving needs no form, so the title is not used on this path.
                UnvCE.Snimi()

            ElseIf AktMoznost = "m-brisidok" Then
                Dim FBDok As New frmBrisiDok(Naslov)
                FBDok.ShowDialog()

            ElseIf AktMoznost = "m-pdok" Then
                Dim FPregled As New frmIzberiDok(Naslov)
                FPregled.ShowDialog()
            End If
        Catch ex As Exception
            ' Only the exception message is shown and nothing is retried, so control returns to
            ' the caller as if the option had finished.
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
