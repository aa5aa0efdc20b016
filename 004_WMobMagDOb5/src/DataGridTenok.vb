''' <summary>
''' A DataGrid whose rows sort by the column whose header is right-clicked. A repeat right-click on
''' the same header reverses the order.
''' </summary>
Public Class DataGridTenok
    Inherits System.Windows.Forms.DataGrid
    ''' <summary>
    ''' Set only when the right button goes down on a column header. MouseUp sorts only while it is
    ''' set, so both press and release must land on a header.
    ''' </summary>
    Private bStegnalNaKolona As Boolean

    Private Sub NasDataGrid_MouseDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim MyGrid As DataGrid
        Dim MyHitTestInfo As DataGrid.HitTestInfo

        ' Притисок на десно копче на глушчето?
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Френиег кон текуштиот контролен елемент (DataGrid)
            MyGrid = CType(sender, DataGrid)

            ' Да, ги врака координатите според левиот кот горе на DataGridot
            MyHitTestInfo = MyGrid.HitTest(e.X, e.Y)

            ' Дали однесувањето е на колона?
            If MyHitTestInfo.Type = DataGrid.HitTestType.ColumnHeader Then
                bStegnalNaKolona = True
            End If
        End If
    End Sub

    Private Sub NasDataGrid_MouseUp(ByVal sender As Object, _
               ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim MyGrid As DataGrid
        Dim MyHitTestInfo As DataGrid.HitTestInfo
        Dim MyDataView As DataView


        ' Да го подигнело десното трипче
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Not bStegnalNaKolona Then Exit Sub
            ' This is cleared before the second hit test, so a release off the header cancels the
            ' click and does not carry over to the next one.
            bStegnalNaKolona = False
            ' Френиег кон текуштиот контролен елемент (DataGrid)
            MyGrid = CType(sender, DataGrid)

            ' Да, ги врака координатите според левиот кот горе на DataGridot
            MyHitTestInfo = MyGrid.HitTest(e.X, e.Y)

            ' Дали однесувањето е на колона?
            If MyHitTestInfo.Type = DataGrid.HitTestType.ColumnHeader Then
                ' Да, наоѓа кое име е на колоната
                Dim MyDataSource As DataTable
                Dim SortString As String

                ' Што е извориниот DataSet
                MyDataSource = CType(MyGrid.DataSource, DataTable)

                ' Вади на кое име одговара та колона (округла вредност)
                SortString = TableStyles(0).GridColumnStyles(MyHitTestInfo.Column).MappingName

                ' Прави промена ако таа е со се, на опадачки ред, на голема/мала забелешка!
                MyDataView = MyDataSource.DefaultView
                ' An exact match means the last sort was ascending on this column, so "Cena"
                ' becomes "Cena DESC". Anything else, including "Cena DESC" or another column,
                ' starts ascending.
                If MyDataView.Sort = SortString Then
                    MyDataView.Sort = SortString & " DESC"
                Else
                    MyDataView.Sort = SortString
                End If
            End If
        End If
    End Sub

End Class
