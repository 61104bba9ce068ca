Imports System.IO

''' <summary>
''' The documents shown by the desktop's "open this document" stand-in (stubs/Desktop), which the test
''' command preloads.
''' </summary>
Friend Module Desktop

    ''' <summary>
    ''' Waits until Document shows in the stand-in's viewer window, then closes that window.
    ''' </summary>
    Friend Function Opened(Document As String) As Boolean
        For i As Integer = 1 To 100
            For Each Proc As String In Directory.GetDirectories("/proc")
                Dim Args As String()
                Try
                    Args = File.ReadAllText(Path.Combine(Proc, "cmdline")).Split(ChrW(0))
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                    Continue For
                End Try
                If Args(0) = "xmessage" AndAlso Args.Where(Function(a) a.StartsWith("/")).Any(Function(a) Path.GetFullPath(a) = Path.GetFullPath(Document.Replace("\", "/"))) Then
                    Process.GetProcessById(CInt(Path.GetFileName(Proc))).Kill()
                    Return True
                End If
            Next
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function
End Module
