' Stand-in for EPOSCore's installer (setup.exe in EPOSCoreInstall.zip, which the launcher downloads,
' unzips and starts when EPOSCore is not installed). It copies the EPOSCore stand-in from the
' EPOSCore folder beside it into QuasaNex/EPOSCore in the user's home folder, nothing more.
Imports System.IO

Module Setup

    Sub Main()
        ' The launcher names the setup with Windows' "\" separators, which Mono keeps in the path.
        Dim Source As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location.Replace("\"c, "/"c)), "EPOSCore")
        Dim Target As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "QuasaNex", "EPOSCore")
        Directory.CreateDirectory(Target)
        For Each SourceFile As String In Directory.GetFiles(Source)
            File.Copy(SourceFile, Path.Combine(Target, Path.GetFileName(SourceFile)), True)
        Next
        Console.WriteLine("EPOSCore was installed in " & Target)
    End Sub
End Module
