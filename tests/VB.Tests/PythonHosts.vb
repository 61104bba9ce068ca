Imports System.Net.Sockets

''' <summary>
''' Starts the stand-ins that run on Debian's python3 (FTP, HTTP, mail, LeadsOnline) for the test fixtures.
''' </summary>
Friend Module PythonHosts

    ''' <summary>
    ''' Starts python3 with Arguments, adds it to Hosts (which the fixture stops) and waits until it listens on Port.
    ''' </summary>
    Friend Sub StartPython(Hosts As List(Of Process), Port As Integer, Arguments As String)
        Hosts.Add(Process.Start(New ProcessStartInfo("/usr/bin/python3", Arguments) With {.UseShellExecute = False, .RedirectStandardError = True}))
        Hosts.Last().BeginErrorReadLine()
        For i As Integer = 1 To 100
            Try
                Using Client As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("Stand-in did not start: python3 " & Arguments)
    End Sub
End Module
