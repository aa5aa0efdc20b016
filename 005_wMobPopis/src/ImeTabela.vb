''' <summary>
''' Holds the string constant KatArt; iIT exists because VB structures need an instance member.
''' </summary>
Public Structure ImeTabela
    Dim iIT As Short
    Public Const KatArt As String = "KatArt"
End Structure
