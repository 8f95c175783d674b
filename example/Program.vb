' Example host: does the point-of-sale host's part for the plug-in and no more. It answers the
' "General" settings load with settings.xml, shows the control in a window, and when the window
' closes prints the slip line and the payment breakdown, as the host does when it settles a sale.
' Usage: Example.exe [--returns]
Imports System.IO
Imports BCRS_Vouchers_PI
Imports IBSPI

Module Program

    Sub Main(args As String())
        Dim plugin As New PIVouchers()
        AddHandler plugin.SettingAction,
            Sub(sender, e)
                If e.SettingAction = PluginSettingsEventArgs.enumSettingAction.Load AndAlso e.SettingName = "General" Then
                    e.SettingValue = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"))
                End If
            End Sub
        Dim form As New Form() With {.Text = "BCRS Vouchers", .ClientSize = New Size(555, 413)}
        J2.Project_Public.oApp = form
        Dim tendered = plugin.CreateControl()
        tendered.Returns = args.Contains("--returns")
        AddHandler tendered.TenderedAmountChanged, Sub(sender, e) form.Text = "Tendered: " & sender.TenderedAmount.ToString("#,##0.00")
        Dim uc = CType(tendered, Control)
        uc.Dock = DockStyle.Fill
        form.Controls.Add(uc)
        Application.Run(form)
        Console.WriteLine(tendered.SlipPrinterTenderedText(40))
        For Each payment In tendered.GetTenderedPaymentBreakdownList()
            Console.WriteLine("{0}  {1}  {2}", payment.PaymentDescription, payment.PaymentAmount, payment.PaymentExtraData)
        Next
    End Sub

End Module
