''' <summary>
''' Groups string constants for record-navigation directions; iDB exists because a VB structure
''' needs an instance member.
''' </summary>
Public Structure DviziBaza
    Dim iDB As Short

    Public Const Napred As String = "Sleden"
    Public Const Nazad As String = "Prethoden"
    Public Const Ednakvo As String = "Tocen"
    Public Const NapredEdnakvo As String = "SledenEdnakov"

End Structure
