''' <summary>
''' Base for a lookup text box: the constructor adds a caption label to its left, a description
''' label to its right and a hidden DataGrid below, then lets the subclass set the grid's columns
''' through InicSpecif. Every text change is passed to IspSifra, and validation or ForsValidacija
''' goes to IzlezOdPole. Picking a grid row by tap or Enter writes code and description back, hides
''' the grid and asks the panel to move focus on.
''' </summary>
Public MustInherit Class OpstBrzaTugaSifra
    Inherits OpstTextBox


    Protected WithEvents bMojGrid As System.Windows.Forms.DataGrid
    Protected lblPole As System.Windows.Forms.Label
    Protected WithEvents lblOpisPole As System.Windows.Forms.Label

    Protected MustOverride Sub InicSpecif(ByVal NasRasporedKoloni As System.Windows.Forms.DataGridTableStyle)
    Protected MustOverride Sub IspSifra(ByVal wPole As String, ByVal wKolku As Integer)
    Protected MustOverride Sub IzlezOdPole()
    Public MustOverride Sub NajdiPrv()

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal TextLblPole As String)
        MyBase.New(VoContain)

        ' Adding to the container first sets Me.Parent, which the label and grid additions below
        ' depend on.
        VoContain.Controls.Add(Me)

        Me.Location = New Point(xKoor, yKoor)
        Me.Size = New Size(Sirina, Me.Size.Height)
        Dim VzadVoLabela As Integer = 2
        Me.lblPole = New System.Windows.Forms.Label
        Me.Parent.Controls.Add(lblPole)
        lblPole.Location = New Point(VzadVoLabela, Me.Location.Y)
        ' The caption fills the gap left of the box, e.g. xKoor 60 gives width 60 - 2 - 5 = 53.
        lblPole.Size = New Size(Me.Location.X - VzadVoLabela - 5, Me.Size.Height)

        lblPole.Text = ResNasi.UslDaj(TextLblPole)

        Me.lblOpisPole = New Label
        Me.Parent.Controls.Add(lblOpisPole)
        lblOpisPole.Location = New Point(Me.Location.X + Me.Size.Width + 5, Me.Location.Y)
        lblOpisPole.Size = New Size(100, Me.Size.Height)
        lblOpisPole.Text = ""


        bMojGrid = New System.Windows.Forms.DataGrid
        Me.Parent.Controls.Add(bMojGrid)
        bMojGrid.Location = New Point(0, Me.Location.Y + 20)
        bMojGrid.Size = New Size(336, 140)
        bMojGrid.BringToFront()


        Dim NovStil As New System.Windows.Forms.DataGridTableStyle
        Me.InicSpecif(NovStil)
        bMojGrid.TableStyles.Add(NovStil)

        bMojGrid.Visible = False
    End Sub
    Public Overridable Sub Odnovo()
        Me.Text = ""
        Me.OpisPole = ""
    End Sub

    Public Property Gridot() As System.Windows.Forms.DataGrid
        Get
            Return bMojGrid
        End Get
        Set(ByVal Value As System.Windows.Forms.DataGrid)
            bMojGrid = Value
        End Set
    End Property


    ''' <summary>
    ''' Also fires when code sets Text, as SmestiVoTxt and IzlezOdPole do, so those writes re-run
    ''' IspSifra.
    ''' </summary>
    Private Sub me_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        Dim EVoText As String = Me.Text

        Me.IspSifra(EVoText, 0)

    End Sub
    Private Sub GridMoj_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bMojGrid.MouseUp
        Dim hti As DataGrid.HitTestInfo
        hti = bMojGrid.HitTest(e.X, e.Y)
        ' Taps on headers or empty space pick nothing.
        If hti.Type = DataGrid.HitTestType.Cell Then
            Dim RedenBroj As Integer = hti.Row
            SmestiVoTxt(RedenBroj)

        End If
    End Sub

    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        ' CurrentRowIndex is -1 when the grid has no current row.
        If wRed < 0 Then Return
        Dim DGrid As System.Windows.Forms.DataGrid = bMojGrid

        Me.lblOpisPole.Text = DGrid(wRed, 1).ToString
        Me.Text = DGrid(wRed, 0).ToString
        ' Hidden after Text is set because the TextChanged pass may have made the grid visible
        ' again.
        bMojGrid.Visible = False
        bVoPanel.SlednaKontrola(Me)
        DGrid = Nothing

    End Sub
    Private Sub bMojGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bMojGrid.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.F23 Then SmestiVoTxt(bMojGrid.CurrentRowIndex)

    End Sub
    Private Sub bMojGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles bMojGrid.KeyPress
        If Kopce.EnterEKakoCharUslovno(e.KeyChar) Then SmestiVoTxt(bMojGrid.CurrentRowIndex)
    End Sub

    Private Sub OpstBrzaTugaSifra_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        Me.SelectAll()
    End Sub
    Private Sub bMojGrid_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles bMojGrid.LostFocus
        ' Focus returns to the text box whenever the grid loses it.
        Me.Focus()
    End Sub

    Public Sub PrikSkrijGrid(ByVal DaliVidliv As Boolean)
        bMojGrid.Visible = DaliVidliv
    End Sub
    Private Sub OpstBrzaTugaSifra_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated
        Me.CistaValidacija()
    End Sub
    Public Sub ForsValidacija()
        Me.CistaValidacija()
    End Sub

    Private Sub CistaValidacija()
        Me.IzlezOdPole()
    End Sub
    ''' <summary>
    ''' Text of the description label; OpstBrzArt.ImeArt reads the same label trimmed.
    ''' </summary>
    Public Property OpisPole() As String
        Get
            Return lblOpisPole.Text
        End Get
        Set(ByVal Value As String)
            lblOpisPole.Text = Value
        End Set
    End Property

End Class
