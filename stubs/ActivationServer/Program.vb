Imports System.Net
Imports System.Text

' Stand-in for the online activation web service that both wizards call (IsOnlineActivated). It is
' a licence server, so it refuses every request: it serves HTTP on 127.0.0.1 at the port given as
' its argument and answers each request with the 4-character message key "1003", which the wizards
' show through GetString ("The activation server refused this request."). It never answers with a
' response code. Each request it refuses is printed. It runs until it is stopped.
Module Program
    Private Const REFUSAL_KEY As String = "1003"

    Sub Main(ByVal args As String())
        Dim lobjListener As New HttpListener
        lobjListener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        lobjListener.Start()
        Console.WriteLine("Activation stand-in listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim lobjContext As HttpListenerContext = lobjListener.GetContext()
            Console.WriteLine("Refused " & lobjContext.Request.RawUrl)
            Dim lbytAnswer As Byte() = Encoding.ASCII.GetBytes(REFUSAL_KEY)
            lobjContext.Response.ContentLength64 = lbytAnswer.Length
            lobjContext.Response.OutputStream.Write(lbytAnswer, 0, lbytAnswer.Length)
            lobjContext.Response.Close()
        Loop
    End Sub
End Module
