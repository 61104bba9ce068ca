''' <summary>
''' Holds one transaction response as public, mutable fields with no logic, so whatever fills it
''' sets each field directly.
''' </summary>
Public Class PDCXResponse
    Public CmdStatus As String
    Public InvoiceNumber As String
    Public ReferenceNumber As String
    Public Amount As Decimal
    Public AuthCode As String
    Public Token As String
    Public AcqRefData As String
    Public ProcessData As String
    Public PrePaidAccount As String
    Public CardType As String
    ''' <summary>
    ''' Starts as False on a new instance and stays False unless it is set.
    ''' </summary>
    Public HasError As Boolean
    Public Account As String
    Public Balance As Double
    Public TextResponse As String
    Public SequenceNumber As String
    Public PrintData As String
End Class
