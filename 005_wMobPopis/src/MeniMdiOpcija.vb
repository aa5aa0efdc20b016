''' <summary>
''' A menu item that stores an option code and a callback. Its own Click handler passes the sender
''' (the item itself) and the event args to that callback. This lets one shared handler tell items
''' apart by reading KodOpcija from the sender.
''' </summary>
Public Class MeniMdiOpcija
    Inherits System.Windows.Forms.MenuItem

    Private bKodOpcija As String
    Private bOnClick As MeniKlik

    Public Delegate Sub MeniKlik(ByVal sender As Object, ByVal e As EventArgs)


    Public Sub New(ByVal Text As String, ByVal OnClick As MeniKlik, ByVal KodOpcija As String)

        Me.Text = Text
        bKodOpcija = KodOpcija

        bOnClick = OnClick

    End Sub


    Public ReadOnly Property KodOpcija() As String
        Get

            KodOpcija = bKodOpcija

        End Get
    End Property

    Public ReadOnly Property OnClickNas() As MeniKlik
        Get
            OnClickNas = bOnClick
        End Get
    End Property


    Private Sub MeniMdiOpcija_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Click

        bOnClick(sender, e)

    End Sub

End Class
