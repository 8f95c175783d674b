<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBCRSVouchers
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.MyLabel1 = New J2.myLabel()
        Me.txtVoucherNumber = New J2.myTextBox()
        Me.lblMessage = New J2.myLabel()
        Me.lbRedeemedVouchers = New J2.myListBox(components)
        Me.btnReverseAllBCRSVouchers = New J2.myButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.MyLabel1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtVoucherNumber, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMessage, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lbRedeemedVouchers, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btnReverseAllBCRSVouchers, 2, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(555, 413)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'MyLabel1
        '
        Me.MyLabel1.AutoSize = True
        Me.MyLabel1.Location = New System.Drawing.Point(134, 50)
        Me.MyLabel1.Name = "MyLabel1"
        Me.MyLabel1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.MyLabel1.Size = New System.Drawing.Size(50, 19)
        Me.MyLabel1.TabIndex = 0
        Me.MyLabel1.Text = "Voucher:"
        '
        'txtVoucherNumber
        '
        Me.txtVoucherNumber.CueString = "BCRS Voucher"
        Me.txtVoucherNumber.Location = New System.Drawing.Point(190, 53)
        Me.txtVoucherNumber.Name = "txtVoucherNumber"
        Me.txtVoucherNumber.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtVoucherNumber.Size = New System.Drawing.Size(230, 20)
        Me.txtVoucherNumber.TabIndex = 1
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblMessage, 2)
        Me.lblMessage.Location = New System.Drawing.Point(190, 76)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(119, 13)
        Me.lblMessage.TabIndex = 2
        Me.lblMessage.Text = "Scan a BCRS Voucher!"
        '
        'lbRedeemedVouchers
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.lbRedeemedVouchers, 4)
        Me.lbRedeemedVouchers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbRedeemedVouchers.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRedeemedVouchers.FormattingEnabled = True
        Me.lbRedeemedVouchers.ItemHeight = 24
        Me.lbRedeemedVouchers.Location = New System.Drawing.Point(3, 121)
        Me.lbRedeemedVouchers.Name = "lbRedeemedVouchers"
        Me.lbRedeemedVouchers.Size = New System.Drawing.Size(549, 289)
        Me.lbRedeemedVouchers.TabIndex = 3
        '
        'btnReverseAllBCRSVouchers
        '
        Me.btnReverseAllBCRSVouchers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReverseAllBCRSVouchers.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnReverseAllBCRSVouchers, 2)
        Me.btnReverseAllBCRSVouchers.Location = New System.Drawing.Point(393, 92)
        Me.btnReverseAllBCRSVouchers.Name = "btnReverseAllBCRSVouchers"
        Me.btnReverseAllBCRSVouchers.Size = New System.Drawing.Size(159, 23)
        Me.btnReverseAllBCRSVouchers.TabIndex = 4
        Me.btnReverseAllBCRSVouchers.Text = "Reverse ALL BCRS Vouchers"
        Me.btnReverseAllBCRSVouchers.UseVisualStyleBackColor = True
        '
        'ucBCRSVouchers
        '
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "ucBCRSVouchers"
        Me.Size = New System.Drawing.Size(555, 413)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents MyLabel1 As J2.myLabel
    Friend WithEvents txtVoucherNumber As J2.myTextBox
    Friend WithEvents lblMessage As J2.myLabel
    Friend WithEvents lbRedeemedVouchers As J2.myListBox
    Friend WithEvents btnReverseAllBCRSVouchers As J2.myButton
End Class
