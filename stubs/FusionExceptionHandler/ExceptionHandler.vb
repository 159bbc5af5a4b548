' Stand-in for the maker's FusionExceptionHandler assembly (not in this repository, served by no
' registry). Written from its one caller, LicenseUtils: it appends a dated entry to the named file
' in the log folder REngineLogs under the user's local application data folder
' (~/.local/share/REngineLogs under Mono).
Public Class ExceptionHandler
    Private Shared ReadOnly LogFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "REngineLogs")

    Public Sub LogException(ByVal prmException As Exception, ByVal prmsLogFileName As String, ByVal prmsSource As String, ByVal prmsExtra As String)
        IO.Directory.CreateDirectory(LogFolder)
        IO.File.AppendAllText(IO.Path.Combine(LogFolder, prmsLogFileName), _
            DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & prmsSource & " " & prmsExtra & Environment.NewLine & _
            prmException.ToString() & Environment.NewLine & Environment.NewLine)
    End Sub
End Class
