' Stand-in for the maker's REnginePathManager assembly (not in this repository, served by no
' registry). Written from its callers: it reads a plain INI file of key=value lines and gives the
' values the licence code reads. Section headers and lines starting with ";" are skipped; a key
' missing from the file reads as "".
Namespace REnginePathManager
    Public Class INIFile
        Private _values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal prmsINIFilePath As String)
            For Each lsLine As String In IO.File.ReadAllLines(prmsINIFilePath)
                lsLine = lsLine.Trim()
                Dim liEquals As Integer = lsLine.IndexOf("="c)
                If liEquals > 0 AndAlso Not lsLine.StartsWith(";") AndAlso Not lsLine.StartsWith("[") Then
                    _values(lsLine.Substring(0, liEquals).Trim()) = lsLine.Substring(liEquals + 1).Trim()
                End If
            Next
        End Sub

        Private Function GetValue(ByVal prmsKey As String) As String
            Dim lsValue As String = ""
            _values.TryGetValue(prmsKey, lsValue)
            Return lsValue
        End Function

        Public ReadOnly Property ApplicationName() As String
            Get
                Return GetValue("ApplicationName")
            End Get
        End Property

        Public ReadOnly Property ApplicationInstallPath() As String
            Get
                Return GetValue("ApplicationInstallPath")
            End Get
        End Property

        Public ReadOnly Property Version() As String
            Get
                Return GetValue("Version")
            End Get
        End Property

        Public ReadOnly Property EssentialPackName() As String
            Get
                Return GetValue("EssentialPackName")
            End Get
        End Property

        Public ReadOnly Property PackInfoXmlPath() As String
            Get
                Return GetValue("PackInfoXmlPath")
            End Get
        End Property

        Public ReadOnly Property OnlineActivationUrl() As String
            Get
                Return GetValue("OnlineActivationUrl")
            End Get
        End Property

        Public ReadOnly Property OfflineActivationUrl() As String
            Get
                Return GetValue("OfflineActivationUrl")
            End Get
        End Property

        Public ReadOnly Property OfflineDeactivationUrl() As String
            Get
                Return GetValue("OfflineDeactivationUrl")
            End Get
        End Property

        Public ReadOnly Property UserInfoLocationonUrl() As String
            Get
                Return GetValue("UserInfoLocationonUrl")
            End Get
        End Property

        Public ReadOnly Property AuthorKeyPath() As String
            Get
                Return GetValue("AuthorKeyPath")
            End Get
        End Property

        Public ReadOnly Property AuthorKeyValue() As String
            Get
                Return GetValue("AuthorKeyValue")
            End Get
        End Property
    End Class
End Namespace
