' Reads and writes two server settings, an IP address and a remote flag, stored as child elements
' of a ServerSettings element in the XML file named by ServerXml. ServerXml must be set to an
' existing file before ParseServerXML or SaveServerXml, or both return False. ParseServerXML
' copies element text into the properties. SaveServerXml writes the current property values back
' and adds elements that are missing. Both report failure through a False result rather than an
' exception.
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports REnginePathManager
Imports System.Runtime.InteropServices

Public Class ServerSettings


#Region "Variables"
    Dim _lsIpAddress As String
    Dim _lbIsRemote As Boolean
    Dim _lsServerXml As String

    Private _ipAdd As IPAddress

#End Region

#Region "Properties"
    Public Property ServerXml() As String
        Get
            Return _lsServerXml
        End Get
        Set(ByVal value As String)
            _lsServerXml = value
        End Set
    End Property


    Public Property IPAddress() As String
        Get
            Return _lsIpAddress
        End Get

        Set(ByVal value As String)
            _lsIpAddress = value
        End Set
    End Property

    Public Property IsRemote() As Boolean
        Get
            Return _lbIsRemote
        End Get

        Set(ByVal value As Boolean)
            _lbIsRemote = value
        End Set
    End Property
#End Region

    Private Const CLASSNAME As String = "ServerSettings"

    ''' <summary>
    ''' Shared by the parse and save methods, and cleared in their Finally blocks so no document
    ''' stays loaded between calls.
    ''' </summary>
    Dim lObjxmlDoc As XmlDocument = Nothing
    Dim lsXpath As String = Nothing

    Public Function ParseServerXML() As Boolean
        Try
            ParseServerXML = False
            ' With the non-short-circuit And, File.Exists is still evaluated on an empty path; it
            ' returns False there instead of throwing.
            If Not String.IsNullOrEmpty(_lsServerXml) And File.Exists(_lsServerXml) Then
                lObjxmlDoc = New XmlDocument
                lObjxmlDoc.XmlResolver = Nothing
                lObjxmlDoc.Load(_lsServerXml)

                If lObjxmlDoc Is Nothing Then
                    Exit Function
                End If

                lsXpath = "//" & "ServerSettings"

                _lsIpAddress = ParseNode(lObjxmlDoc, lsXpath, "BelrivoServerIP")
                ' Boolean.Parse throws on "NA" or non-boolean text, making the method return
                ' False. The IP address has already been assigned by then.
                _lbIsRemote = Boolean.Parse(ParseNode(lObjxmlDoc, lsXpath, "RemoteServer"))

                ParseServerXML = True

            Else

                ' Caught just below, so the caller only sees False.
                Throw New FileNotFoundException("Please Specify server xml")
            End If
        Catch ex As Exception
            ParseServerXML = False
        Finally
            lObjxmlDoc = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The path begins with "//", so the search covers the whole document even though it starts
    ''' from the root element. Returns the first child's value, normally the element's text, and
    ''' "NA" when the element is missing or empty or the lookup throws.
    ''' </summary>
    Private Function ParseNode(ByRef prmsXmlDoc As XmlDocument, ByRef prmsXpath As String, ByRef prmsAttribute As String)
        Try
            Dim lXmlNode As XmlNode

            lXmlNode = prmsXmlDoc.DocumentElement.SelectSingleNode(prmsXpath & "/" & prmsAttribute)
            If (lXmlNode IsNot Nothing) Then
                If (lXmlNode.FirstChild IsNot Nothing) Then
                    ParseNode = lXmlNode.FirstChild.Value
                Else
                    ParseNode = "NA"
                End If
            Else
                ParseNode = "NA"
            End If
        Catch ex As Exception
            ParseNode = "NA"
        End Try

    End Function


    Public Function ValidateIPAddress(ByRef ipaddr As String) As Boolean
        Dim ipPattern As String = "^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$"
        Dim ipExp As New System.Text.RegularExpressions.Regex(ipPattern, _
        System.Text.RegularExpressions.RegexOptions.ExplicitCapture Or _
        System.Text.RegularExpressions.RegexOptions.Compiled Or _
        System.Text.RegularExpressions.RegexOptions.Singleline)
        ValidateIPAddress = ipExp.IsMatch(ipaddr)
    End Function

    ''' <summary>
    ''' Returns False without writing when ServerXml is empty or the file does not exist.
    ''' </summary>
    Public Function SaveServerXml() As Boolean

        Try

            If Not String.IsNullOrEmpty(_lsServerXml) And File.Exists(_lsServerXml) Then
                lObjxmlDoc = New XmlDocument
                lObjxmlDoc.XmlResolver = Nothing

                lObjxmlDoc.Load(_lsServerXml)

                lsXpath = "//" & "ServerSettings"

                'Save Server IP
                UpdateDocumentNode(lObjxmlDoc, lsXpath, "BelrivoServerIP", _lsIpAddress)

                'Save Remote Flag
                UpdateDocumentNode(lObjxmlDoc, lsXpath, "RemoteServer", _lbIsRemote.ToString)

                ' Overwrites the source file in place; elements other than the two updated ones
                ' are written back as loaded.
                lObjxmlDoc.Save(_lsServerXml)

                Return True
            End If

        Catch ex As Exception

            Return False

        Finally
            lObjxmlDoc = Nothing
        End Try

        Return False

    End Function

    Public Function UpdateDocumentNode(ByRef prmXmlDoc As XmlDocument, ByRef prmsXpath As String, ByRef prmsAttribute As String, ByRef prmsValue As String) As Boolean
        Try
            Dim lXmlNode As XmlNode

            'get the node by the xPath
            lXmlNode = prmXmlDoc.DocumentElement.SelectSingleNode(prmsXpath & "/" & prmsAttribute)

            If (lXmlNode IsNot Nothing) Then
                ' Setting InnerText replaces all existing children with a single text node.
                lXmlNode.InnerText = prmsValue
                UpdateDocumentNode = True
            Else
                'Add node if not defined
                lXmlNode = prmXmlDoc.CreateNode(XmlNodeType.Element, "", prmsAttribute, "")
                lXmlNode.AppendChild(prmXmlDoc.CreateTextNode(prmsValue))
                prmXmlDoc.DocumentElement.AppendChild(lXmlNode)
                UpdateDocumentNode = True
            End If
        Catch ex As Exception
            UpdateDocumentNode = False
        End Try
    End Function
End Class
