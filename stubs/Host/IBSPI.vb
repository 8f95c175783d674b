' Stand-in for the point-of-sale host's IBSPI plug-in interfaces: only the members that the
' plug-in and the example host use. The real host SDK is not available here.
Namespace IBSPI

    ''' <summary>A tendered (payment) option that the host loads from a plug-in.</summary>
    Public Interface ITenderedOption
        ''' <summary>Raised when the plug-in asks the host to load or save a setting.</summary>
        Event SettingAction(sender As Object, e As PluginSettingsEventArgs)
        ''' <summary>Makes the option's control, which the host shows at the till.</summary>
        Function CreateControl() As ITenderedOptionControl
    End Interface

    Public Interface ITenderedOptionControl
        Event TenderedAmountChanged(sender As ITenderedOptionControl, e As EventArgs)
        Property TenderedOption As ITenderedOption
        Property IsNew As Boolean
        ReadOnly Property HasValues As Boolean
        ReadOnly Property IsLocked As Boolean
        Property GettingAuthorisation As Boolean
        Property Description As String
        Property PaymentType As TenderedPaymentBreakdown.enumPaymentType
        Property EditableTenderedAmount As Boolean
        Property CurrencyCode As String
        Property CurrencySDSign As String
        Property CurrencySign As String
        Property ExchangeRate As Decimal
        Property Returns As Boolean
        Property ShortAmount As Decimal
        Property TenderedAmount As Decimal
        Function SlipPrinterTenderedText(PrinterCharactersPerLine As Integer) As String
        Function GetTenderedPaymentBreakdownList() As List(Of TenderedPaymentBreakdown)
        Sub AbortAuthorisation()
    End Interface

    Public Class TenderedPaymentBreakdown
        Public Enum enumPaymentType
            PrePaid
        End Enum

        Public Property PaymentAmount As Decimal
        Public Property PaymentType As enumPaymentType
        Public Property PaymentSubType As String
        Public Property PaymentExtraData As String
        Public Property PaymentDescription As String
    End Class

    Public Class PluginSettingsEventArgs : Inherits EventArgs
        Public Enum enumSettingAction
            Load
        End Enum

        Public Property SettingAction As enumSettingAction
        Public Property Plugin As Object
        Public Property SettingName As String
        ''' <summary>The setting's text: the host fills it in for a Load.</summary>
        Public Property SettingValue As String
    End Class

End Namespace
