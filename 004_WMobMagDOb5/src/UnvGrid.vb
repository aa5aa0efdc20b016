' Adds a text-box column style, bound to data column IdKolona and titled through ResNasi.UslDaj,
' to a DataGrid table style.
Imports System.Windows.Forms

Public Class UnvGrid

    Public Shared Sub DodajStilKolona(ByVal IdKolona As String, _
                                        ByVal NaslovKolona As String, _
                                        ByVal SirinaKolona As Integer, _
                                        ByVal NasRasporedKoloni As DataGridTableStyle)

        Dim TextKol As New DataGridTextBoxColumn
        With TextKol
            .MappingName = IdKolona
            .HeaderText = ResNasi.UslDaj(NaslovKolona)
            .Width = SirinaKolona
        End With
        ' Columns show in the order they are added.
        NasRasporedKoloni.GridColumnStyles.Add(TextKol)

    End Sub
End Class
