' Stand-in for the maker's REngineSkinsManager assembly (not in this repository, served by no
' registry). Both wizards only create it with the application name and set the two skin paths;
' nothing else is called, so it only holds those paths.
Public Class SkinManager
    Public Sub New(ByVal prmsApplicationName As String)
    End Sub

    Public Property SkinFolder As String
    Public Property SkinXmlPath As String
End Class
