''' <summary>
''' Declares a delegate taking a control and returning a control.
''' </summary>
Public Class OpstCtrlDekl
    Public Delegate Function SlednaKontrola(ByVal OdKontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control

End Class
