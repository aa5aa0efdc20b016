''' <summary>
''' A menu item that carries an action code and its own click callback. It raises that callback from
''' its Click event, so the handler passed to the constructor must not be Nothing.
''' </summary>
Public Class MeniMdiOpcija
    Inherits MenuItem
    Private bKodOpcija As String
    Private bOnClick As MeniKlik
    ''' <summary>
    ''' Has the same signature as a standard event handler, so any such method can be passed in.
    ''' </summary>
    Delegate Sub MeniKlik(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Sub New(ByVal Text As String, ByVal OnClick As MeniKlik, ByVal KodOpcija As String)
        MyBase.New()
        Me.Text = Text
        bKodOpcija = KodOpcija
        bOnClick = OnClick
    End Sub
    Public ReadOnly Property KodOpcija() As String
        Get
            Return bKodOpcija
        End Get
    End Property
    Public ReadOnly Property OnClickNas() As MeniKlik
        Get
            Return bOnClick
        End Get
    End Property
    Private Sub MeniMdiOpcija_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        ' sender here is this menu item, so the callback can read KodOpcija from it.
        bOnClick.Invoke(sender, e)
    End Sub
End Class
