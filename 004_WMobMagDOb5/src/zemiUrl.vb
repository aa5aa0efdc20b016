' Reads service addresses from an XML file named WebServiceUrl.ini in the executing assembly's
' folder. Each property re-reads and parses the file on every access; nothing is cached. Both
' readers take one root child's first text value and trim it. Any failure, such as a missing file,
' bad XML, an index past the children, or a child whose first node has no Value, is caught.
' GetWebServiceUrl then falls back to a fixed local default for index 0 and "" otherwise, while
' GetFtpServer returns "".
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Xml
Imports System.IO

Public Class zemiUrl
    Private bTekURL As String

    ''' <summary>
    ''' Server selects the root child by position, counting every child node including XML comments.
    ''' Index 0 and any other index resolve the same way.
    ''' </summary>
    Public Shared Function GetWebServiceUrl(Optional ByVal Server As Integer = 0) As String
        Try
            Dim path As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim fn As String = path & "\WebServiceUrl.ini"

            Dim myStream As New System.IO.FileStream(fn, _
                    System.IO.FileMode.Open)

            Dim myXmlTextReader As New System.Xml.XmlTextReader(myStream)
            ' With no resolver, external DTDs and entities referenced by the file are not fetched.
            myXmlTextReader.XmlResolver = Nothing

            Dim myXmlDocument As New System.Xml.XmlDocument()
            Try
                myXmlDocument.Load(myXmlTextReader)
                myXmlTextReader = Nothing
            Finally
                myStream.Close()
            End Try

            Dim root As XmlNode = myXmlDocument.DocumentElement
            Dim wUrl As String
            If Server = 0 Then
                wUrl = root.ChildNodes.Item(0).ChildNodes.Item(0).Value.Trim
            Else
                wUrl = root.ChildNodes(Server).ChildNodes(0).Value.Trim
            End If

            myXmlDocument = Nothing
            Return wUrl
        Catch ex As Exception
            ' Only the default index has a fallback address; callers of other indexes must handle
            ' an empty result.
            Return If(Server = 0, _
                    "http://localhost/wmobsrv/wMobService.asmx", "")
        End Try
    End Function
    ''' <summary>
    ''' Looks up the root's child element named ftpServer by name rather than position. Any failure
    ''' leaves vRes as "".
    ''' </summary>
    Public Shared Function GetFtpServer() As String
        Dim vRes As String = ""
        Try
            Dim path As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim fn As String = path & "\WebServiceUrl.ini"

            Dim myStream As New System.IO.FileStream(fn, _
                    System.IO.FileMode.Open)

            Dim myXmlTextReader As New System.Xml.XmlTextReader(myStream)
            myXmlTextReader.XmlResolver = Nothing

            Dim myXmlDocument As New System.Xml.XmlDocument()
            Try
                myXmlDocument.Load(myXmlTextReader)
                myXmlTextReader = Nothing
            Finally
                myStream.Close()
            End Try

            Dim root As XmlNode = myXmlDocument.DocumentElement
            vRes = root.Item("ftpServer").ChildNodes.Item(0).Value.Trim
            myXmlDocument = Nothing

        Catch ex As Exception

        End Try
        Return vRes
    End Function

    Public Shared ReadOnly Property webServiceUrl() As String
        Get
            Return GetWebServiceUrl()
        End Get
    End Property

    Public Shared ReadOnly Property webServiceUrl1() As String
        Get
            Return GetWebServiceUrl(1)
        End Get
    End Property

    Public Shared ReadOnly Property webServiceUrl2() As String
        Get
            Return GetWebServiceUrl(2)
        End Get
    End Property

    Public Shared ReadOnly Property ftpServer() As String
        Get
            Return GetFtpServer()
        End Get
    End Property
End Class
