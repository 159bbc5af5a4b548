Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh copy of the example's sample install for each test, loaded the way the example loads it.
''' </summary>
Module TestInstall
    Public ReadOnly TestsFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' A port other than 0 takes the place of the sample's activation port in the copied INI.
    ''' </summary>
    Public Function OpenInstall(ByVal prmsLicenceFile As String, Optional ByVal prmiActivationPort As Integer = 0) As License
        Dim lsFolder As String = Path.Combine(Path.GetTempPath(), "rengine-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(lsFolder, "SampleApp"))
        For Each lsFile As String In Directory.GetFiles(Path.Combine(TestsFolder, "SampleApp"))
            File.Copy(lsFile, Path.Combine(lsFolder, "SampleApp", Path.GetFileName(lsFile)))
        Next
        Dim lsINI As String = File.ReadAllText(Path.Combine(TestsFolder, "SampleApp.ini"))
        If prmiActivationPort <> 0 Then lsINI = lsINI.Replace("127.0.0.1:8731", "127.0.0.1:" & prmiActivationPort)
        File.WriteAllText(Path.Combine(lsFolder, "SampleApp.ini"), lsINI)
        File.Copy(Path.Combine(TestsFolder, "REngineStringsManager.dll"), Path.Combine(lsFolder, "REngineStringsManager.dll"))
        Environment.CurrentDirectory = lsFolder
        Return ReopenInstall(prmsLicenceFile)
    End Function

    ''' <summary>
    ''' Reads the licence file of the current install again, as the next start of the program would.
    ''' </summary>
    Public Function ReopenInstall(ByVal prmsLicenceFile As String) As License
        Return New License("SampleApp.ini", "SampleApp/" & prmsLicenceFile, "SampleApp/Session.xml")
    End Function

    Public Function FreePort() As Integer
        Dim lobjListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        lobjListener.Start()
        FreePort = CType(lobjListener.LocalEndpoint, Net.IPEndPoint).Port
        lobjListener.Stop()
    End Function

    Public Function Find(Of T As Control)(ByVal prmForm As Form, ByVal prmsName As String) As T
        Return CType(prmForm.Controls.Find(prmsName, True)(0), T)
    End Function

    Public Sub Click(ByVal prmForm As Form, ByVal prmsButton As String)
        Find(Of Button)(prmForm, prmsButton).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Posts a key press to the focused control as Mono's keyboard driver does, so that it goes
    ''' through the form's key preview and dialog keys as a typed key would.
    ''' </summary>
    Public Sub PressKey(ByVal prmForm As Form, ByVal prmKey As Keys)
        Dim lobjXplatUI As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim lobjMsg As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.Msg")
        Dim lobjPostMessage As MethodInfo = lobjXplatUI.GetMethod("PostMessage", BindingFlags.NonPublic Or BindingFlags.Static, Nothing, {GetType(IntPtr), lobjMsg, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        lobjPostMessage.Invoke(Nothing, {prmForm.ActiveControl.Handle, [Enum].ToObject(lobjMsg, &H100), New IntPtr(prmKey), New IntPtr(1)})
        Application.DoEvents()
    End Sub
End Module

''' <summary>
''' Answers every message box that opens while it lives, with the button whose caption is Answer
''' (else the first), and keeps each box's text (Mono's MessageBoxForm holds it in msgbox_text). It
''' runs inside the message box's own modal loop.
''' </summary>
Public Class MsgBoxAnswerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As String
    Private ReadOnly _answered As New HashSet(Of Form)
    Private WithEvents _timer As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal prmsAnswer As String = "Yes")
        Answer = prmsAnswer
        _timer.Start()
    End Sub

    Private Sub AnswerOpenBoxes(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        For Each lobjForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If lobjForm.GetType().Name = "MessageBoxForm" AndAlso _answered.Add(lobjForm) Then
                Messages.Add(CStr(lobjForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lobjForm)))
                Dim lobjButtons As List(Of Button) = lobjForm.Controls.OfType(Of Button)().ToList()
                Dim lobjButton As Button = lobjButtons.FirstOrDefault(Function(b) b.Text = Answer)
                If lobjButton Is Nothing Then lobjButton = lobjButtons(0)
                lobjButton.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
