' Resets the cached commands of the six database helper classes in one call, so each is rebuilt on
' next use.
Option Strict On
Option Explicit On 

Public Class BazaSiteCE

    Public Shared Sub CmdInicSite()
        BazaKatartCE.CmdInicSite()
        BazaPopListiCE.CmdInicSite()
        BazaKonfigCE.CmdInicSite()
        BazaBrDokCE.CmdInicSite()
        BazaPopisCE.CmdInicSite()
        BazaABarKodCE.CmdInicSite()


    End Sub


End Class
