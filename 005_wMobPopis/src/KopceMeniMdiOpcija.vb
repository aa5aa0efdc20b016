''' <summary>
''' A button that stands for a menu option when the menu is shown as buttons (DaliResize "D"). Like
''' MeniMdiOpcija, it carries a menu code and passes its Click to the delegate given at construction.
''' </summary>
Public Class KopceMeniMdiOpcija
    Inherits System.Windows.Forms.Button

    Private bKodOpcija As String
    Private bOnClick As MeniKlik

    Public Delegate Sub MeniKlik(ByVal sender As Object, ByVal e As EventArgs)


    Public Sub New(ByVal Text As String, ByVal OnClick As MeniKlik, ByVal KodOpcija As String, _
                   ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal Visina As Integer)

        Me.Text = Text
        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Visina)
        bKodOpcija = KodOpcija

        bOnClick = OnClick

    End Sub


    Public ReadOnly Property KodOpcija() As String
        Get

            KodOpcija = bKodOpcija

        End Get
    End Property


    Private Sub KopceMeniMdiOpcija_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Click

        ' The sender is this button, so the handler can read KodOpcija from it. OnClick must not be
        ' Nothing.
        bOnClick(sender, e)

    End Sub

End Class
