' Stand-in for the vendor's licence server (LicenseServer/check_trial.ashx, checkTrial.ashx and
' mark_purchased.ashx). It always refuses: every answer is a CheckTrialMessage with ok False and
' daysLeft 0. Run: mono LicenseServer.exe PORT, and start the program with
' http_proxy=http://127.0.0.1:PORT so its requests come here.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Web.Script.Serialization

Module LicenseServer

    ' Same public fields as the program's CheckTrialMessage.
    Public Class CheckTrialMessage
        Public ok As Boolean
        Public email As String
        Public daysLeft As Integer
        Public trial_year As Integer
        Public trial_month As Integer
        Public trial_day As Integer
        Public errMsg As String
    End Class

    Sub Main(ByVal args As String())
        Dim port As Integer = CInt(args(0))
        ' Requests arrive in proxy form ("POST http://host/path HTTP/1.1"), which HttpListener
        ' turns away, so this answers plain HTTP/1.0 on a loopback socket.
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Licence server stand-in listening on 127.0.0.1:" & port)
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Answer(client.GetStream())
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Function ReadLine(ByVal s As Stream) As String
        Dim line As New List(Of Byte)
        Do
            Dim c As Integer = s.ReadByte()
            If c < 0 OrElse c = 10 Then Exit Do
            If c <> 13 Then line.Add(CByte(c))
        Loop
        Return Encoding.ASCII.GetString(line.ToArray())
    End Function

    Private Sub Answer(ByVal s As NetworkStream)
        Dim requestLine As String() = ReadLine(s).Split(" "c)
        Dim length As Integer = 0
        Dim expectContinue As Boolean = False
        Do
            Dim header As String = ReadLine(s)
            If header = "" Then Exit Do
            Dim colon As Integer = header.IndexOf(":"c)
            If colon < 0 Then Continue Do
            Dim name As String = header.Substring(0, colon).Trim()
            Dim value As String = header.Substring(colon + 1).Trim()
            If String.Equals(name, "Content-Length", StringComparison.OrdinalIgnoreCase) Then length = CInt(value)
            If String.Equals(name, "Expect", StringComparison.OrdinalIgnoreCase) Then expectContinue = value.StartsWith("100")
        Loop
        If expectContinue Then Send(s, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)

        Dim body(length - 1) As Byte
        Dim read As Integer = 0
        While read < length
            Dim n As Integer = s.Read(body, read, length - read)
            If n = 0 Then Exit While
            read += n
        End While

        Dim path As String = If(requestLine.Length > 1, requestLine(1), "")
        If path.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then path = New Uri(path).AbsolutePath
        path = path.Split("?"c)(0)

        Dim status As String = "404 Not Found"
        Dim content As String = ""
        If requestLine(0) = "POST" AndAlso (path.EndsWith("check_trial.ashx", StringComparison.OrdinalIgnoreCase) OrElse
                                            path.EndsWith("checkTrial.ashx", StringComparison.OrdinalIgnoreCase) OrElse
                                            path.EndsWith("mark_purchased.ashx", StringComparison.OrdinalIgnoreCase)) Then
            Dim serializer As New JavaScriptSerializer()
            Dim m As CheckTrialMessage = Nothing
            Try
                m = serializer.Deserialize(Of CheckTrialMessage)(Encoding.UTF8.GetString(body, 0, read))
            Catch ex As Exception
            End Try
            If m Is Nothing Then m = New CheckTrialMessage
            m.ok = False
            m.daysLeft = 0
            status = "200 OK"
            content = serializer.Serialize(m)
        End If

        Dim bytes As Byte() = Encoding.UTF8.GetBytes(content)
        Send(s, "HTTP/1.0 " & status & vbCrLf &
                "Content-Type: application/json; charset=utf-8" & vbCrLf &
                "Content-Length: " & bytes.Length & vbCrLf &
                "Connection: close" & vbCrLf & vbCrLf)
        s.Write(bytes, 0, bytes.Length)
        Console.WriteLine(String.Join(" ", requestLine) & " -> " & status)
    End Sub

    Private Sub Send(ByVal s As Stream, ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
        s.Write(bytes, 0, bytes.Length)
    End Sub

End Module
