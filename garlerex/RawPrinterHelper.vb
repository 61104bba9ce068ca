Imports System.Runtime.InteropServices

'Sends raw bytes (printer command languages such as ESC/POS or label commands) straight to a
'printer queue through the Windows spooler, bypassing the printer driver's rendering.
Public Class RawPrinterHelper

    ''' <summary>
    ''' Declared as a class, so passing it to StartDocPrinter with In marshals a pointer to a
    ''' sequential Unicode struct, which matches the W entry point; pOutputFile left Nothing sends
    ''' the job to the queue instead of a file.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Class DOCINFO
        Public pDocName As String
        Public pOutputFile As String
        ''' <summary>
        ''' "RAW" tells the spooler to pass the bytes through unchanged.
        ''' </summary>
        Public pDataType As String
    End Class

    ''' <summary>
    ''' hPrinter receives the queue handle; IntPtr.Zero for pd opens the printer with its default
    ''' settings.
    ''' </summary>
    <DllImport("winspool.drv", EntryPoint:="OpenPrinterW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function OpenPrinter(szPrinter As String, ByRef hPrinter As IntPtr, pd As IntPtr) As Boolean
    End Function
    <DllImport("winspool.drv", EntryPoint:="ClosePrinter", SetLastError:=True)>
    Private Shared Function ClosePrinter(hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.drv", EntryPoint:="StartDocPrinterW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function StartDocPrinter(hPrinter As IntPtr, level As Integer, <[In]> di As DOCINFO) As Boolean
    End Function
    <DllImport("winspool.drv", EntryPoint:="EndDocPrinter", SetLastError:=True)>
    Private Shared Function EndDocPrinter(hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.drv", EntryPoint:="StartPagePrinter", SetLastError:=True)>
    Private Shared Function StartPagePrinter(hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.drv", EntryPoint:="EndPagePrinter", SetLastError:=True)>
    Private Shared Function EndPagePrinter(hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.drv", EntryPoint:="WritePrinter", SetLastError:=True)>
    Private Shared Function WritePrinter(hPrinter As IntPtr, pBytes As IntPtr, dwCount As Integer, ByRef dwWritten As Integer) As Boolean
    End Function

    'sends the string's characters, one byte each, to the printer as one RAW job.  Returns true when all were written
    Public Shared Function SendStringToPrinter(szPrinterName As String, szString As String) As Boolean
        Dim hPrinter As IntPtr
        Dim di As New DOCINFO
        Dim dwWritten As Integer = 0
        Dim bSuccess As Boolean = False
        di.pDocName = "Raw Document"
        di.pDataType = "RAW"
        ' Copies the string into unmanaged memory as ANSI bytes, one per character in a
        ' single-byte code page, so szString.Length serves as the byte count below.
        Dim pBytes As IntPtr = Marshal.StringToCoTaskMemAnsi(szString)
        ' Each Start step runs only after the one before it succeeded, and each End or Close
        ' undoes only what was opened, in reverse order.
        If OpenPrinter(szPrinterName.Normalize(), hPrinter, IntPtr.Zero) Then
            If StartDocPrinter(hPrinter, 1, di) Then
                If StartPagePrinter(hPrinter) Then
                    ' A call that succeeds but writes fewer bytes than the string has characters
                    ' still counts as failure.
                    bSuccess = WritePrinter(hPrinter, pBytes, szString.Length, dwWritten) AndAlso dwWritten = szString.Length
                    EndPagePrinter(hPrinter)
                End If
                EndDocPrinter(hPrinter)
            End If
            ClosePrinter(hPrinter)
        End If
        ' Runs on every path, including a failed OpenPrinter, because the buffer is allocated
        ' before the printer is opened.
        Marshal.FreeCoTaskMem(pBytes)
        ' False covers a failed open, document start, page start or write alike, and callers
        ' cannot tell these apart.
        Return bSuccess
    End Function

End Class
