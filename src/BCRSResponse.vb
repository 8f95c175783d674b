''' <summary>
''' The BCRS service's answer to one call.
''' </summary>
Public Class BCRSResponse

    Public Property Success As Boolean
    ''' <summary>The voucher's value in cents.</summary>
    Public Property Value As Decimal
    Public Property ErrorMessage As String

End Class
