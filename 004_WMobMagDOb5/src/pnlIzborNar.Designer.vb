Partial Class pnlIzborNar

    Private WithEvents cmdZemiNaracka As OpstButtonLok
    Private WithEvents cmdZemiDok As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok
    Private WithEvents txtTekOE As OpstParLblTxt
    Private WithEvents txtPrevoznik As OpstBrzPrev
    Private WithEvents txtSifraDok As OpstParLblTxt
    Private WithEvents cmdBrisiDok As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok
    Private WithEvents cmdRecover As OpstButtonLok
    Private WithEvents chkOnLineDoc As CheckBox
    Private WithEvents chkOnLineArt As CheckBox
    Private WithEvents chkOnLineReuse As CheckBox
    Private WithEvents chkOptimArt As CheckBox
    Private WithEvents txtKomint As OpstBrzKom

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Text = ""

    End Sub

End Class
