' Text box that keeps a date in bDatum and shows it as a short date string; constructors without a
' date use today, and those with a panel pass it on.
Imports System
Imports System.Windows.Forms

Public Class OpstTextDate
    Inherits OpstTextBox

    ''' <summary>
    ''' Set only in CistoInic; nothing here updates it when Text is edited.
    ''' </summary>
    Private bDatum As DateTime

    Public Sub New()
        MyBase.New()
        CistoInic(DateTime.Today)
    End Sub
    Public Sub New(ByVal VoPanel As OpstPanel)
        MyBase.New(VoPanel)
        CistoInic(DateTime.Today)
    End Sub
    Public Sub New(ByVal wDatum As DateTime)
        MyBase.New()
        CistoInic(wDatum)
    End Sub
    Public Sub New(ByVal VoPanel As OpstPanel, ByVal wDatum As DateTime)
        MyBase.New(VoPanel)
        CistoInic(wDatum)
    End Sub
    Private Sub CistoInic(ByVal wDatum As DateTime)
        bDatum = wDatum
        Me.Text = bDatum.ToShortDateString()
    End Sub

End Class
