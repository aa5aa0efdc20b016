''' <summary>
''' Resets the cached database commands of five table classes by calling each one's CmdInicSite in
''' turn.
''' </summary>
Public Class BazaSiteCE

    Public Shared Sub CmdInicSite()
        BazaKatartCE.CmdInicSite()
        BazaABarKodCE.CmdInicSite()
        BazaPrevoznikCE.CmdInicSite()
        BazaPakListaCE.CmdInicSite()
        BazaPakListaStavCE.CmdInicSite()
    End Sub

End Class
