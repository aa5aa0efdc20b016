' Base for a lookup text box that has a caption label on its left, a description label on its
' right and a pop-up DataGrid of matches below it. The constructor builds these controls and lets
' the subclass define the grid columns through InicSpecif. Every text change calls IspSifra and
' validation calls IzlezOdPole. A pick from the grid, by tap, by Enter in the grid or by the MC70
' Enter shortcut, goes through SmestiVoTxt, which copies the code and name back and moves to the
' next control. When the grid loses focus, focus returns to the box.
Imports WMobMagDOb5.modPrv

Public MustInherit Class OpstBrzaTugaSifra
    Inherits OpstTextBox

    Protected WithEvents bMojGrid As DataGrid
    Protected lblPole As Label
    Protected WithEvents lblOpisPole As Label
    Protected MustOverride Sub InicSpecif(ByVal NasRasporedKoloni As DataGridTableStyle)
    Protected MustOverride Sub IspSifra(ByVal wPole As String, ByVal wKolku As Integer)
    Protected MustOverride Sub IzlezOdPole()
    Public MustOverride Sub NajdiPrv()

    Public Sub New(ByVal VoContain As OpstPanel, ByVal xKoor As Integer, _
                   ByVal yKoor As Integer, ByVal Sirina As Integer, _
                    ByVal TextLblPole As String)
        MyBase.new(VoContain)

        ' The box must be in the container before the labels and the grid are made, because they
        ' are added to Me.Parent, which is Nothing until this line.
        VoContain.Controls.Add(Me)

        Location = New System.Drawing.Point(xKoor, yKoor)
        Size = New System.Drawing.Size(Sirina, Me.Size.Height)

        Dim NovStil As DataGridTableStyle
        Dim VzadVoLabela As Integer
        VzadVoLabela = 2

        lblPole = New Label
        Me.Parent.Controls.Add(lblPole)

        lblPole.Location = New Point(VzadVoLabela, Me.Location.Y)
        ' The caption fills the space left of the box: a box at X 60 gives a width of 60 - 2 - 5 =
        ' 53.
        lblPole.Size = New Size(Me.Location.X - VzadVoLabela - 5, Me.Size.Height)
        lblPole.Text = ResNasi.UslDaj(TextLblPole)


        lblOpisPole = New Label
        Me.Parent.Controls.Add(lblOpisPole)
        lblOpisPole.Location = New Point(Me.Location.X + Me.Size.Width + 5, Me.Location.Y)
        lblOpisPole.Size = New Size(100, Me.Size.Height)
        lblOpisPole.Text = ""

        bMojGrid = New DataGrid
        Me.Parent.Controls.Add(bMojGrid)
        ' The grid sits 20 pixels below the box top and is brought to the front so it covers the
        ' controls beneath the field.
        bMojGrid.Location = New Point(0, Me.Location.Y + 20)
        bMojGrid.Size = New Size(336, 140)
        bMojGrid.BringToFront()

        NovStil = New DataGridTableStyle
        ' InicSpecif runs here, before the subclass constructor body and its field initializers,
        ' so an override must not rely on subclass fields.
        InicSpecif(NovStil)
        bMojGrid.TableStyles.Add(NovStil)
        bMojGrid.Visible = False

    End Sub

    Public Overridable Sub Odnovo()
        Me.Text = ""
        OpisPole = ""
    End Sub

    ''' <summary>
    ''' Because bMojGrid is WithEvents, setting a new grid moves the Handles clauses to that grid.
    ''' </summary>
    Public Property Gridot() As DataGrid
        Get
            Gridot = bMojGrid
        End Get
        Set(ByVal Value As DataGrid)
            bMojGrid = Value
        End Set
    End Property


    ''' <summary>
    ''' Every change, whether typed or assigned in code, reruns the subclass lookup; wKolku is
    ''' always 0 from here.
    ''' </summary>
    Private Sub me_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)   Handles MyBase.TextChanged
        Dim wPole As String
        wPole = Me.Text
        IspSifra(wPole, 0)
    End Sub
    Private Sub OpstBrzaTugaSifra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' While the grid is shown, keys accepted by ZaPreminVoGridE move focus into it.
        If bMojGrid.Visible AndAlso ZaPreminVoGridE(e.KeyChar) Then
            bMojGrid.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Only a tap on a cell picks a row; taps elsewhere are ignored, and any error is swallowed.
    ''' </summary>
    Private Sub GridMoj_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bMojGrid.MouseUp
        Try
            Dim hti As DataGrid.HitTestInfo
            Dim KoiRed As Integer
            hti = bMojGrid.HitTest(e.X, e.Y)
            If hti.Type = DataGrid.HitTestType.Cell Then
                KoiRed = hti.Row
                SmestiVoTxt(KoiRed)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Puts the name from column 1 in the label and the code from column 0 in the text, whose
    ''' TextChanged reruns IspSifra. It then hides the grid and moves to the next control of the
    ''' panel. A negative row or a failed read clears the text instead.
    ''' </summary>
    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        If wRed < 0 Then
            Me.Text = ""
            Exit Sub
        End If
        Try
            With bMojGrid
                lblOpisPole.Text = .Item(wRed, 1).ToString
                Me.Text = .Item(wRed, 0).ToString
                bMojGrid.Visible = False
                Me.Focus()
                bVoPanel.SlednaKontrola(Me)
            End With
        Catch ex As Exception
            Me.Text = ""
        End Try
    End Sub

    Private Sub bMojGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bMojGrid.KeyDown
        If EnterE(e.KeyCode) Then
            SmestiVoTxt(bMojGrid.CurrentRowIndex)
        End If

    End Sub


    Protected Overloads Overrides Sub NaKeyDownPodklasa(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' On an MC70, Enter in the box while the grid is shown takes the first row.
        If EnterE(e.KeyCode) AndAlso KojUred = KoiUredi.SymbolMC70 AndAlso bMojGrid.Visible Then
            SmestiVoTxt(0)
        End If
    End Sub


    Private Sub OpstBrzaTugaSifra_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Me.SelectAll()
    End Sub

    Private Sub bMojGrid_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles bMojGrid.LostFocus
        Me.Focus()
    End Sub

    Public Sub PrikSkrijGrid(ByVal DaliVidliv As Boolean)
        bMojGrid.Visible = DaliVidliv
    End Sub

    Private Sub OpstBrzaTugaSifra_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        CistaValidacija()

    End Sub
    Public Sub ForsValidacija()
        CistaValidacija()
    End Sub
    ''' <summary>
    ''' The Validated event and ForsValidacija both call this, so a caller can run the leave-field
    ''' check without a focus change. On Unitech devices it first calls CFPrinting.CUtil.AlphaKrij.
    ''' </summary>
    Private Sub CistaValidacija()
        If KojUred = KoiUredi.SymbolMC70 AndAlso PodTipUred = PodTipUredi.SymbolMC5574 Then

        ElseIf KojUred = KoiUredi.Unitech Then
            CFPrinting.CUtil.AlphaKrij()
        ElseIf KojUred = KoiUredi.SymbolMC70 Then

        End If


        IzlezOdPole()
    End Sub

    Public Property OpisPole() As String
        Get
            OpisPole = Me.lblOpisPole.Text
        End Get
        Set(ByVal Value As String)
            Me.lblOpisPole.Text = Value
        End Set
    End Property


    ''' <summary>
    ''' Shows or hides the box and both labels together.
    ''' </summary>
    Public Sub Vidliv(ByVal wVidliv As Boolean)
        Me.Visible = wVidliv
        Me.lblPole.Visible = wVidliv
        Me.lblOpisPole.Visible = wVidliv
    End Sub
    Public Property OpisBackColor() As System.Drawing.Color
        Get
            OpisBackColor = Me.lblOpisPole.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.lblOpisPole.BackColor = Value
        End Set
    End Property

End Class
