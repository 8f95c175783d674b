''' <summary>
''' A voucher listed in the control, with the value that the service gave for it.
''' </summary>
Public Class clsRedeemedVouchers

    Public Property VoucherNumber As String
    Public Property Value As Decimal

    Public Overrides Function ToString() As String
        Return String.Format("{0}  {1:#,##0.00}", Me.VoucherNumber, Me.Value)
    End Function

End Class
