Imports WMobMagDOb5

Public Class PrasanjeTest
    ''' <summary>
    ''' On a desktop screen (DaliResize D) the question's doubled buttons lie inside the dialog, and a
    ''' click on Yes answers it: the exit question from the main screen's version tab leaves the program.
    ''' </summary>
    <Fact>
    Public Sub KopcinjataVoPrasanjetoSeVnatre()
        NovaBaza()
        Dim Kopcinja As New List(Of Boolean)
        Dim Zatvorena As Boolean
        Dim Poraki = SoGlavna(Sub(f)
                                  Clen(f, "TabCel").SelectedIndex = 6
                                  Clen(Clen(f, "pnlVerzija"), "cmdIzlez").PerformClick()
                                  Zatvorena = Not f.Visible
                              End Sub,
                              Sub(p)
                                  Dim m = CType(p, MsgKraj)
                                  Kopcinja.Add(m.ClientRectangle.Contains(m.KopceDA.Bounds))
                                  Kopcinja.Add(m.ClientRectangle.Contains(m.KopceNE.Bounds))
                                  m.KopceDA.PerformClick()
                              End Sub)
        Assert.Equal("D", modPrv.DaliResize)
        Assert.Equal({"? Izlez od programata?"}, Poraki)
        Assert.Equal({True, True}, Kopcinja)
        Assert.True(Zatvorena)
    End Sub
End Class
