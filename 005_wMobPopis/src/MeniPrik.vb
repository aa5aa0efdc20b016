' Builds the main menu for a form and sends every item's click to one handler. "File" and
' "Transfer" are the top-level items, "Kraj" sits under File, and two transfer items sit under
' Transfer. Only the Kraj code has an effect here: clicking it runs the exit routine the caller
' supplied to the constructor. All other codes are ignored by this class.
Option Strict On
Public Class MeniPrik

    Dim WithEvents GlavnoMeni As MainMenu
    Const KodZaKraj As String = "m-krj"

    Public Delegate Sub MeniKlik(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub BaraKraj()

    Private bRutinaBaraKraj As BaraKraj


    Public Sub New(ByVal VoForma As Form, ByVal RutinaBaraKraj As BaraKraj)
        bRutinaBaraKraj = RutinaBaraKraj
        GlavnoMeni = New MainMenu()
        ' The menu is attached to the form before its items are added, so the form shows whatever
        ' is built afterwards.
        VoForma.Menu = GlavnoMeni

        DodajMoznost(GlavnoMeni, "File", "m-fil")
        DodajMoznost(GlavnoMeni, "Transfer", "m-tra")

        ' MenuItems(0) and MenuItems(1) depend on the order in which the two top-level items were
        ' added just above.
        DodajMoznost(GlavnoMeni.MenuItems(0), "Kraj", KodZaKraj)

        DodajMoznost(GlavnoMeni.MenuItems(1), "Prevzemi od centrala", "m-zem")
        DodajMoznost(GlavnoMeni.MenuItems(1), "Predaj vo centrala", "m-daj")

    End Sub



    Private Sub DodajMoznost(ByVal NekoeMeni As Menu, ByVal ImeMoznost As String, ByVal KodOpcija As String)

        Dim NovaOpc As System.Windows.Forms.MenuItem
        ' Every item is built here with Meni_Click as its callback, so Meni_Click always receives
        ' a MeniMdiOpcija as sender.
        NovaOpc = New MeniMdiOpcija(ImeMoznost, AddressOf Meni_Click, KodOpcija)
        NekoeMeni.MenuItems.Add(NovaOpc)
    End Sub


    Private Sub Meni_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs)

        Dim moEx As MeniMdiOpcija
        moEx = CType(sender, MeniMdiOpcija)
        
        ' Compares the code only, so renaming the visible "Kraj" text does not change the
        ' behaviour.
        If moEx.KodOpcija = KodZaKraj Then
            bRutinaBaraKraj.Invoke()
        End If

    End Sub

End Class
