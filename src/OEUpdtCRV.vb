' Runs a Windows form for cash receipt vouchers (doctype "CRV") that collect money against an
' invoice of type "CSL", stored in the year-tagged OEMast table. Two fields drive everything:
' AddMode is 0 in browse mode and 1 while adding or editing, and CurRec is 1 when the number on
' screen is a stored receipt and 0 otherwise. Each action sets these and then calls InitReco,
' which runs RefrForm to fill the fields and then ActiForm, which sets read-only states and calls
' ButtRefr for the toolbar. The cash, cheque, card and online amounts are summed and set against
' the invoice amount read from glmast. Cancelling a receipt marks it cancelled and removes its GL
' link.
Imports MySql.Data.MySqlClient
Partial Public Class OEUpdtCRV
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' VariantType is used only as a number here: Empty is 0 (no stored record on screen) and Null
    ''' is 1 (the docno on screen exists in OEMast).
    ''' </summary>
    Dim CurRec As VariantType
    ''' <summary>
    ''' Empty (0) means browse; Null (1) means add or edit, and the code tests it with "&gt;= 1" to
    ''' unlock the fields.
    ''' </summary>
    Dim AddMode As VariantType
    ''' <summary>
    ''' Error counter for the cancel path; it starts at Empty (0) and any value above 0 stops the
    ''' cancellation.
    ''' </summary>
    Dim misErrors As VariantType
    Dim mQuery As String
    Dim mErrMessage As String
    ''' <summary>
    ''' Set once on load and used as the default date for new and copied receipts.
    ''' </summary>
    Dim mCurrDate As Date
    ''' <summary>
    ''' All four stay False unless a userrights row for this form sets them, and ButtRefr reads them
    ''' in browse mode.
    ''' </summary>
    Dim AlowAdd, AlowEdt, AlowDel, AlowPrnt As Boolean

    Friend WithEvents txtMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents brancode As System.Windows.Forms.TextBox
    Friend WithEvents refdocno As System.Windows.Forms.TextBox
    Friend WithEvents h_corrcode As System.Windows.Forms.Button
    Friend WithEvents corrcode As System.Windows.Forms.TextBox
    Friend WithEvents corrdesc As System.Windows.Forms.TextBox
    Friend WithEvents cmdSwBranch As System.Windows.Forms.ToolStripButton
    Friend WithEvents h_refdocno As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEdt As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdRev As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPrnt As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents isCancel As System.Windows.Forms.Label
    Friend WithEvents docdate As System.Windows.Forms.DateTimePicker
    Friend WithEvents doctype As System.Windows.Forms.TextBox
    Friend WithEvents docno As System.Windows.Forms.TextBox
    Friend WithEvents invcbal As System.Windows.Forms.TextBox
    Friend WithEvents onlinebank As System.Windows.Forms.TextBox
    Friend WithEvents onlinerefno As System.Windows.Forms.TextBox
    Friend WithEvents h_onlinecode As System.Windows.Forms.Button
    Friend WithEvents onlinecode As System.Windows.Forms.TextBox
    Friend WithEvents collonline As System.Windows.Forms.TextBox
    Friend WithEvents cardbank As System.Windows.Forms.TextBox
    Friend WithEvents cardno As System.Windows.Forms.TextBox
    Friend WithEvents cheqbank As System.Windows.Forms.TextBox
    Friend WithEvents cardcd As System.Windows.Forms.TextBox
    Friend WithEvents collcard As System.Windows.Forms.TextBox
    Friend WithEvents cheqcode As System.Windows.Forms.TextBox
    Friend WithEvents collcash As System.Windows.Forms.TextBox
    Friend WithEvents cashcode As System.Windows.Forms.TextBox
    Friend WithEvents cheqno As System.Windows.Forms.TextBox
    Friend WithEvents collcheq As System.Windows.Forms.TextBox
    Friend WithEvents tcollamnt As System.Windows.Forms.TextBox
    Friend WithEvents invcbalance As System.Windows.Forms.TextBox

    Private Sub RefrForm()
        Dim misAccount, tDatatable As DataTable

        ' True in browse mode and when a blank new receipt starts (AddMode 1, CurRec 0); false
        ' while editing (AddMode 1, CurRec 1), so edits keep the values already on screen.
        If AddMode = VariantType.Empty Or (AddMode = VariantType.Null And CurRec = VariantType.Empty) Then
            isCancel.Visible = False
            txtMessage.Text = ""
            corrcode.Text = ""
            corrdesc.Text = ""
            refdocno.Text = ""
            cashcode.Text = ""
            collcash.Text = 0
            cheqcode.Text = ""
            cheqno.Text = ""
            cheqbank.Text = ""
            collcheq.Text = 0
            cardcd.Text = ""
            cardno.Text = ""
            cardbank.Text = ""
            collcard.Text = 0
            onlinecode.Text = ""
            onlinerefno.Text = ""
            onlinebank.Text = ""
            collonline.Text = 0
            invcbal.Text = 0
            tcollamnt.Text = 0
            invcbalance.Text = 0

            ' No stored record: a new receipt shows "**NEW**" and today's date, while browse mode
            ' leaves docno and the date as they are and shows blank fields.
            If CurRec <= 0 Then
                If AddMode = VariantType.Null Then
                    docno.Text = "**NEW**"
                    docdate.Value = mCurrDate
                End If
            ElseIf Not Len(Trim(docno.Text)) = 0 Then
                mQuery = "select a.* "
                mQuery += "from OEMast" & sYearTag & " a "
                mQuery += "where a.brancode=" & Val(brancode.Text) & " "
                mQuery += "and a.doctype='" & MySqlHelper.EscapeString(Trim(doctype.Text)) & "' and a.docno='" & MySqlHelper.EscapeString(Trim(docno.Text)) & "' "
                tDatatable = getdata(dsnCompType, dsnCompStr, mQuery)
                If (tDatatable.Rows.Count >= 1) Then
                    ' Shows the cancelled label only when iscancel is a positive number; null, 0
                    ' or a negative value hides it.
                    isCancel.Visible = IIf(IsDBNull(tDatatable.Rows(0)("iscancel")), False, IIf(tDatatable.Rows(0)("iscancel") <= 0, False, True))
                    docdate.Value = tDatatable.Rows(0)("docdate")
                    refdocno.Text = IIf(IsDBNull(tDatatable.Rows(0)("refdocno")), "", tDatatable.Rows(0)("refdocno"))
                    corrcode.Text = IIf(IsDBNull(tDatatable.Rows(0)("corrcode")), "", tDatatable.Rows(0)("corrcode"))
                    cashcode.Text = IIf(IsDBNull(tDatatable.Rows(0)("cashcode")), "", tDatatable.Rows(0)("cashcode"))
                    collcash.Text = IIf(IsDBNull(tDatatable.Rows(0)("collcash")), 0, tDatatable.Rows(0)("collcash"))
                    cheqcode.Text = IIf(IsDBNull(tDatatable.Rows(0)("cheqcode")), "", tDatatable.Rows(0)("cheqcode"))
                    collcheq.Text = IIf(IsDBNull(tDatatable.Rows(0)("collcheq")), 0, tDatatable.Rows(0)("collcheq"))
                    cheqno.Text = IIf(IsDBNull(tDatatable.Rows(0)("cheqno")), "", tDatatable.Rows(0)("cheqno"))
                    cheqbank.Text = IIf(IsDBNull(tDatatable.Rows(0)("cheqbank")), "", tDatatable.Rows(0)("cheqbank"))
                    cardcd.Text = IIf(IsDBNull(tDatatable.Rows(0)("cardcd")), "", tDatatable.Rows(0)("cardcd"))
                    cardno.Text = IIf(IsDBNull(tDatatable.Rows(0)("cardno")), "", tDatatable.Rows(0)("cardno"))
                    cardbank.Text = IIf(IsDBNull(tDatatable.Rows(0)("cardbank")), "", tDatatable.Rows(0)("cardbank"))
                    collcard.Text = IIf(IsDBNull(tDatatable.Rows(0)("collcard")), 0, tDatatable.Rows(0)("collcard"))
                    ' The online columns are copied only when not null, and otherwise keep the
                    ' blanks set at the top of this branch.
                    If IsDBNull(tDatatable.Rows(0)("onlinecode")) Then
                    Else
                        onlinecode.Text = tDatatable.Rows(0)("onlinecode")
                    End If
                    If IsDBNull(tDatatable.Rows(0)("onlinerefno")) Then
                    Else
                        onlinerefno.Text = tDatatable.Rows(0)("onlinerefno")
                    End If
                    If IsDBNull(tDatatable.Rows(0)("onlinebank")) Then
                    Else
                        onlinebank.Text = tDatatable.Rows(0)("onlinebank")
                    End If
                    If IsDBNull(tDatatable.Rows(0)("collonline")) Then
                    Else
                        collonline.Text = Val(tDatatable.Rows(0)("collonline"))
                    End If
                End If

            End If
        End If

        ' Runs in every mode, so the party name always follows the current corrcode; when no
        ' account matches, corrdesc keeps its previous text.
        mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & MySqlHelper.EscapeString(corrcode.Text) & "' "
        misAccount = getdata(dsnCompType, dsnCompStr, mQuery)
        If misAccount.Rows.Count >= 1 Then
            corrdesc.Text = IIf(IsDBNull(misAccount.Rows(0)("acctdesc")), "", misAccount.Rows(0)("acctdesc"))
        End If

        ' Refreshing the invoice amount first lets RefrTotal compute the balance against the
        ' current invoice.
        Call refr_refdocno()
        Call RefrTotal()
    End Sub

    Private Sub ActiForm()
        Me.TabControl1.SelectedTab = TabPage1

        ' The date can change only in add or edit mode and only when the global sEdtdateAlow is 1
        ' or more.
        If (AddMode >= 1) And (sEdtdateAlow >= 1) Then
            docdate.Enabled = True
        Else
            docdate.Enabled = False
        End If
        corrcode.ReadOnly = (AddMode < 1)
        h_corrcode.Enabled = (AddMode >= 1)
        collcash.ReadOnly = (AddMode < 1)
        collcheq.ReadOnly = (AddMode < 1)
        cheqno.ReadOnly = (AddMode < 1)
        cheqbank.ReadOnly = (AddMode < 1)
        collcard.ReadOnly = (AddMode < 1)
        cardno.ReadOnly = (AddMode < 1)
        cardbank.ReadOnly = (AddMode < 1)
        onlinecode.ReadOnly = (AddMode < 1)
        h_onlinecode.Enabled = (AddMode >= 1)
        onlinerefno.ReadOnly = (AddMode < 1)
        onlinebank.ReadOnly = (AddMode < 1)
        collonline.ReadOnly = (AddMode < 1)

        ' The invoice reference is editable only for a new receipt (CurRec 0); once a receipt is
        ' stored, its invoice stays fixed even in edit mode.
        If AddMode >= 1 And CurRec <= 0 Then
            refdocno.ReadOnly = False
            h_refdocno.Enabled = True
        Else
            refdocno.ReadOnly = True
            h_refdocno.Enabled = False
        End If

        Call ButtRefr()

        ' In browse mode nothing takes focus; in add or edit mode the date gets focus only if it
        ' is enabled.
        If AddMode = VariantType.Empty Then Exit Sub
        If docdate.Enabled = True Then docdate.Focus()
    End Sub
    Private Sub ButtRefr()
        ' Every button starts disabled except Exit, so each mode enables only what it needs below.
        cmdNew.Enabled = False
        cmdEdt.Enabled = False
        cmdDel.Enabled = False
        cmdSav.Enabled = False
        cmdRev.Enabled = False
        cmdExt.Enabled = True
        cmdPrnt.Enabled = False
        cmdPrev.Enabled = False
        cmdNext.Enabled = False
        cmdCopy.Enabled = False
        cmdSwBranch.Enabled = False

        If AddMode = VariantType.Empty Then
            cmdSwBranch.Enabled = True
            cmdNew.Enabled = AlowAdd
            ' Edit, delete and print also need a stored record (CurRec 1) that is not cancelled;
            ' copy needs only a stored record.
            cmdEdt.Enabled = (AlowEdt) And (CurRec > 0) And (isCancel.Visible = False)
            cmdDel.Enabled = AlowDel And CurRec > 0 And (isCancel.Visible = False)
            cmdPrnt.Enabled = AlowPrnt And (CurRec > 0) And (isCancel.Visible = False)
            cmdCopy.Enabled = CurRec > 0
            cmdSav.Enabled = False
            cmdRev.Enabled = False
            cmdExt.Enabled = True
            cmdPrev.Enabled = True
            cmdNext.Enabled = True
        Else
            ' While adding or editing, only Save, Revert and Exit stay enabled, so navigation and
            ' switching branch cannot drop unsaved input.
            cmdSav.Enabled = True
            cmdRev.Enabled = True
        End If
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Me.TabControl1.SelectedTab = TabPage1

        ' A new receipt can start only from browse mode; AddMode 1 with CurRec 0 makes RefrForm
        ' clear the fields and show "**NEW**".
        If AddMode = VariantType.Empty Then
            AddMode = VariantType.Null
            CurRec = VariantType.Empty
            Call InitReco()
        Else

        End If

    End Sub

    Private Sub cmdEdt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdt.Click
        Me.TabControl1.SelectedTab = TabPage1
        ' Edit skips RefrForm, so the loaded values stay on screen, and CurRec stays 1, which
        ' keeps the invoice reference locked.
        If AddMode = VariantType.Empty Then AddMode = VariantType.Null
        Call ActiForm()
    End Sub

    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        Me.TabControl1.SelectedTab = TabPage1
        ' Despite the button's name, this path cancels the receipt and does not remove its row.
        misErrors = VariantType.Empty

        If AddMode = VariantType.Empty Then

            Dim oDate As Date = docdate.Value
            Dim sLastDate As String = ""
            Dim opt As Object

            ' Reads the latest posted date from adsetup; receipts dated on or before it cannot be
            ' cancelled.
            sLastDate = getitem(dsnCompType, dsnCompStr, "select max(postdate) as postdate from adsetup ")

            ' No posted date, or a blank one, allows the cancel; otherwise the receipt date,
            ' formatted with sDtQuery, is compared as text with the posted date, so that format
            ' must sort in date order.
            If IsDBNull(sLastDate) Then
            ElseIf Len(Trim(sLastDate)) <= 0 Then
            ElseIf Format(oDate, sDtQuery) <= Trim(sLastDate) Then
                MsgBox("Cannot delete transactions in Posted Period", MsgBoxStyle.OkOnly, "WARNING")
                misErrors += 1
            End If
            If misErrors > 0 Then
                Exit Sub
            End If

            opt = MsgBox("Are You Sure, Cancel this document ?", MsgBoxStyle.YesNo, "Question")
            If opt = MsgBoxResult.Yes Then
                misErrors = VariantType.Empty
                mErrMessage = ""
                ' Marks the receipt cancelled and records the user and the current time to the
                ' minute; branch, type and number pick the row.
                mQuery = "Update OEMast" & sYearTag & " set "
                mQuery += "iscancel=1,"
                mQuery += "cancuser='" & MySqlHelper.EscapeString(sUserId) & "',"
                mQuery += "cancdttm='" & Format(Now, "yyyy/MM/dd HH:mm") & "' where "
                mQuery += "brancode=" & Val(brancode.Text) & " and doctype='" & MySqlHelper.EscapeString(doctype.Text) & "' and docno='" & MySqlHelper.EscapeString(docno.Text) & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)

                ' The GL link is removed only after the update succeeds; on failure the GL entries
                ' stay and the error is shown in the status bar and a message box.
                If Len(Trim(mErrMessage)) <= 0 Then Call ADGLLink.RemoveGLLink(brancode.Text, doctype.Text, docno.Text)
                If Len(Trim(mErrMessage)) > 0 Then
                    misErrors += 1
                    txtMessage.Text = mErrMessage
                    MsgBox("Cancellation Failed ...... " & Trim(mErrMessage))
                    Exit Sub
                End If

                MsgBox("Document Cancelled Seccessfully!")
                refdocno.Text = ""
                ' The screen goes back to browse mode, and InitReco loads the cancelled record again
                ' by its number.
                AddMode = VariantType.Empty
                CurRec = VariantType.Empty
                Call InitReco()
            End If
        End If
    End Sub

    Private Sub OEUpdtCRV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tRights As DataTable
        ' The receipt type and the invoice type are fixed here and used by every query on this
        ' form.
        doctype.Text = "CRV"
        refdoctype.Text = "CSL"
        brancode.Text = sBranCode
        mCurrDate = Today
        ' A user without a rights row for this form may only browse.
        tRights = getdata(dsnCompType, dsnCompStr, "select * from userrights where userid=@p0 and formname=@p1", sUserId, Me.Name)
        ' Each right is on when its column reads as a number above 0.
        If tRights.Rows.Count >= 1 Then
            AlowAdd = Val(tRights.Rows(0)("alowadd")) > 0
            AlowEdt = Val(tRights.Rows(0)("alowedt")) > 0
            AlowDel = Val(tRights.Rows(0)("alowdel")) > 0
            AlowPrnt = Val(tRights.Rows(0)("alowprnt")) > 0
        End If
        ' The form opens in browse mode, and since docno starts empty, no record is found and the
        ' fields show blank.
        AddMode = VariantType.Empty
        Call InitReco()
    End Sub

    Private Sub InitReco()
        ' In browse mode the record pointer follows the stored record whose number is on screen.
        If AddMode = VariantType.Empty Then
            ' vbNull is 1, so CurRec becomes 1 when branch, type and number match a stored row and
            ' 0 when they do not.
            CurRec = IIf(check_tranexist(dsnCompType, dsnCompStr, "OEMast" & sYearTag, "brancode=@p0 and doctype=@p1 and docno=@p2", Val(brancode.Text), Trim(doctype.Text), Trim(docno.Text)), vbNull, VariantType.Empty)
        End If
        ' RefrForm must run first because ActiForm and ButtRefr read CurRec and the cancelled
        ' label that it sets.
        Call RefrForm()
        Call ActiForm()
    End Sub

    Private Sub refr_refdocno()
        ' The amount of the invoice, 0 when there is none.
        mQuery = "select vochamnt from glmast" & sYearTag & " where brancode=@p0 and vochtype=@p1 and vochno=@p2"
        ' The parameters bind in order: branch number, invoice type and invoice number.
        invcbal.Text = Val(getitem(dsnCompType, dsnCompStr, mQuery, Val(brancode.Text), Trim(refdoctype.Text), Trim(refdocno.Text)))
    End Sub

    Private Sub RefrTotal()
        ' Val reads only the leading number of each box, so amounts must be typed without thousand
        ' separators. With cash 500, cheque 300, card 0 and online 200, the total is 1000; against
        ' an invoice of 1200, the balance is 200.
        tcollamnt.Text = Val(collcash.Text) + Val(collcheq.Text) + Val(collcard.Text) + Val(collonline.Text)
        invcbalance.Text = Val(invcbal.Text) - Val(tcollamnt.Text)
    End Sub

    Private Sub h_refdocno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_refdocno.Click
        ' The help list opens only in add or edit mode; it picks a voucher number of type
        ' refdoctype for this branch.
        If AddMode >= 1 Then
            refdocno.Text = HelpShow("refdocno", Me.Name, refdoctype.Text, "vochno", brancode.Text, "")
            ' Calling the lost-focus handler directly refreshes the invoice amount and the balance
            ' right after a pick.
            Call refdocno_LostFocus(sender, e)
            refdocno.Focus()
        End If
    End Sub

    Private Sub refdocno_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles refdocno.LostFocus
        Call refr_refdocno()
        Call RefrTotal()
    End Sub

    ''' <summary>
    ''' Any of the four amount boxes losing focus recomputes the total and the balance.
    ''' </summary>
    Private Sub collamnt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles collcash.LostFocus, collcheq.LostFocus, collcard.LostFocus, collonline.LostFocus
        Call RefrTotal()
    End Sub

    Private Sub cmdPrevNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrev.Click, cmdNext.Click
        Dim mdocno As String
        ' The stored receipt just before or after this number, of the same branch and type.
        mQuery = IIf(sender Is cmdPrev, "select max(docno) from OEMast" & sYearTag & " where docno<@p2", "select min(docno) from OEMast" & sYearTag & " where docno>@p2")
        mdocno = getitem(dsnCompType, dsnCompStr, mQuery & " and brancode=@p0 and doctype=@p1", Val(brancode.Text), Trim(doctype.Text), Trim(docno.Text))
        ' An empty result leaves the screen on the current receipt.
        If Len(Trim(mdocno)) = 0 Then Exit Sub
        docno.Text = mdocno
        AddMode = VariantType.Empty
        Call InitReco()
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ' A new receipt that keeps the fields of the loaded one.
        AddMode = VariantType.Null
        CurRec = VariantType.Empty
        docno.Text = "**NEW**"
        docdate.Value = mCurrDate
        isCancel.Visible = False
        Call ActiForm()
    End Sub

    Private Sub cmdPrnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrnt.Click
        ' Prints a preview of the receipt as it stands on screen, not as stored; PrintReceipt
        ' draws it on one page.
        Dim doc As New Printing.PrintDocument
        AddHandler doc.PrintPage, AddressOf PrintReceipt
        Using dlg As New PrintPreviewDialog With {.Document = doc}
            dlg.ShowDialog()
        End Using
    End Sub

    Private Sub PrintReceipt(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' All values come from the form's controls, so an unsaved edit prints as shown.
        Dim sText As String = "Cash Receipt Voucher " & docno.Text & "    Date " & Format(docdate.Value, "dd/MM/yyyy") & vbCrLf & vbCrLf
        sText += "Party: " & corrcode.Text & " " & corrdesc.Text & vbCrLf
        sText += "Invoice: " & refdoctype.Text & " " & refdocno.Text & "    Amount " & invcbal.Text & vbCrLf & vbCrLf
        sText += "Cash: " & cashcode.Text & "    " & collcash.Text & vbCrLf
        sText += "Cheque: " & cheqcode.Text & "    " & collcheq.Text & "    " & cheqno.Text & " " & cheqbank.Text & vbCrLf
        sText += "Card: " & cardcd.Text & "    " & collcard.Text & "    " & cardno.Text & " " & cardbank.Text & vbCrLf
        sText += "Online: " & onlinecode.Text & "    " & collonline.Text & "    " & onlinerefno.Text & " " & onlinebank.Text & vbCrLf & vbCrLf
        sText += "Total Collected: " & tcollamnt.Text
        ' The text is drawn at the top-left of the page margins in the form's font, with no
        ' wrapping.
        e.Graphics.DrawString(sText, Me.Font, Brushes.Black, e.MarginBounds.Location)
    End Sub

    Private Sub cmdSwBranch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSwBranch.Click
        Dim mbrancode As String = InputBox("Branch Code", "Switch Branch", brancode.Text)
        ' A blank entry, which is also what InputBox returns on Cancel, keeps the current branch.
        If Len(Trim(mbrancode)) = 0 Then Exit Sub
        brancode.Text = Trim(mbrancode)
        ' Clearing docno makes InitReco find no record, so the new branch opens blank in browse
        ' mode.
        docno.Text = ""
        AddMode = VariantType.Empty
        Call InitReco()
    End Sub

    Private Sub cmdExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExt.Click
        Me.Close()
    End Sub

End Class
