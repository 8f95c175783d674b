Imports System.Net
Imports Newtonsoft.Json

''' <summary>
''' Client of the BCRS deposit-voucher service. Each call POSTs the credentials, the till's
''' identity and the voucher number as JSON to the endpoint followed by the method's name.
''' </summary>
Public Class BCRS

    ''' <summary>
    ''' Set once by the constructor and sent unchanged in every request body, so one instance serves
    ''' a single till and client account.
    ''' </summary>
    Private ReadOnly _ClientName, _ClientPassword, _Endpoint, _Store, _Chain, _RegistrationNumber As String

    Public Sub New(ClientName As String, ClientPassword As String, Endpoint As String, Store As String, Chain As String, RegistrationNumber As String)
        _ClientName = ClientName
        _ClientPassword = ClientPassword
        _Endpoint = Endpoint
        _Store = Store
        _Chain = Chain
        _RegistrationNumber = RegistrationNumber
    End Sub

    Public Function RedeemDepositCouponVFP(VoucherNumber As String) As BCRSResponse
        Return Me.Post("RedeemDepositCouponVFP", VoucherNumber)
    End Function

    Public Function CancelRedeemDepositCouponVFP(VoucherNumber As String) As BCRSResponse
        Return Me.Post("CancelRedeemDepositCouponVFP", VoucherNumber)
    End Function

    ''' <summary>
    ''' Each method name maps to a URL path segment, and the shown service picks its action from the
    ''' last segment.
    ''' </summary>
    Private Function Post(Method As String, VoucherNumber As String) As BCRSResponse
        ' The anonymous type's property names become the JSON keys, so renaming any of them
        ' changes what the service receives.
        Dim body = JsonConvert.SerializeObject(New With {
            .ClientName = _ClientName,
            .ClientPassword = _ClientPassword,
            .Store = _Store,
            .Chain = _Chain,
            .RegistrationNumber = _RegistrationNumber,
            .VoucherNumber = VoucherNumber
        })
        Using wc As New WebClient()
            wc.Headers(HttpRequestHeader.ContentType) = "application/json"
            Return JsonConvert.DeserializeObject(Of BCRSResponse)(wc.UploadString(_Endpoint & Method, body))
        End Using
    End Function

End Class
