''' <summary>
''' Defines shared integer constants for the heights, widths and offsets of screen elements. The
''' class holds no state, and its empty constructor does nothing.
''' </summary>
Public Class KonfTek

#Region " Dimenzii "

    Public Const VisinaTabCel As Integer = 272
    Public Const VisinaTabSkraten As Integer = 280

    Public Const LblPorX As Integer = 196
    Public Const LblPorSirina As Integer = 35
    Public Const LblPorOdDolu As Integer = 52

    Public Const PrvCmdOdDolu As Integer = 80
    Public Const PrvCmdOdLevo As Integer = 6
    Public Const SledenCmdOdLevo As Integer = 6
    Public Const CmdVisina As Integer = 22

    Public Const CmdSirina As Integer = 55

#End Region

    Public Sub New()
    End Sub

End Class
