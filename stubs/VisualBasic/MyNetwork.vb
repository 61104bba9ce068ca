' Stand-in for one member of Visual Basic's run-time library that fails under Mono: the
' DownloadFile overload with showUI, whose progress window (MyProgressDialog) throws
' NullReferenceException while it is built. Linked into the VB parts that call it (VendorClasses, VBForms), it
' gives My.Computer.Network a Network whose DownloadFile does the same transfer without that
' window, into a destination folder it makes as on Windows (Mono's own takes the part before the
' last "/" of a path written with "" for the folder); every other member is Visual Basic's own.
Imports Microsoft.VisualBasic.Devices

Namespace My

    Partial Friend Class MyComputer
        Private ReadOnly DownloadNetwork As New MonoNetwork

        Public Shadows ReadOnly Property Network As MonoNetwork
            Get
                Return DownloadNetwork
            End Get
        End Property
    End Class

    Friend Class MonoNetwork
        Inherits Network

        Public Overloads Sub DownloadFile(address As String, destinationFileName As String, userName As String, password As String,
                                          showUI As Boolean, connectionTimeout As Integer, overwrite As Boolean)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(destinationFileName.Replace("\"c, IO.Path.DirectorySeparatorChar)))
            MyBase.DownloadFile(address, destinationFileName, userName, password, False, connectionTimeout, overwrite)
        End Sub
    End Class

End Namespace
