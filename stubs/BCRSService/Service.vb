' Stand-in for the BCRS deposit-voucher service, which can't be had here. It answers the two
' calls that the plug-in makes from the state it keeps: the vouchers of a data file (a 22-character
' number and its value in cents, one a line) and which of them are redeemed.
' Usage: BCRSService.exe [prefix] [client name] [password] [data file]
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class Service

    Private ReadOnly _ClientName, _ClientPassword As String
    Private ReadOnly _Values As New Dictionary(Of String, Integer)
    Private ReadOnly _Redeemed As New HashSet(Of String)

    Public Shared Sub Main(args As String())
        Dim arg = Function(i As Integer, fallback As String) If(args.Length > i, args(i), fallback)
        Dim prefix = arg(0, "http://127.0.0.1:8765/bcrs/")
        Start(prefix, arg(1, "till"), arg(2, "secret"), arg(3, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vouchers.txt")))
        Console.WriteLine("BCRS stand-in listening on " & prefix)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub New(ClientName As String, ClientPassword As String, DataFile As String)
        _ClientName = ClientName
        _ClientPassword = ClientPassword
        For Each line In File.ReadAllLines(DataFile).Where(Function(l) l.Trim <> "")
            Dim parts = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            _Values(parts(0)) = Integer.Parse(parts(1))
        Next
    End Sub

    ''' <summary>
    ''' Serves on prefix (e.g. http://127.0.0.1:8765/bcrs/) until the returned listener is closed.
    ''' </summary>
    Public Shared Function Start(Prefix As String, ClientName As String, ClientPassword As String, DataFile As String) As HttpListener
        Dim svc As New Service(ClientName, ClientPassword, DataFile)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(Prefix)
        listener.Start()
        Dim serve As New Thread(
            Sub()
                Do
                    Dim context As HttpListenerContext
                    Try
                        context = listener.GetContext()
                    Catch ex As Exception When Not listener.IsListening
                        Exit Do
                    End Try
                    Using reader As New StreamReader(context.Request.InputStream)
                        Dim answer = Encoding.UTF8.GetBytes(svc.Answer(context.Request.Url.Segments.Last(), JObject.Parse(reader.ReadToEnd())))
                        context.Response.ContentType = "application/json"
                        context.Response.OutputStream.Write(answer, 0, answer.Length)
                        context.Response.Close()
                    End Using
                Loop
            End Sub) With {.IsBackground = True}
        serve.Start()
        Return listener
    End Function

    Private Function Answer(Method As String, Request As JObject) As String
        Dim voucher = If(CStr(Request("VoucherNumber")), "")
        Dim message As String = Nothing
        If CStr(Request("ClientName")) <> _ClientName OrElse CStr(Request("ClientPassword")) <> _ClientPassword Then
            message = "Invalid client name or password"
        ElseIf Not _Values.ContainsKey(voucher) Then
            message = $"Unknown voucher {voucher}"
        ElseIf Method = "RedeemDepositCouponVFP" Then
            If Not _Redeemed.Add(voucher) Then message = $"Voucher {voucher} is already redeemed"
        ElseIf Method = "CancelRedeemDepositCouponVFP" Then
            If Not _Redeemed.Remove(voucher) Then message = $"Voucher {voucher} is not redeemed"
        Else
            message = $"Unknown method {Method}"
        End If
        Return JsonConvert.SerializeObject(New With {.Success = message Is Nothing, .Value = If(message Is Nothing, _Values(voucher), 0), .ErrorMessage = message})
    End Function

End Class
