' Turns a DataGrid into an editable grid by laying a hidden TextBox, or for one column a ComboBox,
' over the current cell, and writing each change straight back into the grid. Editing starts when
' the user clicks the already-current cell or types a digit or an accepted key, and it is limited
' to the columns listed in EditabilniKoloni. While the overlay is shown, the grid's scroll bars
' are disabled; their earlier enabled states are saved first and restored when a click ends the
' edit. Keys the grid does not handle go to the ObrabStisnaChar delegate, and focus changes on the
' text box go to ObrabVleziPole and ObrabNapustiPole. The flag bFazaNaSlednaOdi keeps one Enter
' from moving the cell twice as focus passes from the text box back to the grid.
Option Strict On
Option Explicit On 
Imports System.Windows.Forms

Public Class NasEditGridMob
    Inherits DataGrid

    'hendler na nastan koj ke se pojavi kaj tie koi
    'bi ja zakacile edit metodaza formata i grid-ot
    'kako parameter ja dobiva vo koe pole od gridot treba da napravi nesto
    Public Delegate Function ObrabNapustiPole(ByVal KOePole As DataGridCell) As Boolean
    Public Delegate Function ObrabStisnaChar(ByVal wChar As Char) As Boolean
    Public Delegate Function ObrabVleziPole(ByVal KoePole As DataGridCell) As Boolean

    Dim bReadOnlyMoj As Boolean = False
    Dim bObrabVleziPole As ObrabVleziPole
    Dim bObrabNapustiPole As ObrabNapustiPole
    Dim bObrabStisnaChar As ObrabStisnaChar
    Dim WithEvents txtEdit As TextBox
    Dim WithEvents cbEdit As ComboBox
    Dim bEditing As Boolean
    Dim vsbEnabled, hsbEnabled As Boolean
    Dim vsb As VScrollBar
    Dim hsb As HScrollBar
    ''' <summary>
    ''' OdiNaSlednaEditabilnaKelija treats the last entry as the rightmost editable column, so
    ''' entries are expected in ascending column order.
    ''' </summary>
    Dim bacEditabilniKoloni() As Integer
    ''' <summary>
    ''' Count of entries searched in bacEditabilniKoloni; EditabilniKoloni sets it to the array
    ''' length.
    ''' </summary>
    Dim bKolkuEditabilni As Integer
    ''' <summary>
    ''' Row count used to clamp Down-key and next-cell moves; the caller must keep it in step with
    ''' the bound rows.
    ''' </summary>
    Dim bBrojNaRedici As Integer
    ''' <summary>
    ''' Set when the text box commits with an Enter, so the grid's own Enter keypress that follows
    ''' clears it instead of moving again.
    ''' </summary>
    Private bFazaNaSlednaOdi As Boolean = False

    Public Sub New(ByVal wObrabNapustiPole As ObrabNapustiPole, _
                    ByVal wObrabStisnaChar As ObrabStisnaChar, _
                    ByVal wObrabVleziPole As ObrabVleziPole)

        MyBase.New()

        ' Builds the overlay controls before the delegates are stored, so nothing in DrugoInic can
        ' call them.
        DrugoInic()

        bObrabNapustiPole = wObrabNapustiPole
        bObrabStisnaChar = wObrabStisnaChar
        bObrabVleziPole = wObrabVleziPole


    End Sub
#Region " DrugoInic "
    Private Sub DrugoInic()

        txtEdit = New TextBox
        txtEdit.Location = New System.Drawing.Point(24, 240)
        txtEdit.Text = ""
        txtEdit.Visible = False
        ' Uses the grid's font so the overlay text matches the cell it covers.
        txtEdit.Font = Me.Font


        cbEdit = New ComboBox
        cbEdit.Location = New System.Drawing.Point(136, 240)
        cbEdit.Visible = False
        Me.Controls.Add(cbEdit)
        Me.Controls.Add(txtEdit)
        ' The grid's scroll bars, needed so scrolling can be disabled while the overlay is shown.
        vsb = DirectCast(VertScrollBar, VScrollBar)
        hsb = DirectCast(HorizScrollBar, HScrollBar)
    End Sub
#End Region


    Private Sub Me_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Dim mc As DataGridCell
        mc = Me.CurrentCell
        Dim hti As DataGrid.HitTestInfo
        Dim pt As Point = Me.PointToClient(Control.MousePosition)
        hti = Me.HitTest(pt.X, pt.Y)

        ' A click on the cell that is already current starts editing. Any other click, including
        ' one made while editing, hides both overlays and ends the edit.
        If bEditing = False And hti.Row = mc.RowNumber And _
                    hti.Column = mc.ColumnNumber Then
            PocniEditiranje(mc)
        Else
            txtEdit.Visible = False
            cbEdit.Visible = False
            ' Restores the scroll bars only if an edit was active, because the saved states are
            ' only valid then.
            If bEditing Then
                vsb.Enabled = vsbEnabled
                hsb.Enabled = hsbEnabled
            End If
            bEditing = False
        End If
    End Sub

    Private Sub ZafatiPole()
        PocniEditiranje(Me.CurrentCell)
    End Sub

    Private Sub OslobodiPole()
        txtEdit.Visible = False
    End Sub

    Private Function MozeDaSeEditiraKelijata() As Boolean
        ' Searches only the first bKolkuEditabilni entries. If EditabilniKoloni was never set, the
        ' array is Nothing and the search fails.
        If Array.IndexOf(bacEditabilniKoloni, Me.CurrentCell.ColumnNumber, 0, bKolkuEditabilni) < 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub PocniEditiranje(ByVal currentcell As DataGridCell)
        If bReadOnlyMoj = True Then Exit Sub
        If MozeDaSeEditiraKelijata() = False Then Exit Sub
        ' Saves the scroll-bar states only on the first entry, so a repeated call during an edit
        ' does not save the disabled state that it set itself.
        If Not bEditing Then
            vsbEnabled = vsb.Enabled
            hsbEnabled = hsb.Enabled
        End If
        If currentcell.ColumnNumber = 1333 Then
            Dim r As Rectangle = Me.GetCellBounds(currentcell.RowNumber, _
                       currentcell.ColumnNumber)
            cbEdit.Bounds = Me.RectangleToClient(Me.RectangleToScreen(r))
            cbEdit.Focus()
            cbEdit.SelectedItem = Me.Item(currentcell.RowNumber, _
                                currentcell.ColumnNumber).ToString()
            cbEdit.Visible = True
        Else
            ' Lets pending messages run before the row is scrolled into view and the cell bounds
            ' are read.
            Application.DoEvents()

            EnsureRowVisible(Me, currentcell.RowNumber)
            Dim r As Rectangle = Me.GetCellBounds(currentcell.RowNumber, _
                        currentcell.ColumnNumber)
            txtEdit.Bounds = Me.RectangleToClient(Me.RectangleToScreen(r))
            txtEdit.Focus()
            ' On the first entry bEditing is still False, so the TextChanged raised by this load
            ' is ignored and does not write back to the cell.
            txtEdit.Text = Me.Item(currentcell.RowNumber, _
                                currentcell.ColumnNumber).ToString()
            txtEdit.Visible = True
        End If

        vsb.Enabled = False
        hsb.Enabled = False
        bEditing = True
    End Sub

    Private Sub EnsureRowVisible(ByVal grd As DataGrid, ByVal Row As Integer)
        ' vsb.Value is the first visible row. For example, with Value 10 and 8 visible rows, rows
        ' 10 to 17 are shown, and asking for row 20 sets Value to 20.
        Dim RowFirst As Integer = vsb.Value
        Dim RowLast As Integer = vsb.Value + grd.VisibleRowCount - 1
        If Row < RowFirst Or Row > RowLast Then
            vsb.Value = Row
        End If
    End Sub

    Private Sub txtEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEdit.TextChanged
        If bEditing = False Then Exit Sub
        ' Writes to the current cell on every keystroke, after converting through Konv.TxtVoDec.
        Me.Item(CurrentCell.RowNumber, CurrentCell.ColumnNumber) = Konv.TxtVoDec(txtEdit.Text)
    End Sub

    Private Sub txtEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles txtEdit.KeyPress
        If bEditing = False Then Exit Sub
        ' A "*" closes the overlay and passes the char to the owner, not into the cell.
        If e.KeyChar = "*" Then
            e.Handled = True
            OslobodiPole()
            bObrabStisnaChar.Invoke(e.KeyChar)
        ElseIf Kopce.EnterEKakoCharUslovno(e.KeyChar) = True Then
            e.Handled = True
            OslobodiPole()

            ' Records whether the grid should ignore the next Enter keypress after focus returns
            ' to it.
            bFazaNaSlednaOdi = Kopce.UdiraEnterTerseneIEnterNormalen()

            OdiNaSlednaEditabilnaKelija()
            Me.Focus()
        End If
    End Sub

    Private Sub cbEdit_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEdit.SelectedValueChanged
        If bEditing = False Then Exit Sub
        Me.Item(CurrentCell.RowNumber, CurrentCell.ColumnNumber) = cbEdit.SelectedItem
    End Sub

    Private Sub grid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Digits and keys accepted by Kopce.ShortCutZaNatamuE fall through to the editing path
        ' below. Every other key is handled here and ends the handler.
        If e.KeyChar >= "0" AndAlso e.KeyChar <= "9" Then

        ElseIf Kopce.ShortCutZaNatamuE(e.KeyChar) = True Then

        Else
            If Kopce.EnterEKakoChar(e.KeyChar) Then
                ' Consumes the flag set when the text box committed, so one Enter advances the
                ' cell only once.
                If bFazaNaSlednaOdi Then
                    bFazaNaSlednaOdi = False
                Else
                    OdiNaSlednaEditabilnaKelija()
                End If
            ElseIf e.KeyChar = ChrW(27) Then
                bObrabStisnaChar.Invoke(e.KeyChar)
            ElseIf e.KeyChar = "*" Then
                bObrabStisnaChar.Invoke(e.KeyChar)
            End If
            Exit Sub
        End If

        If Kopce.ShortCutZaNatamuRazlicenOdTockaE(e.KeyChar) Then
            bObrabStisnaChar.Invoke(e.KeyChar)
            Exit Sub
        End If


        If MozeDaSeEditiraKelijata() Then
            If bReadOnlyMoj Then
                bObrabStisnaChar.Invoke(e.KeyChar)
                Exit Sub
            End If
            ' Opens the overlay and seeds it with the typed char. For example, typing 7 shows "7"
            ' with the caret after it, so the next digit is appended, and TextChanged writes "7"
            ' into the cell.
            ZafatiPole()
            txtEdit.Text = CStr(e.KeyChar)
            txtEdit.SelectionStart = 1
        Else

            bObrabStisnaChar.Invoke(e.KeyChar)
        End If
    End Sub

    Private Sub txtEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtEdit.KeyDown
        ' Enter commits the cell and advances to the next editable cell. Down and Up only change
        ' rows, staying within 0 to BrojNaRedici-1.
        If Kopce.EnterE(e.KeyCode) Then
            OslobodiPole()

            bFazaNaSlednaOdi = Kopce.UdiraEnterTerseneIEnterNormalen()

            OdiNaSlednaEditabilnaKelija()
            Me.Focus()
        ElseIf e.KeyCode = Keys.Down Then
            OslobodiPole()
            If Me.CurrentRowIndex < (bBrojNaRedici - 1) Then
                Me.CurrentRowIndex += 1
            End If
            Me.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            OslobodiPole()
            If Me.CurrentRowIndex > 0 Then
                Me.CurrentRowIndex -= 1
            End If
            Me.Focus()
        End If
    End Sub

    Public Sub SetGridBackColor(ByVal dg As DataGrid, ByVal color As Color)
        ' Reaches private fields of DataGrid by reflection to replace the brush that paints the
        ' empty area. If either field name is absent, GetField returns Nothing and the call
        ' throws.
        Dim r As Object = GetType(DataGrid).GetField("m_renderer", _
                        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dg)
        r.GetType.GetField("m_brushEmptyBack", _
        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(r, New SolidBrush(color))
    End Sub

    Public Sub SortGrid(ByVal col As Integer)
        Dim DataView As DataView
        Dim Columns As String

        ' Swaps a DataTable source for its DefaultView so the sort string is kept on the bound
        ' view. Any other source type makes the DirectCast throw.
        If TypeOf DataSource Is DataTable Then
            DataSource = DirectCast(DataSource, DataTable).DefaultView
        End If
        DataView = DirectCast(DataSource, DataView)
        Columns = DataView.Table.Columns(col).ColumnName
        ' Repeat calls on the same column toggle the order. For a column named Cena, the calls
        ' give "Cena ASC", then "Cena DESC", then "Cena ASC". A different column always starts
        ' ascending.
        If DataView.Sort = Columns + " ASC" OrElse DataView.Sort = Columns + " DESC" Then
            'obrni go sortiranjeto

            If DataView.Sort.EndsWith("ASC") Then
                DataView.Sort = Columns + " DESC"
            Else
                DataView.Sort = Columns + " ASC"
            End If
        Else
            'sortiraj
            DataView.Sort = Columns + " ASC"

        End If
    End Sub

    Public Property EditabilniKoloni() As Integer()
        Get
            Return bacEditabilniKoloni
        End Get
        Set(ByVal Value As Integer())
            bacEditabilniKoloni = Value
            ' Value must not be Nothing, since its Length is read here.
            bKolkuEditabilni = bacEditabilniKoloni.Length
        End Set
    End Property

    Public Property BrojNaRedici() As Integer
        Get
            Return bBrojNaRedici
        End Get
        Set(ByVal Value As Integer)
            bBrojNaRedici = Value
        End Set
    End Property

    Public Property ReadOnlyMoj() As Boolean
        Get
            Return bReadOnlyMoj
        End Get
        Set(ByVal Value As Boolean)
            bReadOnlyMoj = Value
        End Set
    End Property

    Public Sub PostaviTekPrvaEditabilnaKelija()

        ' Does nothing when no editable columns are set. Otherwise it keeps the row and moves to
        ' the first editable column.
        If bacEditabilniKoloni Is Nothing OrElse _
        bacEditabilniKoloni.Length <= 0 Then

            Exit Sub
        End If
        Me.CurrentCell = New DataGridCell( _
                        Me.CurrentCell.RowNumber, bacEditabilniKoloni(0))
    End Sub
    Public Sub OdiNaSlednaEditabilnaKelija()
        Dim k As Integer
        Dim r As Integer


        k = Me.CurrentCell.ColumnNumber
        r = Me.CurrentCell.RowNumber
        ' Example with editable columns {1, 3, 5}: from column 3 the index is 1, so the move goes
        ' to column 5. From column 5, or from a column not in the list, the move wraps to column 1
        ' on the next row.
        If k >= bacEditabilniKoloni(bKolkuEditabilni - 1) Then
            k = bacEditabilniKoloni(0)
            r = r + 1
        Else
            Dim ind As Integer = Array.IndexOf(bacEditabilniKoloni, k, 0, bKolkuEditabilni)
            If ind < 0 Then
                k = bacEditabilniKoloni(0)
                r = r + 1
            Else
                k = bacEditabilniKoloni(ind + 1)
            End If

        End If
        ' On the last row the wrap stays on that row instead of moving past the end.
        If r >= bBrojNaRedici Then
            r = bBrojNaRedici - 1
        End If
        Me.CurrentCell = New DataGridCell(r, k)
    End Sub

    Private Sub txtEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEdit.LostFocus
        ' The owner's leave handler is optional and gets the current cell.
        If bObrabNapustiPole Is Nothing Then Exit Sub
        bObrabNapustiPole.Invoke(Me.CurrentCell)
    End Sub

    Private Sub txtEdit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEdit.GotFocus
        If bObrabVleziPole Is Nothing Then Exit Sub
        bObrabVleziPole.Invoke(Me.CurrentCell)
    End Sub
End Class
