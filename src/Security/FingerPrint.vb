Imports System.Security.Cryptography
Imports System.Text

Namespace Security
    ''' <summary>
    ''' Identifies this machine to the licence server: a SHA-256 of machine facts that stay the same
    ''' between runs.
    ''' </summary>
    Public Class FingerPrint
        Public Shared Function Value() As String
            Dim facts As String = String.Join("|", Environment.MachineName, Environment.ProcessorCount,
                                              Environment.OSVersion.Platform, Environment.Is64BitOperatingSystem,
                                              Environment.UserDomainName)
            Using sha As SHA256 = SHA256.Create()
                Dim hashBytes As Byte() = sha.ComputeHash(Encoding.UTF8.GetBytes(facts))
                Dim s As New StringBuilder
                For i As Integer = 0 To 15
                    s.AppendFormat("{0:X2}", hashBytes(i))
                Next
                Return s.ToString
            End Using
        End Function
    End Class
End Namespace
