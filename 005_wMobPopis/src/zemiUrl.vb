''' <summary>
''' Reads addresses from the XML file WebServiceUrl.ini beside the executing assembly, reparsing it
''' on every call. GetWebServiceUrl takes the root's first child's first text node and falls back to
''' a fixed localhost address. GetFtpServer reads the root's ftpServer element and yields an empty
''' string on failure.
''' </summary>
Public Class zemiUrl

    Public Shared Function GetWebServiceUrl() As String
        Dim Url As String
        Try
            ' Location gives the assembly path, so the settings file is found next to the DLL,
            ' not in the current directory.
            Dim sPathExe As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Dim sIniFile As String = sPathExe + "\WebServiceUrl.ini"

            Dim fs As System.IO.FileStream
            fs = New System.IO.FileStream(sIniFile, IO.FileMode.Open)
            Dim trXMLReader As System.Xml.XmlTextReader
            trXMLReader = New System.Xml.XmlTextReader(fs)
            Dim doc As System.Xml.XmlDocument
            doc = New System.Xml.XmlDocument
            Try
                doc.Load(trXMLReader)
            Finally
                fs.Close()
            End Try
            trXMLReader = Nothing
            Dim nodo As System.Xml.XmlNode
            nodo = doc.DocumentElement()

            ' Position-based: if the first child's first node is an element or comment, Value is
            ' Nothing and Trim throws, sending control to the fallback.
            Url = nodo.ChildNodes.Item(0).ChildNodes.Item(0).Value.Trim : doc = Nothing
            Return Url

        Catch ex As Exception
            ' A missing file, bad XML or missing node all end here rather than propagating.
            Return "http://localhost/wmobsrv/wMobService.asmx"

        End Try

    End Function

    Public Shared Function GetFtpServer() As String

        Dim Url As String = ""
        Try
            Dim sPathExe As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Dim sIniFile As String = sPathExe + "\WebServiceUrl.ini"

            Dim fs As System.IO.FileStream
            fs = New System.IO.FileStream(sIniFile, IO.FileMode.Open)
            Dim trXMLReader As System.Xml.XmlTextReader
            trXMLReader = New System.Xml.XmlTextReader(fs)
            Dim doc As System.Xml.XmlDocument
            doc = New System.Xml.XmlDocument
            Try
                doc.Load(trXMLReader)
            Finally
                fs.Close()
            End Try
            trXMLReader = Nothing
            Dim nodo As System.Xml.XmlNode
            nodo = doc.DocumentElement()

            ' The indexer finds the first child element named ftpServer; if none exists it is
            ' Nothing, the access throws and Url stays empty.
            Url = nodo("ftpServer").ChildNodes(0).Value.Trim : doc = Nothing
        Catch ex As Exception

        End Try
        Return Url
    End Function

    Public Shared ReadOnly Property ftpServer() As String
        Get
            ' No caching: each read reopens and parses the file.
            Return GetFtpServer()
        End Get
    End Property

End Class
