Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class ClassResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FenvoTiaLegacy.ClassResources", GetType(ClassResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property rsBackupDirInvalidChangeToDefault() As String
            Get
                Return ResourceManager.GetString("rsBackupDirInvalidChangeToDefault", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsBrowserCouldNotBeStarted() As String
            Get
                Return ResourceManager.GetString("rsBrowserCouldNotBeStarted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsCouldNotConfirmBackupDir() As String
            Get
                Return ResourceManager.GetString("rsCouldNotConfirmBackupDir", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsCouldNotDownloadCrystal() As String
            Get
                Return ResourceManager.GetString("rsCouldNotDownloadCrystal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsCouldNotDownloadEPOSCore() As String
            Get
                Return ResourceManager.GetString("rsCouldNotDownloadEPOSCore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsCouldNotDownloadSQLEXP() As String
            Get
                Return ResourceManager.GetString("rsCouldNotDownloadSQLEXP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsDatabaseNotFound() As String
            Get
                Return ResourceManager.GetString("rsDatabaseNotFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsEPOSCoreInstallWillBeLaunchedRunManuallyAt() As String
            Get
                Return ResourceManager.GetString("rsEPOSCoreInstallWillBeLaunchedRunManuallyAt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsEPOSCoreWillBeInstalledMustRestart() As String
            Get
                Return ResourceManager.GetString("rsEPOSCoreWillBeInstalledMustRestart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsError() As String
            Get
                Return ResourceManager.GetString("rsError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsErrorCreatingDatabase() As String
            Get
                Return ResourceManager.GetString("rsErrorCreatingDatabase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsErrorCreatingLicenseTables() As String
            Get
                Return ResourceManager.GetString("rsErrorCreatingLicenseTables", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsErrorDecompressingEPOSCore() As String
            Get
                Return ResourceManager.GetString("rsErrorDecompressingEPOSCore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsErrorDeterminingWIndowsVersion() As String
            Get
                Return ResourceManager.GetString("rsErrorDeterminingWIndowsVersion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsErrorEPOSCoreFileNotFound() As String
            Get
                Return ResourceManager.GetString("rsErrorEPOSCoreFileNotFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsInvalidUserTypeDefaultCashier() As String
            Get
                Return ResourceManager.GetString("rsInvalidUserTypeDefaultCashier", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsIsEPOSCoreInstalled() As String
            Get
                Return ResourceManager.GetString("rsIsEPOSCoreInstalled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsNoBackupDirChangeToDefault() As String
            Get
                Return ResourceManager.GetString("rsNoBackupDirChangeToDefault", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsPasswordExpired() As String
            Get
                Return ResourceManager.GetString("rsPasswordExpired", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsPleaseBrowseToEPOSFile() As String
            Get
                Return ResourceManager.GetString("rsPleaseBrowseToEPOSFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsPromptInstallDatabase() As String
            Get
                Return ResourceManager.GetString("rsPromptInstallDatabase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsPromptSelectNewServer() As String
            Get
                Return ResourceManager.GetString("rsPromptSelectNewServer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsRequireAdministratorToCompleteSetup() As String
            Get
                Return ResourceManager.GetString("rsRequireAdministratorToCompleteSetup", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsRequireAdministratorToSelectServer() As String
            Get
                Return ResourceManager.GetString("rsRequireAdministratorToSelectServer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsRequireAdminToInstallDatabase() As String
            Get
                Return ResourceManager.GetString("rsRequireAdminToInstallDatabase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsSelectSettings() As String
            Get
                Return ResourceManager.GetString("rsSelectSettings", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsServer() As String
            Get
                Return ResourceManager.GetString("rsServer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsServerDownInstructions() As String
            Get
                Return ResourceManager.GetString("rsServerDownInstructions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsServerIsInvalid() As String
            Get
                Return ResourceManager.GetString("rsServerIsInvalid", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsServerSetupError() As String
            Get
                Return ResourceManager.GetString("rsServerSetupError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsSettingsError() As String
            Get
                Return ResourceManager.GetString("rsSettingsError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsSpecifyServer() As String
            Get
                Return ResourceManager.GetString("rsSpecifyServer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsUpdateAvailable() As String
            Get
                Return ResourceManager.GetString("rsUpdateAvailable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsUserExists() As String
            Get
                Return ResourceManager.GetString("rsUserExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsUserSaveError() As String
            Get
                Return ResourceManager.GetString("rsUserSaveError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsVB6FileNotFoundBrowse() As String
            Get
                Return ResourceManager.GetString("rsVB6FileNotFoundBrowse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property rsVB6PointedToUpdateFile() As String
            Get
                Return ResourceManager.GetString("rsVB6PointedToUpdateFile", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
