' Keeps program-wide settings as shared fields with defaults and reads named values from
' Konfig.xml. ZemiKonfig opens the file under PatekaKonfig on every call and returns the inner XML
' of the first element with the requested name. ZemiOsnPodOdKonfig uses it to fill ImePret and
' ImeBazaSpec, reading the file once for each value.
Imports System.Xml
Public Class Konfig
    Public Shared ImePret As String
    Public Shared AdresaPret As String
    Public Shared MestoPret As String
    Public Shared AltRgb1 As Integer
    Public Shared AltRgb2 As Integer
    Public Shared AltRgb3 As Integer
    Public Shared IzmMatPredupredi As String

    Public Shared ImeBazaSpec As String = ""

    Public Shared IzmFinPredupredi As String
    Public Shared DefObrazecPriem As String = ""
    Public Shared SoDialUp As String = ""
    Public Shared MojaOrgEd As String = ""
    Public Shared MojaOrgEd1 As String = ""
    Public Shared RasknPodgSamo As String = ""
    Public Shared PratiPromCenaNaKasa As String = ""

    Public Shared ImeNaDialUp As String = ""
    Public Shared FiscPrn As String = ""
    Public Shared FiscPort As String = "COM1"
    Public Shared FiscPrnDriver As String = ""
    Public Shared SmetkaPrn As String = ""
    Public Shared DraftFaktVis As String = ""
    Public Shared DraftFaktSir As String = ""
    Public Shared DraftSmaYOff As String = ""
    Public Shared NaslovFraOgr As String = ""
    Public Shared NaslovFra1 As String = ""
    Public Shared NaslovFra2 As String = ""
    Public Shared NaslovFra3 As String = ""

    ''' <summary>
    ''' Both the report and screen languages start as MK until something else assigns them.
    ''' </summary>
    Const JazikIzvDef As String = "MK"
    Const JazikEkrDef As String = "MK"
    Public Shared JazikIzv As String = JazikIzvDef
    Public Shared JazikEkr As String = JazikEkrDef

    '''''''''''''''''''''''''''''''''''''
    ''                                 ''
    ''    Zemanje konf vo konfig.xml   ''
    ''                                 ''
    '''''''''''''''''''''''''''''''''''''
    Public Shared Function ZemiKonfig(ByVal sPole As String) As String
        ' The folder and file name are joined by plain concatenation, so PatekaKonfig must end
        ' with a path separator.
        Dim ReadXml As New XmlTextReader(PatekaKonfig & "Konfig.xml")
        Try
            While ReadXml.Read
                ReadXml.MoveToContent()
                ' Only element nodes are matched. If no element has the name, the loop ends and
                ' the function returns Nothing, the default for String.
                If ReadXml.NodeType = XmlNodeType.Element And ReadXml.Name = sPole Then
                    Return (ReadXml.ReadInnerXml())
                End If
            End While
        Finally
            ' Finally closes the reader also after the early Return.
            ReadXml.Close()
        End Try
    End Function

    Public Shared Sub ZemiOsnPodOdKonfig()
        ImePret = ZemiKonfig("IMEPRET")
        ImeBazaSpec = ZemiKonfig("ImeBazaSpec")
    End Sub

End Class
