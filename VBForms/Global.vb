''' <summary>
''' The launcher's and the tool screens' shared state: the store database connection, the server
''' settings, the enterprise settings, the licence, the icon, and the store-transfer screens' working
''' values (the transfer being built, the lookup form and the current page of found items).
''' </summary>
Public Module [Global]
    Public GConn As System.Data.SqlClient.SqlConnection
    Public Settings As AppSettings
    Public myEnterpriseSettings As ClientsCOM.EnterpriseSettings
    Public myLicense As eposl.License
    Public myIcon As System.Drawing.Icon

    'Store transfers
    Public myST As CorpPOCO.StoreTransfer
    Public FLookup As frmLookup
    Public fList As frmList
    Public dsItems As DataSet
    Public SQLItems As String
    Public RecordCount As Integer
    ' frmList pages by 20 rows.
    Public NumRecordsToShow As Integer = 20
End Module
