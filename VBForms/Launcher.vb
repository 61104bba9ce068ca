''' <summary>
''' The launcher's start: server settings and databases, the licence, the enterprise settings, the
''' Crystal runtime, the EPOSCore version (backup first, then update), and finally EPOSCore itself,
''' which gets the launch request; the launcher then ends.
''' </summary>
Public Module Launcher

    Public Sub Main()
        Application.EnableVisualStyles()

        AppFunctions.LoadIcon()
        Settings = New AppSettings
        If Not Settings.Load() Then Return

        If Not LoadLicense() Then Return

        myEnterpriseSettings = New ClientsCOM.EnterpriseSettings

        If Not CheckCrystal() Then Return

        If Not CheckEPOSCoreVersion() Then Return

        AppFunctions.StartVB6(Settings.VB6Path, myEnterpriseSettings.StoreServerComputer <> "")
    End Sub

    ''' <summary>
    ''' Loads the licence from the licence database on the store's server; without a valid one the
    ''' launcher says so and stops.
    ''' </summary>
    Public Function LoadLicense() As Boolean
        Dim Message As String = ""
        myLicense = eposl.License.Load(Settings.DatabaseServerName, Message)
        If myLicense Is Nothing Then
            MsgBox("No valid licence was found on " & Settings.DatabaseServerName & " (" & Message & ")." & vbCrLf & "FenvoTia cannot start.", MsgBoxStyle.Critical, "FenvoTia")
            Return False
        End If
        Return True
    End Function

    Private Function CheckCrystal() As Boolean
        If AppFunctions.TestCrystal() Then Return True

        If ComputerUser.IsAdministrator = False Then
            If MsgBox(My.Resources.FormResources.rsRequireAdministratorToInstallCrystal, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then AppFunctions.RestartElevated()
            Return False
        End If

        MsgBox(My.Resources.FormResources.NeedToInstallCrystal)
        Return AppFunctions.InstallCrystal()
    End Function

    ''' <summary>
    ''' Compares the installed EPOSCore with this launcher. An older EPOSCore is updated from the
    ''' EPOSCORE folder beside the launcher after a backup of the store database; a newer one cannot
    ''' be run by this launcher.
    ''' </summary>
    Public Function CheckEPOSCoreVersion() As Boolean
        Select Case AppFunctions.CheckVB6Version(Settings.VB6Path)
            Case "Update"
                MsgBox(My.Resources.FormResources.rsUpdateAvailable)
                If ComputerUser.IsAdministrator = False Then
                    If MsgBox(My.Resources.FormResources.rsSoftwareUpdateRequiredNeedAdministrator, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then AppFunctions.RestartElevated()
                    Return False
                End If

                MsgBox(My.Resources.FormResources.rsSystemWillAttemptBackup)
                Dim BackedUp As Boolean
                Try
                    BackedUp = DatabaseServer.BackupDatabase(Settings.BackupDirectory, False)
                Catch ex As Exception
                    BackedUp = False
                End Try
                If BackedUp Then
                    MsgBox(My.Resources.FormResources.rsBackupSuccessful)
                ElseIf MsgBox(My.Resources.FormResources.rsBackupUnsuccessfulContinue, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    MsgBox(My.Resources.FormResources.rsBackupUnsuccessful)
                    Return False
                End If

                If Not AppFunctions.UpdateVB6(Application.StartupPath & "\EPOSCORE\") Then
                    MsgBox(My.Resources.FormResources.rsCannotUpdateEPOSCore)
                    Return False
                End If
                Return True

            Case "Incompatible"
                MsgBox(My.Resources.FormResources.rsIncompatibleEPOSVersion)
                Return False

            Case Else
                Return True
        End Select
    End Function

End Module
