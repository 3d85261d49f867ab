Partial Public Class OEUpdtCRV
    Friend WithEvents refdoctype As System.Windows.Forms.TextBox
    Friend WithEvents h_cashcode As System.Windows.Forms.Button
    Friend WithEvents h_cheqcode As System.Windows.Forms.Button
    Friend WithEvents h_cardcd As System.Windows.Forms.Button
    Friend WithEvents cmdFind As System.Windows.Forms.ToolStripButton
    Friend ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend StatusStrip1 As System.Windows.Forms.StatusStrip

    Public Sub New()
        Call InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Name = "OEUpdtCRV"
        Me.Text = "Cash Receipt Voucher"
        Me.ClientSize = New Size(700, 500)
        Me.ToolStrip1 = New ToolStrip
        Me.StatusStrip1 = New StatusStrip
        Me.txtMessage = New ToolStripStatusLabel
        Me.TabControl1 = New TabControl With {.Dock = DockStyle.Fill}
        Me.TabPage1 = New TabPage("Receipt")
        Me.StatusStrip1.Items.Add(Me.txtMessage)
        Me.TabControl1.TabPages.Add(Me.TabPage1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)

        Me.cmdNew = AddTool("New")
        Me.cmdEdt = AddTool("Edit")
        Me.cmdSav = AddTool("Save")
        Me.cmdRev = AddTool("Revert")
        Me.cmdDel = AddTool("Delete")
        Me.cmdFind = AddTool("Find")
        Me.cmdCopy = AddTool("Copy")
        Me.cmdPrev = AddTool("Previous")
        Me.cmdNext = AddTool("Next")
        Me.cmdPrnt = AddTool("Print")
        Me.cmdSwBranch = AddTool("Switch Branch")
        Me.cmdExt = AddTool("Exit")

        Me.brancode = AddField(Of TextBox)("Branch", 0, 0)
        Me.doctype = AddField(Of TextBox)("Doc Type", 1, 0)
        Me.docno = AddField(Of TextBox)("Voucher No", 2, 0)
        Me.docdate = AddField(Of DateTimePicker)("Date", 3, 0)
        Me.refdoctype = AddField(Of TextBox)("Invoice Type", 4, 0)
        Me.refdocno = AddField(Of TextBox)("Invoice No", 5, 0)
        Me.h_refdocno = AddHelp(Me.refdocno)
        Me.corrcode = AddField(Of TextBox)("Party Code", 6, 0)
        Me.h_corrcode = AddHelp(Me.corrcode)
        Me.corrdesc = AddField(Of TextBox)("Party Name", 7, 0)
        Me.invcbal = AddField(Of TextBox)("Invoice Amount", 8, 0)
        Me.tcollamnt = AddField(Of TextBox)("Total Collected", 9, 0)
        Me.invcbalance = AddField(Of TextBox)("Balance", 10, 0)
        Me.cashcode = AddField(Of TextBox)("Cash A/c", 0, 1)
        Me.h_cashcode = AddHelp(Me.cashcode)
        Me.collcash = AddField(Of TextBox)("Cash Amount", 1, 1)
        Me.cheqcode = AddField(Of TextBox)("Cheque A/c", 2, 1)
        Me.h_cheqcode = AddHelp(Me.cheqcode)
        Me.collcheq = AddField(Of TextBox)("Cheque Amount", 3, 1)
        Me.cheqno = AddField(Of TextBox)("Cheque No", 4, 1)
        Me.cheqbank = AddField(Of TextBox)("Cheque Bank", 5, 1)
        Me.cardcd = AddField(Of TextBox)("Card A/c", 6, 1)
        Me.h_cardcd = AddHelp(Me.cardcd)
        Me.collcard = AddField(Of TextBox)("Card Amount", 7, 1)
        Me.cardno = AddField(Of TextBox)("Card No", 8, 1)
        Me.cardbank = AddField(Of TextBox)("Card Bank", 9, 1)
        Me.onlinecode = AddField(Of TextBox)("Online A/c", 10, 1)
        Me.h_onlinecode = AddHelp(Me.onlinecode)
        Me.collonline = AddField(Of TextBox)("Online Amount", 11, 1)
        Me.onlinerefno = AddField(Of TextBox)("Online Ref No", 12, 1)
        Me.onlinebank = AddField(Of TextBox)("Online Bank", 13, 1)
        For Each t As TextBox In {brancode, doctype, refdoctype, corrdesc, invcbal, tcollamnt, invcbalance}
            t.ReadOnly = True
        Next
        Me.docdate.Format = DateTimePickerFormat.Short
        Me.isCancel = New Label With {.Text = "CANCELLED", .ForeColor = Color.Red, .AutoSize = True, .Visible = False, .Location = New Point(110, 330)}
        Me.TabPage1.Controls.Add(Me.isCancel)
    End Sub

    Private Function AddTool(ByVal caption As String) As ToolStripButton
        Dim b As New ToolStripButton(caption)
        Me.ToolStrip1.Items.Add(b)
        Return b
    End Function

    ' A field with its label, in row r of column c of the tab page.
    Private Function AddField(Of T As {Control, New})(ByVal caption As String, ByVal r As Integer, ByVal c As Integer) As T
        Dim f As New T With {.Location = New Point(c * 340 + 110, r * 28 + 10), .Width = 160}
        Me.TabPage1.Controls.Add(New Label With {.Text = caption, .Location = New Point(c * 340 + 8, r * 28 + 13), .AutoSize = True})
        Me.TabPage1.Controls.Add(f)
        Return f
    End Function

    Private Function AddHelp(ByVal field As Control) As Button
        Dim b As New Button With {.Text = "...", .Location = New Point(field.Right + 2, field.Top), .Size = New Size(28, 22)}
        Me.TabPage1.Controls.Add(b)
        Return b
    End Function
End Class
