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
    Friend Class DBMResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("VBForms.DBMResources", GetType(DBMResources).Assembly)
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
        
        Friend Shared ReadOnly Property rsAECConverting() As String
            Get
                Return ResourceManager.GetString("rsAECConverting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsAECConvertWarning() As String
            Get
                Return ResourceManager.GetString("rsAECConvertWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsAECSuccess() As String
            Get
                Return ResourceManager.GetString("rsAECSuccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsAECUnableToConvert() As String
            Get
                Return ResourceManager.GetString("rsAECUnableToConvert", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREAdjusted() As String
            Get
                Return ResourceManager.GetString("rsBREAdjusted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBRECheckingforUpdates() As String
            Get
                Return ResourceManager.GetString("rsBRECheckingforUpdates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREDownloadError() As String
            Get
                Return ResourceManager.GetString("rsBREDownloadError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREDownloading() As String
            Get
                Return ResourceManager.GetString("rsBREDownloading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREErrorChecking() As String
            Get
                Return ResourceManager.GetString("rsBREErrorChecking", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREErrorQueueingLabels() As String
            Get
                Return ResourceManager.GetString("rsBREErrorQueueingLabels", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREForceUpdate() As String
            Get
                Return ResourceManager.GetString("rsBREForceUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREItemsQueued() As String
            Get
                Return ResourceManager.GetString("rsBREItemsQueued", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREItemsUpdated() As String
            Get
                Return ResourceManager.GetString("rsBREItemsUpdated", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBRENoLabels() As String
            Get
                Return ResourceManager.GetString("rsBRENoLabels", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBRENoPriceChanges() As String
            Get
                Return ResourceManager.GetString("rsBRENoPriceChanges", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBRENoUpdateNecessary() As String
            Get
                Return ResourceManager.GetString("rsBRENoUpdateNecessary", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREPromptLabels() As String
            Get
                Return ResourceManager.GetString("rsBREPromptLabels", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREReportSavedAs() As String
            Get
                Return ResourceManager.GetString("rsBREReportSavedAs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBRESuccessUpdatedStore() As String
            Get
                Return ResourceManager.GetString("rsBRESuccessUpdatedStore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREUnabletoDownload() As String
            Get
                Return ResourceManager.GetString("rsBREUnabletoDownload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREUnabletoUpdate() As String
            Get
                Return ResourceManager.GetString("rsBREUnabletoUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREUnabletoUpdateStore() As String
            Get
                Return ResourceManager.GetString("rsBREUnabletoUpdateStore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsBREUpdatePrompt() As String
            Get
                Return ResourceManager.GetString("rsBREUpdatePrompt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsErrorRetrievingVPDUsername() As String
            Get
                Return ResourceManager.GetString("rsErrorRetrievingVPDUsername", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsIngEntConverting() As String
            Get
                Return ResourceManager.GetString("rsIngEntConverting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsIngEntConvertWarning() As String
            Get
                Return ResourceManager.GetString("rsIngEntConvertWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsIngEntSuccess() As String
            Get
                Return ResourceManager.GetString("rsIngEntSuccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsIngEntUnableToConvert() As String
            Get
                Return ResourceManager.GetString("rsIngEntUnableToConvert", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSTLConverting() As String
            Get
                Return ResourceManager.GetString("rsSTLConverting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSTLConvertingWarning() As String
            Get
                Return ResourceManager.GetString("rsSTLConvertingWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSTLDownloading() As String
            Get
                Return ResourceManager.GetString("rsSTLDownloading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSTLSuccessfully() As String
            Get
                Return ResourceManager.GetString("rsSTLSuccessfully", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSTLUnableToConvert() As String
            Get
                Return ResourceManager.GetString("rsSTLUnableToConvert", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSTLUnabletoDownload() As String
            Get
                Return ResourceManager.GetString("rsSTLUnabletoDownload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSuccessfullyCompletedBREUpdate() As String
            Get
                Return ResourceManager.GetString("rsSuccessfullyCompletedBREUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsSuccessfullyCompletedVGPCUpdate() As String
            Get
                Return ResourceManager.GetString("rsSuccessfullyCompletedVGPCUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCAdjusted() As String
            Get
                Return ResourceManager.GetString("rsVGPCAdjusted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCCheckingforUpdates() As String
            Get
                Return ResourceManager.GetString("rsVGPCCheckingforUpdates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCDownloading() As String
            Get
                Return ResourceManager.GetString("rsVGPCDownloading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCErrorChecking() As String
            Get
                Return ResourceManager.GetString("rsVGPCErrorChecking", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCErrorQueueingLabels() As String
            Get
                Return ResourceManager.GetString("rsVGPCErrorQueueingLabels", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCItemsQueued() As String
            Get
                Return ResourceManager.GetString("rsVGPCItemsQueued", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCItemsUpdated() As String
            Get
                Return ResourceManager.GetString("rsVGPCItemsUpdated", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCNoLabels() As String
            Get
                Return ResourceManager.GetString("rsVGPCNoLabels", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCNoUpdateNecessary() As String
            Get
                Return ResourceManager.GetString("rsVGPCNoUpdateNecessary", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCPromptLabels() As String
            Get
                Return ResourceManager.GetString("rsVGPCPromptLabels", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCSuccessUpdatedStore() As String
            Get
                Return ResourceManager.GetString("rsVGPCSuccessUpdatedStore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCUnabletoDownload() As String
            Get
                Return ResourceManager.GetString("rsVGPCUnabletoDownload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCUnabletoUpdate() As String
            Get
                Return ResourceManager.GetString("rsVGPCUnabletoUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCUnabletoUpdateStore() As String
            Get
                Return ResourceManager.GetString("rsVGPCUnabletoUpdateStore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVGPCUpdatePrompt() As String
            Get
                Return ResourceManager.GetString("rsVGPCUpdatePrompt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDCheckingUpdates() As String
            Get
                Return ResourceManager.GetString("rsVPDCheckingUpdates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDConverting() As String
            Get
                Return ResourceManager.GetString("rsVPDConverting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDCovertWarning() As String
            Get
                Return ResourceManager.GetString("rsVPDCovertWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDDatabaseUpToDate() As String
            Get
                Return ResourceManager.GetString("rsVPDDatabaseUpToDate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDDownloading() As String
            Get
                Return ResourceManager.GetString("rsVPDDownloading", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDErrorCheckingUpdates() As String
            Get
                Return ResourceManager.GetString("rsVPDErrorCheckingUpdates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDErrorDeletingDups() As String
            Get
                Return ResourceManager.GetString("rsVPDErrorDeletingDups", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDErrorInserting() As String
            Get
                Return ResourceManager.GetString("rsVPDErrorInserting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDErrorReadingTextFile() As String
            Get
                Return ResourceManager.GetString("rsVPDErrorReadingTextFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDErrorReadingTextFileEmpty() As String
            Get
                Return ResourceManager.GetString("rsVPDErrorReadingTextFileEmpty", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDErrorUpdatingDatabase() As String
            Get
                Return ResourceManager.GetString("rsVPDErrorUpdatingDatabase", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDForceUpdate() As String
            Get
                Return ResourceManager.GetString("rsVPDForceUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDItemsUpdated() As String
            Get
                Return ResourceManager.GetString("rsVPDItemsUpdated", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDNoItems() As String
            Get
                Return ResourceManager.GetString("rsVPDNoItems", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDNoNewItems() As String
            Get
                Return ResourceManager.GetString("rsVPDNoNewItems", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDNoPriceChangesFound() As String
            Get
                Return ResourceManager.GetString("rsVPDNoPriceChangesFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDNoUpdateNecessary() As String
            Get
                Return ResourceManager.GetString("rsVPDNoUpdateNecessary", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDReportSavedAs() As String
            Get
                Return ResourceManager.GetString("rsVPDReportSavedAs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDSuccessfullyCompleted() As String
            Get
                Return ResourceManager.GetString("rsVPDSuccessfullyCompleted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDSuccessfullyUpdatedStore() As String
            Get
                Return ResourceManager.GetString("rsVPDSuccessfullyUpdatedStore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDUnableToConvert() As String
            Get
                Return ResourceManager.GetString("rsVPDUnableToConvert", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDUnabletoDownload() As String
            Get
                Return ResourceManager.GetString("rsVPDUnabletoDownload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property rsVPDUnabletoUpdate() As String
            Get
                Return ResourceManager.GetString("rsVPDUnabletoUpdate", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
