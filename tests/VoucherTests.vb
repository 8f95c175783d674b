Imports System.Net
Imports System.Net.Sockets
Imports System.Xml.Linq
Imports BCRS_Vouchers_PI
Imports Xunit

' Windows Forms under Mono draws through one native library that is not safe on two threads.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A till for one test: the stand-in BCRS service on a free loopback port, and the plug-in's
''' control, made by PIVouchers as the host makes it, on a shown form.
''' </summary>
Friend Class Till : Implements IDisposable

    Public ReadOnly Endpoint As String
    Private ReadOnly _Service As HttpListener
    Public ReadOnly Control As ucBCRSVouchers
    Private ReadOnly _Form As New Form()

    Public Sub New()
        ' Port 0 makes the OS pick a free loopback port; the probe is stopped so HttpListener can
        ' bind that port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Endpoint = $"http://127.0.0.1:{CType(probe.LocalEndpoint, IPEndPoint).Port}/bcrs/"
        probe.Stop()
        ' Reads vouchers.txt from the working directory. The tests need V250 and V500 listed there
        ' with 250 and 500 cents.
        _Service = BCRSService.Service.Start(Endpoint, "till", "secret", "vouchers.txt")
        Dim plugin As New PIVouchers()
        ' Answers every setting request, whatever its name or action, with XML shaped like
        ' clsPluginSettingsVouchers. Store, chain and registration number are left unset.
        AddHandler plugin.SettingAction,
            Sub(sender, e) e.SettingValue = New XElement("clsPluginSettingsVouchers",
                New XElement("APIClientName", "till"),
                New XElement("APIClientPassword", "secret"),
                New XElement("APIEndpoint", Endpoint)).ToString
        Control = CType(plugin.CreateControl(), ucBCRSVouchers)
        _Form.Controls.Add(Control)
        ' Shown so the control's children are visible and enabled when Scan calls
        ' ValidateChildren.
        _Form.Show()
    End Sub

    Public Function Find(Name As String) As Control
        ' Searches nested controls too; a name that is not found throws on the (0) index.
        Return Control.Controls.Find(Name, True)(0)
    End Function

    ''' <summary>Types the barcode into the voucher box and validates it, as leaving the box does.</summary>
    Public Sub Scan(Barcode As String)
        Find("txtVoucherNumber").Text = Barcode
        ' Leaving the box is simulated by validation, which is where the control contacts the
        ' service.
        _Form.ValidateChildren()
    End Sub

    Public ReadOnly Property Listed As String()
        Get
            ' Returns the voucher numbers in list order, which is the order of the accepted scans.
            Return CType(Find("lbRedeemedVouchers"), ListBox).Items.Cast(Of clsRedeemedVouchers)().Select(Function(v) v.VoucherNumber).ToArray()
        End Get
    End Property

    ''' <summary>Redeems the voucher straight at the service: True when it was redeemable.</summary>
    Public Function RedeemAtService(Voucher As String) As Boolean
        ' Store, chain and registration are empty here because the shown service only checks the
        ' name and password.
        Return New BCRS("till", "secret", Endpoint, "", "", "").RedeemDepositCouponVFP(Voucher).Success
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _Form.Dispose()
        ' Closing the listener makes the serving thread's GetContext fail while not listening,
        ' which ends its loop.
        _Service.Close()
    End Sub

End Class

Public Class VoucherTests

    ''' <summary>
    ''' The last digits match the data-file values in cents: 250 is 2.50 and 500 is 5.00.
    ''' </summary>
    Private Const V250 = "1000000000000000000250", V500 = "1000000000000000000500"

    <Fact>
    Public Sub SaleListsScannedVouchersAndTotalsTheirValues()
        Using till As New Till()
            Dim changes = 0
            AddHandler till.Control.TenderedAmountChanged, Sub(sender, e) changes += 1
            ' A "**" prefix is accepted and dropped: V250 is listed without it.
            till.Scan("**" & V250)
            till.Scan(V500)
            Assert.Equal({V250, V500}, till.Listed)
            ' 250 + 500 cents = 7.50.
            Assert.Equal(7.5D, till.Control.TenderedAmount)
            ' Exactly one TenderedAmountChanged is raised per accepted scan.
            Assert.Equal(2, changes)
            Assert.Equal("OK", till.Find("lblMessage").Text)
            ' Refused because the control's scan already redeemed V250.
            Assert.False(till.RedeemAtService(V250))
            Dim payment = XElement.Parse(Assert.Single(till.Control.GetTenderedPaymentBreakdownList()).PaymentExtraData)
            ' One PrePaid entry carries every listed voucher number, in scan order.
            Assert.Equal({V250, V500}, payment.Element("PaymentSubTypeDetails").Elements("VoucherNumber").Select(Function(v) v.Value))
        End Using
    End Sub

    <Fact>
    Public Sub ReturnsScanCancelsARedeemedVoucher()
        Using till As New Till()
            Assert.True(till.RedeemAtService(V500))
            till.Control.Returns = True
            ' In Returns mode a scan cancels an already redeemed voucher instead of redeeming it,
            ' and still lists its value.
            till.Scan(V500)
            Assert.Equal({V500}, till.Listed)
            Assert.Equal(5D, till.Control.TenderedAmount)
            ' Redeeming succeeds again, which shows the scan's cancellation reached the service.
            Assert.True(till.RedeemAtService(V500))
        End Using
    End Sub

    <Fact>
    Public Sub ReverseAllEmptiesTheListAndFreesTheVouchers()
        Using till As New Till()
            till.Scan(V250)
            till.Scan(V500)
            ' Reversing cancels each listed voucher at the service, clears the list and zeroes the
            ' amount.
            CType(till.Find("btnReverseAllBCRSVouchers"), Button).PerformClick()
            Assert.Empty(till.Listed)
            Assert.Equal(0D, till.Control.TenderedAmount)
            Assert.Equal("Reversed", till.Find("lblMessage").Text)
            Assert.True(till.RedeemAtService(V250))
            Assert.True(till.RedeemAtService(V500))
        End Using
    End Sub

    <Fact>
    Public Sub ReverseAllStopsAtARefusalAndKeepsTheRestListed()
        Using till As New Till()
            till.Scan(V250)
            till.Scan(V500)
            ' Cancels V500 behind the control's back, so the control's own cancellation of it is
            ' refused.
            Call New BCRS("till", "secret", till.Endpoint, "", "", "").CancelRedeemDepositCouponVFP(V500)
            CType(till.Find("btnReverseAllBCRSVouchers"), Button).PerformClick()
            ' V250 was reversed and removed; V500 stays listed at 5.00, and the label shows
            ' "Error: " followed by the service's message.
            Assert.Equal({V500}, till.Listed)
            Assert.Equal(5D, till.Control.TenderedAmount)
            Assert.Equal($"Error: Voucher {V500} is not redeemed", till.Find("lblMessage").Text)
        End Using
    End Sub

    <Theory>
    <InlineData("**12345678*", "Error: Barcode is of an invalid length! (9)")>
    <InlineData("9999999999999999999999", "Error: Unknown voucher 9999999999999999999999")>
    Public Sub RefusedScanShowsTheErrorAndListsNothing(Barcode As String, Message As String)
        Using till As New Till()
            till.Scan(Barcode)
            Assert.Equal(Message, till.Find("lblMessage").Text)
            Assert.Empty(till.Listed)
            Assert.Equal(0D, till.Control.TenderedAmount)
            ' A refused scan still clears the box, ready for the next barcode.
            Assert.Equal("", till.Find("txtVoucherNumber").Text)
        End Using
    End Sub

End Class
