' A tender-option control that redeems BCRS deposit vouchers by barcode and reports their total as
' the tendered amount. Pressing Enter in the barcode box moves focus away, which fires Validated.
' That handler checks the code, calls the BCRS API (redeeming normally, cancelling in returns
' mode) and lists the voucher. TenderedAmount is always recomputed as the sum of the listed
' values, and the slip text and payment breakdown are built from the same list. API settings are
' loaded lazily from the host on first use, and the reverse button undoes the listed vouchers one
' by one.
Imports System.ComponentModel
Imports IBSPI
Imports J2
Imports J2BasePI
Imports J2BasePI.iJ2BasePluginExtensions
Imports J2.J2Errors
Imports IBSPI.TenderedPaymentBreakdown
Imports System.Xml.Linq
Imports System.Text

<Bindable(True)>
Public Class ucBCRSVouchers : Implements INotifyPropertyChanged, ITenderedOptionControl, iJ2BaseSnapshotData


    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Public Event TenderedAmountChanged(sender As ITenderedOptionControl, e As EventArgs) Implements ITenderedOptionControl.TenderedAmountChanged


    ''' <summary>
    ''' Builds the amount format from DecimalPlaces, for example 2 gives "#,##0.00", while 0 or a
    ''' negative value gives "#,##0" with no decimal part.
    ''' </summary>
    Private ReadOnly Property FormatString As String
        Get
            Dim sdp As String
            If Me.DecimalPlaces <= 0 Then
                sdp = ""
            Else
                ' Insert puts DecimalPlaces copies of "0" after the dot, so 3 yields ".000".
                sdp = New StringBuilder(".").Insert(1, "0", Me.DecimalPlaces).ToString
            End If
            Return String.Format("#,##0{0}", sdp)
        End Get
    End Property

    <Bindable(False)>
    Public Property DecimalPlaces As Short = 2


    Private _Settings As clsPluginSettingsVouchers = Nothing
    ''' <summary>
    ''' Caches the settings only once the host returns a value. If the load yields Nothing, the next
    ''' access asks the host again, and callers reading a property of Nothing fail inside their Try
    ''' blocks, so the error appears in lblMessage.
    ''' </summary>
    Private ReadOnly Property Settings As clsPluginSettingsVouchers
        Get
            If _Settings Is Nothing Then
                Dim psea = New PluginSettingsEventArgs() With {.SettingAction = PluginSettingsEventArgs.enumSettingAction.Load, .Plugin = Me.TenderedOption, .SettingName = "General"}
                ' The cast requires TenderedOption to be a PIVouchers instance. The host fills
                ' SettingValue on the same event args object, which is read right after.
                CType(Me.TenderedOption, PIVouchers).RaiseSettingAction(psea)
                If psea.SettingValue IsNot Nothing Then
                    _Settings = clsPluginSettingsVouchers.DeserializeFromXML(psea.SettingValue)
                End If
            End If
            Return _Settings
        End Get
    End Property

    Private _oTenderedOption As ITenderedOption = Nothing
    Public Property TenderedOption As ITenderedOption Implements ITenderedOptionControl.TenderedOption
        Get
            Return _oTenderedOption
        End Get
        Set(value As ITenderedOption)
            _oTenderedOption = value
        End Set
    End Property

    Public Property IsNew As Boolean = True Implements ITenderedOptionControl.IsNew
    Public ReadOnly Property HasValues As Boolean Implements ITenderedOptionControl.HasValues
        Get
            ' True as soon as one voucher sits in the list, whatever its value.
            Return lbRedeemedVouchers.Items.Count > 0
        End Get
    End Property

    Public ReadOnly Property IsLocked As Boolean Implements ITenderedOptionControl.IsLocked
        Get
            ' IsLocked mirrors HasValues, so the control reports locked from the first listed
            ' voucher until the list is emptied.
            Return Me.HasValues
        End Get
    End Property

    Private _GettingAuthorisation As Boolean = False
    Public Property GettingAuthorisation As Boolean Implements ITenderedOptionControl.GettingAuthorisation
        Get
            Return _GettingAuthorisation
        End Get
        Set(value As Boolean)
            _GettingAuthorisation = value
            ' Raises TenderedAmountChanged even though the amount itself is unchanged, so
            ' listeners re-read the control state on every change of this flag.
            RaiseEvent TenderedAmountChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Public Property Description As String = "Voucher: BCRS" Implements ITenderedOptionControl.Description

    Public Property PaymentType As TenderedPaymentBreakdown.enumPaymentType = enumPaymentType.PrePaid Implements ITenderedOptionControl.PaymentType
    Public Property EditableTenderedAmount As Boolean = False Implements ITenderedOptionControl.EditableTenderedAmount
    Public Property CurrencyCode As String = "???" Implements ITenderedOptionControl.CurrencyCode
    Public Property CurrencySDSign As String = "?" Implements ITenderedOptionControl.CurrencySDSign
    Public Property CurrencySign As String = "?" Implements ITenderedOptionControl.CurrencySign
    Public Property ExchangeRate As Decimal = 1 Implements ITenderedOptionControl.ExchangeRate

    Private _Returns As Boolean = False
    Public Property Returns As Boolean Implements ITenderedOptionControl.Returns
        Get
            Return _Returns
        End Get
        Set(value As Boolean)
            _Returns = value
            Me.SetReturnsDependentControls()
        End Set
    End Property


    Public Property ShortAmount As Decimal = 0 Implements ITenderedOptionControl.ShortAmount

    Private _TenderedAmount As Decimal = 0
    Public Property TenderedAmount As Decimal Implements ITenderedOptionControl.TenderedAmount
        Get
            Return _TenderedAmount
        End Get
        Set(value As Decimal)
            ' Events fire only on a real change, so assigning the same total again raises nothing.
            If _TenderedAmount <> value Then
                _TenderedAmount = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("TenderedAmount"))
                RaiseEvent TenderedAmountChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property



    Public Function SlipPrinterTenderedText(PrinterCharactersPerLine As Integer) As String Implements ITenderedOptionControl.SlipPrinterTenderedText
        ' The left side joins the description with every listed voucher number in upper case.
        Dim leftText As String = String.Format("{0} {1}", Me.Description.Trim, String.Join(", ", lbRedeemedVouchers.Items.Cast(Of clsRedeemedVouchers)().Select(Function(f) f.VoucherNumber)).ToUpperInvariant)
        Dim rightText As String = Me.TenderedAmount.ToString(Me.FormatString)
        ' The width leaves room for the colon and a 10-character amount column, so 40 characters
        ' per line gives "{0,-29}:{1,10}", a 40-character line. Composite formatting pads but does
        ' not truncate, so a longer left text makes the line longer.
        Dim width = PrinterCharactersPerLine - 10 - 1
        Dim lineFormat = "{0,-" & width.ToString & "}:{1,10}"
        Return String.Format(lineFormat, leftText, rightText)
    End Function
    Public Function GetTenderedPaymentBreakdownList() As List(Of TenderedPaymentBreakdown) Implements ITenderedOptionControl.GetTenderedPaymentBreakdownList
        ' Returns a single entry that covers all vouchers together. The XML lists each voucher
        ' number in upper case, and PaymentValue holds the total.
        Dim ltpb As New List(Of TenderedPaymentBreakdown)
        Dim voucherNumbers = lbRedeemedVouchers.Items.Cast(Of clsRedeemedVouchers)().Select(Function(f) f.VoucherNumber.ToUpper).ToArray
        ltpb.Add(New TenderedPaymentBreakdown With {
            .PaymentAmount = Me.TenderedAmount,
            .PaymentType = Me.PaymentType,
            .PaymentSubType = "Pre-Paid",
            .PaymentExtraData = New XElement("Payment",
                New XElement("PaymentType", Me.PaymentType.GetStringReference),
                New XElement("PaymentSubType", "Pre-Paid"),
                New XElement("PaymentSubTypeDetails",
                    New XElement("VoucherType", "Money"),
                    voucherNumbers.Select(Function(v) New XElement("VoucherNumber", v))
                ),
                New XElement("PaymentValue", Me.TenderedAmount)
            ).ToString,
            .PaymentDescription = String.Format("Pre-Paid: {0}", String.Join(", ", voucherNumbers))
        })
        Return ltpb
    End Function


    Private Sub ucBCRSVouchers_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oApp = J2.Project_Public.oApp
        If oApp IsNot Nothing Then
            ' Puts the cursor in the barcode box only when the host application object exists.
            Me.txtVoucherNumber.Select()
        End If
    End Sub

    Private Sub SetReturnsDependentControls()
    End Sub

    Private Sub txtVoucherNumber_Validated(sender As Object, e As EventArgs) Handles txtVoucherNumber.Validated
        Try
            ' Trims whitespace and then removes every leading '*' before the length check.
            Dim VoucherNumber = txtVoucherNumber.Text.Trim.TrimStart("*")

            ' The box is cleared before any check, so a rejected scan does not stay in it.
            txtVoucherNumber.Text = ""
            ' Only codes of exactly 22 characters reach the API. For example, "*ABC" becomes "ABC"
            ' and is rejected with length 3.
            If VoucherNumber.Length <> 22 Then
                Throw New myAppException($"Barcode is of an invalid length! ({VoucherNumber.Length})")
            End If
            ' A new API client is built for each scan from the current settings.
            Dim api As New BCRS(Settings.APIClientName,
                                Settings.APIClientPassword,
                                Settings.APIEndpoint,
                                Settings.APIStore,
                                Settings.APIChain,
                                Settings.APIBCRSRegistrationNumber)
            Dim bcrsResponse As BCRSResponse = Nothing
            ' In returns mode a scan cancels a redemption instead of redeeming. The voucher is
            ' still listed, and its value still adds to the total.
            If Me.Returns Then
                bcrsResponse = api.CancelRedeemDepositCouponVFP(VoucherNumber)
            Else
                bcrsResponse = api.RedeemDepositCouponVFP(VoucherNumber)
            End If
            If bcrsResponse IsNot Nothing Then
                If bcrsResponse.Success Then
                    lblMessage.Text = "OK"
                    ' The response value is divided by 100, so 250 is listed as 2.5.
                    lbRedeemedVouchers.Items.Add(New clsRedeemedVouchers With {.VoucherNumber = VoucherNumber, .Value = bcrsResponse.Value / 100})
                    ' Summing the whole list keeps the total equal to the listed vouchers, for
                    ' example 2.5 + 1 = 3.5.
                    Me.TenderedAmount = Me.lbRedeemedVouchers.Items.Cast(Of clsRedeemedVouchers)().Sum(Function(f) f.Value)
                Else
                    Throw New myAppException(bcrsResponse.ErrorMessage)
                End If
            Else
                Throw New myAppException("No Response from API!")
            End If
        Catch ex As Exception
            ' Any failure, whether length, missing settings, API error or no response, ends here.
            ' The voucher is then not listed and the total stays unchanged.
            lblMessage.Text = "Error: " & ex.Message
        Finally
            ' Refocusing in Finally readies the box for the next scan whether or not the
            ' redemption succeeded.
            txtVoucherNumber.Focus()
        End Try
    End Sub

    Private Sub txtVoucherNumber_KeyUp(sender As Object, e As KeyEventArgs) Handles txtVoucherNumber.KeyUp
        ' Tab moves focus out of the box, and that focus change triggers
        ' txtVoucherNumber_Validated, which carries out the redemption.
        If e.KeyValue.EqualsAny(Keys.LineFeed, Keys.Enter) Then
            My.Computer.Keyboard.SendKeys("{Tab}")
        End If
    End Sub

    Private Sub ucBCRSVouchers_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        txtVoucherNumber.Focus()
    End Sub

    ''' <summary>
    ''' Sends each listed voucher through the API call opposite to the one used when it was scanned,
    ''' according to the current Returns value.
    ''' </summary>
    Private Sub btnReverseAllBCRSVouchers_Click(sender As Object, e As EventArgs) Handles btnReverseAllBCRSVouchers.Click
        Try
            Dim api As New BCRS(Settings.APIClientName,
                                Settings.APIClientPassword,
                                Settings.APIEndpoint,
                                Settings.APIStore,
                                Settings.APIChain,
                                Settings.APIBCRSRegistrationNumber)
            ' The loop always works on item 0 and removes it only after success. The first failure
            ' throws out of the loop, leaving that voucher and those after it listed, with the
            ' total still covering them.
            Do While lbRedeemedVouchers.Items.Count > 0
                Dim rv = CType(lbRedeemedVouchers.Items.Item(0), clsRedeemedVouchers)
                Dim bcrsResponse As BCRSResponse = Nothing
                If Me.Returns Then
                    bcrsResponse = api.RedeemDepositCouponVFP(rv.VoucherNumber)
                Else
                    bcrsResponse = api.CancelRedeemDepositCouponVFP(rv.VoucherNumber)
                End If
                If bcrsResponse IsNot Nothing Then
                    If bcrsResponse.Success Then
                        lblMessage.Text = "Reversed"
                        lbRedeemedVouchers.Items.RemoveAt(0)
                        ' Recomputing after each removal brings the total to 0 once the list is
                        ' empty.
                        Me.TenderedAmount = Me.lbRedeemedVouchers.Items.Cast(Of clsRedeemedVouchers)().Sum(Function(f) f.Value)
                    Else
                        Throw New myAppException(bcrsResponse.ErrorMessage)
                    End If
                Else
                    Throw New myAppException("No Response from API!")
                End If
            Loop
        Catch ex As Exception
            lblMessage.Text = "Error: " & ex.Message
        Finally
            txtVoucherNumber.Focus()
        End Try
    End Sub

    Public Sub AbortAuthorisation() Implements ITenderedOptionControl.AbortAuthorisation

    End Sub

    Public Sub TakeSnapshot() Implements iJ2BaseSnapshotData.TakeSnapshot

    End Sub

    Public Sub ClearSnapshot() Implements iJ2BaseSnapshotData.ClearSnapshot

    End Sub

    Public Sub RestoreSnapshot() Implements iJ2BaseSnapshotData.RestoreSnapshot

    End Sub

End Class
