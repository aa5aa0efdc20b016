' TabPage base for the app's panels. OpstTextBox calls SlednaKontrola on Enter or Down and
' PrethodnaKontrola on Up, passing itself; these base versions only return Nothing, so any
' behaviour comes from overrides.
Imports System.Windows.Forms

Public Class OpstPanel
    Inherits TabPage

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overridable Function SlednaKontrola(ByVal OdKontrol As Control) As Control
        SlednaKontrola = Nothing
    End Function
    Public Overridable Function PrethodnaKontrola(ByVal OdKontrol As Control) As Control
        PrethodnaKontrola = Nothing
    End Function
    Public Overridable Function IzlezOdKontrola(ByVal OdKontrol As Control) As Control
        IzlezOdKontrola = Nothing
    End Function

End Class
