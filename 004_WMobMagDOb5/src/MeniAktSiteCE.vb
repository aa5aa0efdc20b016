''' <summary>
''' Dispatches a menu action code to its handler. "m-konfig" and "m-ver" open frmKonfig or frmVer
''' modally, with Naslov as the constructor argument, and "m-snimi" calls UnvCE.Snimi. Every other
''' listed code, and any unknown code, does nothing.
''' </summary>
Public Class MeniAktSiteCE
    Public Shared Sub MeniAkt(ByVal AktMoznost As String, ByVal Naslov As String, ByVal NekojParam As String, ByVal NekojDrugParam As String, ByVal NekojTretParam As String)
        Try
            ' Codes are compared exactly, with case and hyphens, so "M-ver" matches no branch.
            If AktMoznost = "m-zem" Then

            ElseIf AktMoznost = "m-daj-g" Then
            ElseIf AktMoznost = "m-oe-dok" Then
            ElseIf AktMoznost = "m-konfig" Then

                Dim Forma As New frmKonfig(Naslov)
                ' ShowDialog blocks until the form closes, so MeniAkt returns only after the user
                ' has finished with it.
                Forma.ShowDialog()
            ElseIf AktMoznost = "m-brisi" Then
            ElseIf AktMoznost = "m-ver" Then
                Dim Forma As New frmVer(Naslov)
                Forma.ShowDialog()
            ElseIf AktMoznost = "m-part" Then
            ElseIf AktMoznost = "m-pkom" Then
            ElseIf AktMoznost = "m-pobj" Then
            ElseIf AktMoznost = "m-pdok" Then
            ElseIf AktMoznost = "m-snimi" Then
                UnvCE.Snimi()
            ElseIf AktMoznost = "m-spc-kup" Then
            ElseIf AktMoznost = "m-napl" Then
            ElseIf AktMoznost = "m-pupl" Then
            ElseIf AktMoznost = "m-pzbprod" Then
            ElseIf AktMoznost = "m-pIOS" Then
            ElseIf AktMoznost = "m-pAsort" Then
            ElseIf AktMoznost = "m-pDospFak" Then
            ElseIf AktMoznost = "m-dospfak" Then
            ElseIf AktMoznost = "m-kart_art" Then

            ElseIf AktMoznost = "m-pkup" Then
            ElseIf AktMoznost = "m-kart" Then
            ElseIf AktMoznost = "m-pakt" Then
            ElseIf AktMoznost = "m-trospatn" Then
            ElseIf AktMoznost = "m-cekovi" Then
            ElseIf AktMoznost = "m-izmkup" Then

            ElseIf AktMoznost = "m-izmobj" Then
            ElseIf AktMoznost = "m-proa" Then

            ElseIf AktMoznost = "m-pregl-proa" Then

            End If

        Catch ex As Exception
            ' Errors from the forms or from Snimi are shown here and not rethrown, so callers
            ' cannot tell whether the action succeeded.
            MsgBox(ex.Message)

        End Try
    End Sub
End Class
