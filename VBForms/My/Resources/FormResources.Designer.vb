Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class FormResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FenvoTiaLegacy.FormResources", GetType(FormResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property NeedToInstallCrystal() As String
            Get
                Return ResourceManager.GetString("NeedToInstallCrystal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsAccountSuccessfullyCreated() As String
            Get
                Return ResourceManager.GetString("rsAccountSuccessfullyCreated", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsAccountSuccessfullyDeleted() As String
            Get
                Return ResourceManager.GetString("rsAccountSuccessfullyDeleted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsAdminAccountSuccessfullyCreated() As String
            Get
                Return ResourceManager.GetString("rsAdminAccountSuccessfullyCreated", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsAdminCreatedLoginNow() As String
            Get
                Return ResourceManager.GetString("rsAdminCreatedLoginNow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBackupSuccessful() As String
            Get
                Return ResourceManager.GetString("rsBackupSuccessful", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBackupUnsuccessful() As String
            Get
                Return ResourceManager.GetString("rsBackupUnsuccessful", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBackupUnsuccessfulContinue() As String
            Get
                Return ResourceManager.GetString("rsBackupUnsuccessfulContinue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsCannotUpdateEPOSCore() As String
            Get
                Return ResourceManager.GetString("rsCannotUpdateEPOSCore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsConfirmServerInstall() As String
            Get
                Return ResourceManager.GetString("rsConfirmServerInstall", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsContinue() As String
            Get
                Return ResourceManager.GetString("rsContinue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsCouldNotConfirmDirChangeAnyway() As String
            Get
                Return ResourceManager.GetString("rsCouldNotConfirmDirChangeAnyway", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsDatabaseErrorCouldNotConfirmFile() As String
            Get
                Return ResourceManager.GetString("rsDatabaseErrorCouldNotConfirmFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsDatabaseMissingNoInstall() As String
            Get
                Return ResourceManager.GetString("rsDatabaseMissingNoInstall", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsDatabaseNotPresent() As String
            Get
                Return ResourceManager.GetString("rsDatabaseNotPresent", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsDEKNotFound() As String
            Get
                Return ResourceManager.GetString("rsDEKNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsDSIClientNotInstalledCantContinue() As String
            Get
                Return ResourceManager.GetString("rsDSIClientNotInstalledCantContinue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsEntryCannotBeNegative() As String
            Get
                Return ResourceManager.GetString("rsEntryCannotBeNegative", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsEntryTooHigh() As String
            Get
                Return ResourceManager.GetString("rsEntryTooHigh", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsEntryTooLow() As String
            Get
                Return ResourceManager.GetString("rsEntryTooLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsErrorCreatingAccount() As String
            Get
                Return ResourceManager.GetString("rsErrorCreatingAccount", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsErrorDeletingAccount() As String
            Get
                Return ResourceManager.GetString("rsErrorDeletingAccount", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsErrorGettingMessages() As String
            Get
                Return ResourceManager.GetString("rsErrorGettingMessages", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsFileNotFoundOnServer() As String
            Get
                Return ResourceManager.GetString("rsFileNotFoundOnServer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsIncompatibleEPOSVersion() As String
            Get
                Return ResourceManager.GetString("rsIncompatibleEPOSVersion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsInvalidBackupLocation() As String
            Get
                Return ResourceManager.GetString("rsInvalidBackupLocation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsInvalidEntry() As String
            Get
                Return ResourceManager.GetString("rsInvalidEntry", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsInvalidHostName() As String
            Get
                Return ResourceManager.GetString("rsInvalidHostName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsInvalidUserNameorPassword() As String
            Get
                Return ResourceManager.GetString("rsInvalidUserNameorPassword", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsMustBeDatabaseAdmin() As String
            Get
                Return ResourceManager.GetString("rsMustBeDatabaseAdmin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsNoServerSelected() As String
            Get
                Return ResourceManager.GetString("rsNoServerSelected", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsNoServersFound() As String
            Get
                Return ResourceManager.GetString("rsNoServersFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsRequireAdminForDatabaseAccessManagement() As String
            Get
                Return ResourceManager.GetString("rsRequireAdminForDatabaseAccessManagement", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsRequireAdminForLoginToolsMenu() As String
            Get
                Return ResourceManager.GetString("rsRequireAdminForLoginToolsMenu", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsRequireAdminForUserMaintenance() As String
            Get
                Return ResourceManager.GetString("rsRequireAdminForUserMaintenance", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsRequireAdministratorToInstallCrystal() As String
            Get
                Return ResourceManager.GetString("rsRequireAdministratorToInstallCrystal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsRequireAdminToChangeSettings() As String
            Get
                Return ResourceManager.GetString("rsRequireAdminToChangeSettings", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsRestoreFailed() As String
            Get
                Return ResourceManager.GetString("rsRestoreFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsRestoreSuccessful() As String
            Get
                Return ResourceManager.GetString("rsRestoreSuccessful", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSelectABackupDirectory() As String
            Get
                Return ResourceManager.GetString("rsSelectABackupDirectory", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsServerConnectionFailed() As String
            Get
                Return ResourceManager.GetString("rsServerConnectionFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSeverNotValid() As String
            Get
                Return ResourceManager.GetString("rsSeverNotValid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSoftwareUpdateRequiredNeedAdministrator() As String
            Get
                Return ResourceManager.GetString("rsSoftwareUpdateRequiredNeedAdministrator", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSQLServerInstallFailed() As String
            Get
                Return ResourceManager.GetString("rsSQLServerInstallFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSQLWillInstall() As String
            Get
                Return ResourceManager.GetString("rsSQLWillInstall", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSystemWillAttemptBackup() As String
            Get
                Return ResourceManager.GetString("rsSystemWillAttemptBackup", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsTooManyDecimalPlaces() As String
            Get
                Return ResourceManager.GetString("rsTooManyDecimalPlaces", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsUpdateAvailable() As String
            Get
                Return ResourceManager.GetString("rsUpdateAvailable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVerifoneInitFailed() As String
            Get
                Return ResourceManager.GetString("rsVerifoneInitFailed", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
