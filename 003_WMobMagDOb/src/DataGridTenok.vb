''' <summary>
''' A DataGrid that sorts its bound DataTable's default view when the left button is pressed and
''' released over column headers. MouseDown only sets a flag when the press lands on a header.
''' MouseUp acts only if that flag is set and the release also lands on a header, then toggles the
''' sort on that column.
''' </summary>
Public Class DataGridTenok
    Inherits System.Windows.Forms.DataGrid

    Private bStegnalNaKolona As Boolean

    Private Sub NasDataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If e.Button = MouseButtons.Left Then
            Dim Info As DataGrid.HitTestInfo
            Dim Mreza As DataGrid = CType(sender, DataGrid)
            Info = Mreza.HitTest(e.X, e.Y)
            If Info.Type = DataGrid.HitTestType.ColumnHeader Then
                bStegnalNaKolona = True
            End If
        End If
    End Sub

    Private Sub NasDataGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If e.Button = MouseButtons.Left AndAlso bStegnalNaKolona Then
            ' The flag is cleared before the hit test, so a release away from the headers still
            ' ends the gesture.
            bStegnalNaKolona = False
            Dim Info As DataGrid.HitTestInfo
            Dim Mreza As DataGrid = CType(sender, DataGrid)
            Info = Mreza.HitTest(e.X, e.Y)
            If Info.Type = DataGrid.HitTestType.ColumnHeader Then
                Dim ImeKolona As String
                Dim Tabela As DataTable = CType(Mreza.DataSource, DataTable)
                ImeKolona = TableStyles(0).GridColumnStyles(Info.Column).MappingName
                Dim Pogled As DataView = Tabela.DefaultView
                ' For example, a sort of exactly "Kolic" becomes "Kolic DESC". Any other sort,
                ' including "Kolic DESC", becomes "Kolic" (ascending).
                If Pogled.Sort = ImeKolona Then
                    Pogled.Sort = ImeKolona & " DESC"
                Else
                    Pogled.Sort = ImeKolona
                End If
            End If
        End If
    End Sub
End Class
