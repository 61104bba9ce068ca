Imports System.Globalization
Imports System.IO

''' <summary>
''' Runs card transactions on the Datacap controls: credit and debit on the EMV control, gift cards
''' (PrePaid) on the PDCX control, each created once by ProgId. Every method builds the control's
''' XML request (TStream) from its arguments and the properties below, and reads the control's reply
''' (RStream) into a PDCXResponse. A failure to reach the control comes back as CmdStatus "Error" with
''' HasError set and the reason in TextResponse.
''' </summary>
Public Class DSIPDCXWrapper
    Public Const EMVProgId As String = "DSIEMVX.DSIEMVXCtrl.1"
    Public Const PDCXProgId As String = "DSIPDCX.DSIPDCXCtrl.1"

    Public Property MerchantID As String
    Public Property SecureDevice As String
    ''' <summary>The PIN pad's COM port number.</summary>
    Public Property ComPort As Integer?
    ''' <summary>Credit hosts for the EMV control, "host1; host2".</summary>
    Public Property CreditHostList As String
    Public Property HostOrIP As String
    ''' <summary>When set, each request and reply is appended to LogFile.</summary>
    Public Property Logging As Boolean
    Public Property LogFile As String
    ''' <summary>Gift hosts for the PDCX control, "host1; host2".</summary>
    Public Property GiftHostList As String

    Private myEMV As Object
    Private myPDCX As Object

    Public Function EMVSale(MerchantID As String, LaneID As String, InvoiceNo As Integer, PartialAuth As String, Amount As Decimal, Manual As Boolean, OperatorID As String, SequenceNo As String) As PDCXResponse
        Dim t = EMVTransaction("EMVSale", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, SequenceNo)
        t.Add(<PartialAuth><%= If(String.Equals(PartialAuth, "True", StringComparison.OrdinalIgnoreCase), "Allow", "Disallow") %></PartialAuth>)
        Return Send(t, False)
    End Function

    ''' <summary>A return never asks for partial authorization.</summary>
    Public Function EMVReturn(MerchantID As String, LaneID As String, InvoiceNo As Integer, PartialAuth As String, Amount As Decimal, Manual As Boolean, OperatorID As String, SequenceNo As String) As PDCXResponse
        Return Send(EMVTransaction("EMVReturn", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, SequenceNo), False)
    End Function

    Public Function EMVVoidSale(MerchantID As String, LaneID As String, InvoiceNo As Integer, Amount As Decimal, Manual As Boolean, OperatorID As String, SequenceNo As String, ProcessData As String, AuthCode As String, AcqRefData As String, RecordNo As String, RefNo As String) As PDCXResponse
        Return Send(EMVVoid("EMVVoidSale", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, SequenceNo, ProcessData, AuthCode, AcqRefData, RecordNo, RefNo), False)
    End Function

    Public Function EMVVoidReturn(MerchantID As String, LaneID As String, InvoiceNo As Integer, Amount As Decimal, Manual As Boolean, OperatorID As String, SequenceNo As String, ProcessData As String, AuthCode As String, AcqRefData As String, RecordNo As String, RefNo As String) As PDCXResponse
        Return Send(EMVVoid("EMVVoidReturn", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, SequenceNo, ProcessData, AuthCode, AcqRefData, RecordNo, RefNo), False)
    End Function

    ''' <summary>
    ''' With partial authorization the host may approve less than the amount (the card's balance);
    ''' without it, a sale over the balance is declined (NoNSFSale).
    ''' </summary>
    Public Function PrePaidSale(MerchantID As String, LaneID As String, InvoiceNo As Integer, PartialAuth As String, Amount As Decimal, Manual As Boolean, OperatorID As String) As PDCXResponse
        Dim TranCode = If(String.Equals(PartialAuth, "True", StringComparison.OrdinalIgnoreCase), "Sale", "NoNSFSale")
        Return Send(PrePaidTransaction(TranCode, MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, InvoiceNo.ToString(), Nothing, Nothing), True)
    End Function

    Public Function PrePaidBalance(MerchantID As String, LaneID As String, InvoiceNo As Integer, PartialAuth As String, Amount As Decimal, Manual As Boolean, OperatorID As String) As PDCXResponse
        Return Send(PrePaidTransaction("Balance", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, InvoiceNo.ToString(), Nothing, Nothing), True)
    End Function

    Public Function PrePaidReload(MerchantID As String, LaneID As String, InvoiceNo As Integer, PartialAuth As String, Amount As Decimal, Manual As Boolean, OperatorID As String) As PDCXResponse
        Return Send(PrePaidTransaction("Reload", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, InvoiceNo.ToString(), Nothing, Nothing), True)
    End Function

    Public Function PrePaidIssue(MerchantID As String, LaneID As String, InvoiceNo As Integer, PartialAuth As String, Amount As Decimal, Manual As Boolean, OperatorID As String, RefNo As String) As PDCXResponse
        Return Send(PrePaidTransaction("Issue", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, RefNo, Nothing, Nothing), True)
    End Function

    ''' <summary>
    ''' A void names the original by its reference number and auth code. An empty Account has the
    ''' card read again on the pad.
    ''' </summary>
    Public Function PrePaidVoidSale(MerchantID As String, LaneID As String, InvoiceNo As Integer, AuthCode As String, RefNo As String, Amount As Decimal, Manual As Boolean, OperatorID As String, Account As String) As PDCXResponse
        Return Send(PrePaidTransaction("VoidSale", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, RefNo, AuthCode, Account), True)
    End Function

    Public Function PrePaidVoidIssue(MerchantID As String, LaneID As String, InvoiceNo As Integer, AuthCode As String, RefNo As String, Amount As Decimal, Manual As Boolean, OperatorID As String, Account As String) As PDCXResponse
        Return Send(PrePaidTransaction("VoidIssue", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, RefNo, AuthCode, Account), True)
    End Function

    Public Function PrePaidVoidReload(MerchantID As String, LaneID As String, InvoiceNo As Integer, AuthCode As String, RefNo As String, Amount As Decimal, Manual As Boolean, OperatorID As String, Account As String) As PDCXResponse
        Return Send(PrePaidTransaction("VoidReload", MerchantID, LaneID, InvoiceNo, Amount, Manual, OperatorID, RefNo, AuthCode, Account), True)
    End Function

    ''' <summary>
    ''' The fields every EMV request carries. The card is read on the pad, or keyed at its prompt
    ''' when Manual is set.
    ''' </summary>
    Private Function EMVTransaction(TranCode As String, pMerchantID As String, LaneID As String, InvoiceNo As Integer, Amount As Decimal, Manual As Boolean, OperatorID As String, SequenceNo As String) As XElement
        Dim t = <Transaction>
                    <MerchantID><%= If(String.IsNullOrEmpty(pMerchantID), MerchantID, pMerchantID) %></MerchantID>
                    <LaneID><%= LaneID %></LaneID>
                    <TranCode><%= TranCode %></TranCode>
                    <SecureDevice><%= SecureDevice %></SecureDevice>
                    <ComPort><%= ComPort %></ComPort>
                    <HostOrIP><%= HostOrIP %></HostOrIP>
                    <InvoiceNo><%= InvoiceNo %></InvoiceNo>
                    <RefNo><%= InvoiceNo %></RefNo>
                    <Amount>
                        <Purchase><%= Amount.ToString("0.00", CultureInfo.InvariantCulture) %></Purchase>
                    </Amount>
                    <OperatorID><%= OperatorID %></OperatorID>
                    <SequenceNo><%= SequenceNo %></SequenceNo>
                    <RecordNo>RecordNumberRequested</RecordNo>
                    <Frequency>OneTime</Frequency>
                </Transaction>
        If Manual Then t.Add(<Account><AcctNo>Prompt</AcctNo></Account>)
        Return t
    End Function

    ''' <summary>An EMV void carries the original approval's data in place of a card.</summary>
    Private Function EMVVoid(TranCode As String, pMerchantID As String, LaneID As String, InvoiceNo As Integer, Amount As Decimal, Manual As Boolean, OperatorID As String, SequenceNo As String, ProcessData As String, AuthCode As String, AcqRefData As String, RecordNo As String, RefNo As String) As XElement
        Dim t = EMVTransaction(TranCode, pMerchantID, LaneID, InvoiceNo, Amount, False, OperatorID, SequenceNo)
        t.<RefNo>.Value = If(RefNo, "")
        t.<RecordNo>.Value = If(RecordNo, "")
        t.Add(<TranInfo><AuthCode><%= AuthCode %></AuthCode></TranInfo>,
              <AcqRefData><%= AcqRefData %></AcqRefData>,
              <ProcessData><%= ProcessData %></ProcessData>)
        Return t
    End Function

    Private Function PrePaidTransaction(TranCode As String, pMerchantID As String, LaneID As String, InvoiceNo As Integer, Amount As Decimal, Manual As Boolean, OperatorID As String, RefNo As String, AuthCode As String, Account As String) As XElement
        Dim t = <Transaction>
                    <MerchantID><%= If(String.IsNullOrEmpty(pMerchantID), MerchantID, pMerchantID) %></MerchantID>
                    <LaneID><%= LaneID %></LaneID>
                    <TranType>PrePaid</TranType>
                    <TranCode><%= TranCode %></TranCode>
                    <SecureDevice><%= SecureDevice %></SecureDevice>
                    <ComPort><%= ComPort %></ComPort>
                    <InvoiceNo><%= InvoiceNo %></InvoiceNo>
                    <RefNo><%= RefNo %></RefNo>
                    <Account>
                        <AcctNo><%= If(Not String.IsNullOrEmpty(Account), Account, If(Manual, "Prompt", "SecureDevice")) %></AcctNo>
                    </Account>
                    <Amount>
                        <Purchase><%= Amount.ToString("0.00", CultureInfo.InvariantCulture) %></Purchase>
                    </Amount>
                    <OperatorID><%= OperatorID %></OperatorID>
                </Transaction>
        If AuthCode IsNot Nothing Then t.Add(<TranInfo><AuthCode><%= AuthCode %></AuthCode></TranInfo>)
        Return t
    End Function

    ''' <summary>
    ''' Hands the request to the control and reads its reply. The control is created on first use and
    ''' given its host list: the credit hosts for EMV, the gift hosts for PrePaid.
    ''' </summary>
    Private Function Send(Transaction As XElement, PrePaid As Boolean) As PDCXResponse
        Dim Command = New XElement("TStream", Transaction).ToString()
        Dim Reply As String = Nothing
        Dim Response As PDCXResponse
        Try
            If PrePaid Then
                If myPDCX Is Nothing Then
                    myPDCX = CreateObject(PDCXProgId)
                    myPDCX.ServerIPConfig(GiftHostList, 0)
                End If
                Reply = myPDCX.ProcessTransaction(Command, 0, "", "")
            Else
                If myEMV Is Nothing Then
                    myEMV = CreateObject(EMVProgId)
                    myEMV.ServerIPConfig(CreditHostList, 0)
                End If
                Reply = myEMV.ProcessTransaction(Command)
            End If
            Response = ReadReply(XElement.Parse(Reply), PrePaid)
        Catch ex As Exception
            Response = New PDCXResponse With {.CmdStatus = "Error", .HasError = True, .TextResponse = ex.Message}
        End Try
        ' A log that cannot be written leaves the transaction's result as it is.
        If Logging AndAlso Not String.IsNullOrEmpty(LogFile) Then
            Try
                File.AppendAllText(LogFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf & Command & vbCrLf & If(Reply, Response.TextResponse) & vbCrLf)
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
        End If
        Return Response
    End Function

    Private Function ReadReply(Reply As XElement, PrePaid As Boolean) As PDCXResponse
        Dim Tran = Reply.<TranResponse>
        Dim r As New PDCXResponse
        r.CmdStatus = Reply.<CmdResponse>.<CmdStatus>.Value
        r.HasError = String.Equals(r.CmdStatus, "Error", StringComparison.OrdinalIgnoreCase)
        r.TextResponse = Reply.<CmdResponse>.<TextResponse>.Value
        r.SequenceNumber = Reply.<CmdResponse>.<SequenceNo>.Value
        r.InvoiceNumber = Tran.<InvoiceNo>.Value
        r.ReferenceNumber = Tran.<RefNo>.Value
        r.Amount = Decimal.Parse(If(Tran.<Amount>.<Authorize>.Value, If(Tran.<Amount>.<Purchase>.Value, "0")), CultureInfo.InvariantCulture)
        r.Balance = Double.Parse(If(Tran.<Amount>.<Balance>.Value, "0"), CultureInfo.InvariantCulture)
        r.AuthCode = Tran.<AuthCode>.Value
        r.Token = Tran.<RecordNo>.Value
        r.AcqRefData = Tran.<AcqRefData>.Value
        r.ProcessData = Tran.<ProcessData>.Value
        r.CardType = Tran.<CardType>.Value
        r.Account = Tran.<AcctNo>.Value
        If PrePaid Then r.PrePaidAccount = r.Account
        If Reply.<PrintData>.Any() Then r.PrintData = String.Join(vbCrLf, Reply.<PrintData>.Elements().Select(Function(l) l.Value))
        Return r
    End Function
End Class
