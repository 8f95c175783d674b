Imports System.Xml.Linq
Imports BCRS_Vouchers_PI
Imports IBSPI
Imports Xunit

Public Class SlipAndBreakdownTests

    ''' <summary>
    ''' Builds the control as the host would, then puts a voucher straight into the list and sets
    ''' the amount. No setting handler is attached and no service is called, so only the slip and
    ''' breakdown formatting is exercised.
    ''' </summary>
    Private Shared Function ControlWith(Voucher As String, Amount As Decimal) As ucBCRSVouchers
        Dim uc = CType(New PIVouchers().CreateControl(), ucBCRSVouchers)
        CType(uc.Controls.Find("lbRedeemedVouchers", True)(0), ListBox).Items.Add(New clsRedeemedVouchers With {.VoucherNumber = Voucher, .Value = Amount})
        uc.TenderedAmount = Amount
        Return uc
    End Function

    <Fact>
    Public Sub SlipLineAlignsDescriptionAndAmountByDecimalPlaces()
        Using uc = ControlWith("abc123", 1234.5D)
            ' The line is padded to exactly the given width: 20 characters of "Voucher: BCRS
            ' ABC123", filler spaces, the colon, then a 10-character right-aligned amount
            ' (20+9+1+10 = 40). The voucher number is upper-cased.
            Assert.Equal("Voucher: BCRS ABC123         :  1,234.50", uc.SlipPrinterTenderedText(40))
            uc.DecimalPlaces = 0
            ' With DecimalPlaces 0 the same 1234.5 is printed as 1,235, and width 35 leaves 4
            ' filler spaces (20+4+1+10).
            Assert.Equal("Voucher: BCRS ABC123    :     1,235", uc.SlipPrinterTenderedText(35))
        End Using
    End Sub

    <Fact>
    Public Sub BreakdownIsOnePrePaidEntryWithVoucherXml()
        Using uc = ControlWith("abc123", 7.5D)
            Dim entry = Assert.Single(uc.GetTenderedPaymentBreakdownList())
            Assert.Equal(7.5D, entry.PaymentAmount)
            Assert.Equal(TenderedPaymentBreakdown.enumPaymentType.PrePaid, entry.PaymentType)
            Assert.Equal("Pre-Paid", entry.PaymentSubType)
            Assert.Equal("Pre-Paid: ABC123", entry.PaymentDescription)
            ' PaymentExtraData is XML that repeats the type as its enum name, the "Pre-Paid"
            ' subtype, a "Money" voucher type, the upper-cased number and the value.
            Dim xml = XElement.Parse(entry.PaymentExtraData)
            Assert.Equal("PrePaid", xml.Element("PaymentType").Value)
            Assert.Equal("Pre-Paid", xml.Element("PaymentSubType").Value)
            Assert.Equal("Money", xml.Element("PaymentSubTypeDetails").Element("VoucherType").Value)
            Assert.Equal("ABC123", xml.Element("PaymentSubTypeDetails").Element("VoucherNumber").Value)
            Assert.Equal(7.5D, CDec(xml.Element("PaymentValue")))
        End Using
    End Sub

End Class
