Imports System.IO
Imports Xunit

''' <summary>
''' The card terminal wrapper against the Datacap stand-in (stubs/Datacap), which the wrapper finds
''' by ProgId. The pad reads the card named by DATACAP_CARD or DATACAP_GIFT_CARD; each test uses its
''' own card, because the stand-in keeps cards' state for the whole run.
''' </summary>
Public Class DSIPDCXWrapperTests
    ''' <summary>A wrapper set up as CardProcessor.EMVX sets up its two.</summary>
    Private Shared Function Terminal() As DSIPDCXWrapper.DSIPDCXWrapper
        Return New DSIPDCXWrapper.DSIPDCXWrapper With {.MerchantID = "M1001", .SecureDevice = "EMV_VX805", .ComPort = 1,
            .CreditHostList = "localhost; ", .HostOrIP = "localhost", .GiftHostList = "localhost; "}
    End Function

    <Fact>
    Public Sub CreditSaleIsApprovedAndVoidedOnce()
        ' The pad reads this card. Using a different number in each test keeps the tests' card
        ' states apart.
        Environment.SetEnvironmentVariable("DATACAP_CARD", "4003000123456781")
        Dim emv = Terminal()
        emv.Logging = True
        ' With Logging on, the wrapper writes its requests to this file, which is checked below
        ' for the EMVSale request.
        emv.LogFile = Path.GetTempFileName()
        ' "False" asks for no partial approval. The sequence number 0010010010 comes back one
        ' higher, as 0010010011.
        Dim sale = emv.EMVSale("M1001", "3", 1234, "False", 25.5D, False, "ADMIN", "0010010010")
        Assert.Equal("Approved", sale.CmdStatus)
        Assert.Equal(25.5D, sale.Amount)
        Assert.Equal("1234", sale.InvoiceNumber)
        Assert.Equal("VISA", sale.CardType)
        Assert.EndsWith("6781", sale.Account)
        Assert.Equal("0010010011", sale.SequenceNumber)
        Assert.Contains("AUTH: " & sale.AuthCode, sale.PrintData)
        Assert.Contains("<TranCode>EMVSale</TranCode>", File.ReadAllText(emv.LogFile))
        File.Delete(emv.LogFile)

        ' The first void of the sale is approved. The same void sent again is declined.
        For Each Expected In {"Approved", "Declined"}
            Dim voided = emv.EMVVoidSale("M1001", "3", 1234, 25.5D, False, "ADMIN", sale.SequenceNumber, sale.ProcessData, sale.AuthCode, sale.AcqRefData, sale.Token, sale.ReferenceNumber)
            Assert.Equal(Expected, voided.CmdStatus)
        Next
    End Sub

    <Fact>
    Public Sub CreditSaleOverTheCardsLimitIsDeclinedUnlessPartlyApproved()
        Environment.SetEnvironmentVariable("DATACAP_CARD", "5499990123456781")
        Dim emv = Terminal()
        Dim declined = emv.EMVSale("M1001", "3", 1235, "False", 1500D, False, "ADMIN", "0010010010")
        Assert.Equal("Declined", declined.CmdStatus)
        ' A decline is a normal answer, not an error, and it approves an amount of 0.
        Assert.False(declined.HasError)
        Assert.Equal(0D, declined.Amount)
        ' With "True", the same 1500 sale is approved for 1000 instead of being declined.
        Dim part = emv.EMVSale("M1001", "3", 1235, "True", 1500D, False, "ADMIN", "0010010010")
        Assert.Equal("Approved", part.CmdStatus)
        Assert.Equal(1000D, part.Amount)
    End Sub

    <Fact>
    Public Sub KeyedCreditReturnIsApprovedAndVoided()
        Environment.SetEnvironmentVariable("DATACAP_CARD", "6011000990139424")
        Dim emv = Terminal()
        ' The sixth argument is True here, and the receipt text has to show a keyed return.
        Dim ret = emv.EMVReturn("M1001", "3", 1236, "False", 10D, True, "ADMIN", "0010010010")
        Assert.Equal("Approved", ret.CmdStatus)
        Assert.Equal("DCVR", ret.CardType)
        Assert.Contains("KEYED RETURN", ret.PrintData)
        ' The void sends back the reference fields that the return produced.
        Dim voided = emv.EMVVoidReturn("M1001", "3", 1236, 10D, False, "ADMIN", ret.SequenceNumber, ret.ProcessData, ret.AuthCode, ret.AcqRefData, ret.Token, ret.ReferenceNumber)
        Assert.Equal("Approved", voided.CmdStatus)
    End Sub

    <Fact>
    Public Sub GiftCardBalanceFollowsIssueSaleAndReload()
        Environment.SetEnvironmentVariable("DATACAP_GIFT_CARD", "6050110000001001")
        Dim gift = Terminal()
        Dim issue = gift.PrePaidIssue("M1001", "3", 2001, "False", 50D, False, "ADMIN", "2001")
        Assert.Equal("Approved", issue.CmdStatus)
        Assert.Equal(50.0, issue.Balance)
        Assert.EndsWith("1001", issue.PrePaidAccount)
        ' 50 issued less a sale of 20 leaves 30.
        Assert.Equal(30.0, gift.PrePaidSale("M1001", "3", 2002, "False", 20D, False, "ADMIN").Balance)
        ' 40 is more than the 30 left, so the sale is declined and the balance stays 30.
        Dim nsf = gift.PrePaidSale("M1001", "3", 2003, "False", 40D, False, "ADMIN")
        Assert.Equal("Declined", nsf.CmdStatus)
        Assert.Equal(30.0, nsf.Balance)
        ' 30 + 10 reloaded = 40.
        Assert.Equal(40.0, gift.PrePaidReload("M1001", "3", 2004, "False", 10D, False, "ADMIN").Balance)
        ' A balance inquiry with invoice 0 and amount 0.
        Dim balance = gift.PrePaidBalance("M1001", "3", 0, "False", 0D, False, "ADMIN")
        Assert.Equal("Approved", balance.CmdStatus)
        Assert.Equal(40.0, balance.Balance)
    End Sub

    <Fact>
    Public Sub GiftCardVoidsUndoSaleReloadAndIssue()
        Environment.SetEnvironmentVariable("DATACAP_GIFT_CARD", "6050110000001002")
        Dim gift = Terminal()
        Dim issue = gift.PrePaidIssue("M1001", "3", 2011, "False", 50D, False, "ADMIN", "2011")
        Dim sale = gift.PrePaidSale("M1001", "3", 2012, "False", 20D, False, "ADMIN")
        Dim reload = gift.PrePaidReload("M1001", "3", 2013, "False", 5D, False, "ADMIN")
        ' After 50 - 20 + 5 = 35, voiding the sale of 20 gives back 55.
        Assert.Equal(55.0, gift.PrePaidVoidSale("M1001", "3", 2012, sale.AuthCode, sale.ReferenceNumber, 20D, False, "ADMIN", "").Balance)
        ' Voiding the reload of 5 brings the card back to its issued 50.
        Assert.Equal(50.0, gift.PrePaidVoidReload("M1001", "3", 2013, reload.AuthCode, reload.ReferenceNumber, 5D, False, "ADMIN", reload.Account).Balance)
        Assert.Equal("Approved", gift.PrePaidVoidIssue("M1001", "3", 2011, issue.AuthCode, issue.ReferenceNumber, 50D, False, "ADMIN", issue.Account).CmdStatus)
        ' Once the issue is voided, the card's balance inquiry is declined.
        Assert.Equal("Declined", gift.PrePaidBalance("M1001", "3", 0, "False", 0D, False, "ADMIN").CmdStatus)
    End Sub

    <Fact>
    Public Sub MissingHostsComeBackAsAnError()
        Dim gift = Terminal()
        ' A host list with no name in it comes back as an Error status rather than an exception.
        gift.GiftHostList = "; "
        Dim r = gift.PrePaidBalance("M1001", "3", 0, "False", 0D, False, "ADMIN")
        Assert.Equal("Error", r.CmdStatus)
        Assert.True(r.HasError)
        Assert.Contains("HOST", r.TextResponse)
    End Sub
End Class
