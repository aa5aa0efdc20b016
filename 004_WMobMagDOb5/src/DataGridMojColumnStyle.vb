''' <summary>
''' A DataGrid text-box column style that carries per-column metadata alongside the grid it belongs
''' to. DataGridIfc.DodajKolonaGrid creates one for each ImeId element of the XML description and
''' fills in its fields: the mapped ImeId, sum flag, code, current and start formulas, running-total
''' flag and source column, start-value flag, type code, numeric kind, format string and column
''' index. The constructor keeps only the grid reference. The four properties are plain get and set
''' wrappers over their private fields.
''' </summary>
Public Class DataGridMojColumnStyle
    Inherits System.Windows.Forms.DataGridTextBoxColumn

    Public ImeId As String = ""
    Public DaliSuma As String = "N"
    Public Kod As String = ""
    Public FormulaTek As String = ""
    Public FormulaNaPocSost As String = ""
    Public RTotal As String = ""
    Public OrigPoleZaRTotal As String = ""
    Public PocVr As String = ""

    Private bKolonaVoGridot As Integer
    Private bKojTipPodatoci As String = "S"
    Private bKojTipNumeric As String = "B"
    Private bFormatStr As String = ""

    Private GridCel As NasDataGrid

    Sub New(ByVal DaliEditabilno As Boolean, ByVal VoGrid As NasDataGrid, ByVal DviziDesnoNaEnter As Boolean, ByVal TugaSifraOpis As String)
        MyBase.New()
        GridCel = VoGrid
    End Sub

    Public Property KolonaVoGridot() As Integer
        Get
            KolonaVoGridot = bKolonaVoGridot
        End Get
        Set(ByVal Value As Integer)
            bKolonaVoGridot = Value
        End Set
    End Property

    Public Property KojTipPodatoci() As String
        Get
            KojTipPodatoci = bKojTipPodatoci
        End Get
        Set(ByVal Value As String)
            bKojTipPodatoci = Value
        End Set
    End Property

    Public Property KojTipNumeric() As String
        Get
            KojTipNumeric = bKojTipNumeric
        End Get
        Set(ByVal Value As String)
            bKojTipNumeric = Value
        End Set
    End Property

    Public Property FormatStr() As String
        Get
            FormatStr = bFormatStr
        End Get
        Set(ByVal Value As String)
            bFormatStr = Value
        End Set
    End Property


End Class
