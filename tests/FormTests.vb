''' <summary>
''' These tests drive the cash receipt form OEUpdtCRV through its buttons, lookups and dialogs, then
''' check both the form's fields and the rows in OEMast, gltranlink and glmast. Each test opens the
''' form before seeding receipts, and then browses to them with Next, Previous or Find. The module
''' globals sUserId and sYearTag are read by the code at run time, so tests that change them build a
''' fresh form afterwards. Queries compare several columns at once by joining them with concat_ws or
''' group_concat into one string.
''' </summary>
Public Class BrowseTests
    <Fact> Sub StartIsBrowseModeWithTheUsersRights()
        Dim f = OpenForm()
        Assert.True(f.cmdNew.Enabled AndAlso f.cmdPrev.Enabled AndAlso f.cmdSwBranch.Enabled)
        Assert.False(f.cmdSav.Enabled OrElse f.cmdEdt.Enabled)
        Assert.True(f.corrcode.ReadOnly)
        Assert.Equal("1", f.brancode.Text)
        AddReceipt("261200001", Today)
        ' The user global is changed before a new form is built, and the checks below expect that
        ' user to get none of the entry, cancel or print buttons.
        sUserId = "GUEST"
        f = New OEUpdtCRV
        f.Show()
        f.cmdNext.PerformClick()
        Assert.Equal("2001", f.corrcode.Text)
        Assert.False(f.cmdNew.Enabled OrElse f.cmdEdt.Enabled OrElse f.cmdDel.Enabled OrElse f.cmdPrnt.Enabled)
    End Sub

    <Fact> Sub NewIsBlankWithTodayAndUnlocked()
        Dim f = OpenForm()
        AddReceipt("261200001", Today)
        ' exec_sql returns an empty string on success. The bank names are set here so the New
        ' check can show that they are cleared.
        Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "update OEMast set cheqbank='City Bank',cardbank='Gulf Bank'"))
        f.cmdNext.PerformClick()
        f.cmdNew.PerformClick()
        Assert.Equal("**NEW**", f.docno.Text)
        Assert.Equal(Today, f.docdate.Value.Date)
        ' Joining the three fields with bars gives exactly two bars only when all three are empty.
        Assert.Equal("||", String.Join("|", f.corrcode.Text, f.cheqbank.Text, f.cardbank.Text))
        Assert.False(f.corrcode.ReadOnly OrElse f.collcash.ReadOnly OrElse f.refdocno.ReadOnly)
        Assert.True(f.cmdSav.Enabled AndAlso f.h_corrcode.Enabled)
    End Sub

    <Fact> Sub EditUnlocksTheLoadedReceiptAndRevertShowsItsStoredValues()
        Dim f = OpenForm()
        AddReceipt("261200001", Today)
        f.cmdNext.PerformClick()
        Assert.Equal("250.00", f.collcash.Text)
        f.cmdEdt.PerformClick()
        Assert.False(f.collcash.ReadOnly)
        ' In edit mode the amounts unlock, but the invoice reference stays locked.
        Assert.True(f.refdocno.ReadOnly)
        f.collcash.Text = "999"
        ' Revert clears CurRec and AddMode before reloading, so the stored 250.00 comes back and
        ' the form returns to browse mode.
        f.cmdRev.PerformClick()
        Assert.Equal("250.00", f.collcash.Text)
        Assert.Equal("261200001", f.docno.Text)
        Assert.True(f.collcash.ReadOnly)
        Assert.True(f.cmdEdt.Enabled)
    End Sub

    <Fact> Sub AYearTaggedSetupBrowsesItsOwnTables()
        Dim f = OpenForm()
        AddReceipt("261200001", Today)
        For Each table In {"OEMast", "glmast", "glaccts"}
            ' Every query appends sYearTag to its table names. With the tag 26 the form reads the
            ' copied tables, so the party 2002, which is set only in OEMast26, proves which table
            ' was read.
            Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "drop table if exists " & table & "26; create table " & table & "26 as select * from " & table))
        Next
        Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "update OEMast26 set corrcode='2002'"))
        sYearTag = "26"
        f = New OEUpdtCRV
        f.Show()
        f.cmdNext.PerformClick()
        Assert.Equal("2002", f.corrcode.Text)
    End Sub
End Class

Public Class LookupTests
    <Fact> Sub HelpButtonAndF2FillTheCode()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        ' HelpShow titles its popup with the form name, a dash and the help code.
        Assert.Equal({"OEUpdtCRV - acctcode"}, Answer(AddressOf f.h_corrcode.PerformClick, Pick("2002")))
        Assert.Equal("2002", f.corrcode.Text)
        f.collcash.Focus()
        ' Moving focus fires the party code's LostFocus, which in entry mode fills the description
        ' from glaccts.
        Assert.Equal("Nour Trading", f.corrdesc.Text)
        ' OnKeyDown is protected, so reflection raises KeyDown with F2, which opens the account
        ' lookup while AddMode is 1 or more.
        Answer(Sub() GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.onlinecode, {New KeyEventArgs(Keys.F2)}), Pick("1004"))
        Assert.Equal("1004", f.onlinecode.Text)
    End Sub

    <Fact> Sub LeavingAnUnknownCodeWarns()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.cheqcode.Focus()
        f.cheqcode.Text = "9999"
        ' Leaving the code fires its LostFocus. The glaccts query runs in any mode, but the
        ' warning shows only in the entry mode that New sets.
        Assert.Equal({"Invalid Code, Please re-enter correct one!"}, Answer(AddressOf f.collcheq.Focus, Ok))
    End Sub

    <Fact> Sub FindLoadsThePickedReceiptAndEscLeavesTheForm()
        Dim f = OpenForm()
        AddReceipt("261200001", Today)
        AddReceipt("261200002", Today.AddDays(-1))
        Answer(AddressOf f.cmdFind.PerformClick, Pick("261200002"))
        Assert.Equal("261200002", f.docno.Text)
        Assert.Equal(Today.AddDays(-1), f.docdate.Value.Date)
        Assert.True(f.cmdEdt.Enabled)
        ' A cancelled lookup makes HelpShow return an empty string, so Find exits and the loaded
        ' receipt stays.
        Answer(AddressOf f.cmdFind.PerformClick, Sub(box) box.DialogResult = DialogResult.Cancel)
        Assert.Equal("261200002", f.docno.Text)
    End Sub

    <Fact> Sub PickedInvoiceShowsItsAmountAndTheBalanceFollows()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        Answer(AddressOf f.h_refdocno.PerformClick, Pick("CSL0001"))
        Assert.Equal("CSL0001", f.refdocno.Text)
        Assert.Equal("1500", f.invcbal.Text)
        f.collcash.Focus()
        f.collcash.Text = "400"
        f.collcard.Focus()
        Assert.Equal("400", f.tcollamnt.Text)
        ' The invoice amount of 1500 less the 400 collected leaves 1100.
        Assert.Equal("1100", f.invcbalance.Text)
    End Sub
End Class

Public Class SaveTests
    <Fact> Sub NewReceiptIsNumberedStoredPostedAndOnTheInvoice()
        Dim f = OpenForm()
        ' This is the first number of the month: yyMM of the document date followed by 00001. The
        ' second save below gets 00002.
        Dim mdocno As String = Format(Today, "yyMM") & "00001"
        Assert.Empty(SaveNew(f, "1000"))
        Assert.Equal(mdocno, f.docno.Text)
        Assert.True(f.cmdEdt.Enabled AndAlso f.collcash.ReadOnly)
        Assert.Equal("2001|CSL0001|1001|1000.00|1003|500.00|1500.00|0|ADMIN", Item("select concat_ws('|',corrcode,refdocno,cashcode,collcash,cardcd,collcard,tcollamnt,iscancel,entruser) from OEMast where docno=@p0", mdocno))
        ' Ordering by debit amount lists the 1000 cash debit, then the 500 card debit, then the
        ' party's zero-debit credit of the 1500 total.
        Assert.Equal("CRV_CASH 1001 1000.00 0.00|CRV_CARD 1003 500.00 0.00|CRV 2001 0.00 1500.00", Item("select group_concat(concat_ws(' ',trantype,acctcode,dramnt,cramnt) order by dramnt desc separator '|') from gltranlink where vochno=@p0", mdocno))
        Assert.Equal("1000.00 0.00 500.00 0.00 1500.00", Item("select concat_ws(' ',collcash,collcheq,collcard,collonline,tcollamnt) from glmast where vochno='CSL0001'"))
        ' Saving cancels the referenced invoice's CSL collection postings, and only CSL_CASH is
        ' expected among them.
        Assert.Equal("CSL_CASH", Item("select group_concat(trantype) from gltranlink where vochno='CSL0001' and iscancel=1"))
        ' entrdttm is stored as yyyy/MM/dd HH:mm text, and the two-minute window covers the
        ' dropped seconds.
        Assert.InRange(Date.Parse(Item("select entrdttm from OEMast where docno=@p0", mdocno)), Now.AddMinutes(-2), Now)
        Assert.Empty(SaveNew(f, "100"))
        Assert.Equal(Format(Today, "yyMM") & "00002", f.docno.Text)
    End Sub

    <Fact> Sub EditedReceiptKeepsItsNumberAndItsPostingsAreRewritten()
        Dim f = OpenForm()
        SaveNew(f, "1000")
        f.cmdEdt.PerformClick()
        f.collcash.Text = "700"
        ' An empty answer means the save showed no dialog at all.
        Assert.Empty(Answer(AddressOf f.cmdSav.PerformClick))
        Assert.Equal("1", Item("select count(*) from OEMast"))
        Assert.Equal("1200.00", Item("select tcollamnt from OEMast where docno=@p0", f.docno.Text))
        ' Cash 700 plus card 500 gives 1200. Because GenrGLLink deletes the old postings first,
        ' three rows remain, with debits equal to credits.
        Assert.Equal("3 1200.00 1200.00", Item("select concat_ws(' ',count(*),sum(dramnt),sum(cramnt)) from gltranlink where vochtype='CRV'"))
    End Sub

    <Fact> Sub AFailedInvoiceUpdateIsReportedAndLeavesTheInvoicesPostings()
        Dim f = OpenForm()
        ' When the glmast update fails, its message skips the gltranlink update, so none of the
        ' invoice's postings are cancelled.
        Using Hold("glmast")
            Assert.StartsWith("Saving Failed", SaveNew(f, "1000").Single())
        End Using
        Assert.Equal("0", Item("select sum(iscancel) from gltranlink where vochno='CSL0001'"))
    End Sub

    <Fact> Sub EachCheckRefusesWithItsMessageAndSavesNothing()
        Dim f = OpenForm()
        f.cmdNew.PerformClick()
        f.collcash.Text = "100"
        ' Each check runs only while the earlier ones pass. A nonzero cash amount with no cash
        ' code fails next, then a zero total, then a date outside the open period.
        Assert.Equal({"Invalid Party Code, Document cannot be Saved!"}, Answer(AddressOf f.cmdSav.PerformClick, Ok))
        f.corrcode.Text = "2001"
        Assert.Equal({"Invalid Cash Collection A/c Code, Document cannot be Saved!"}, Answer(AddressOf f.cmdSav.PerformClick, Ok))
        f.collcash.Text = "0"
        Assert.Equal({"Invalid Amount Collected, Document cannot be Saved!"}, Answer(AddressOf f.cmdSav.PerformClick, Ok))
        f.cashcode.Text = "1001"
        f.collcash.Text = "100"
        f.docdate.Value = Today.AddYears(-2)
        Assert.Equal({"Invalid Date"}, Answer(AddressOf f.cmdSav.PerformClick, Ok))
        Assert.Equal("0", Item("select count(*) from OEMast"))
        ' No number is given because numbering happens only after every check passes.
        Assert.Equal("**NEW**", f.docno.Text)
    End Sub
End Class

Public Class CancelTests
    <Fact> Sub ConfirmedCancelFlagsTheReceiptAndRemovesItsPostings()
        Dim f = OpenForm()
        SaveNew(f, "1000")
        Assert.Equal({"Are You Sure, Cancel this document ?"}, Answer(AddressOf f.cmdDel.PerformClick, No))
        Using Hold("OEMast")
            Assert.StartsWith("Cancellation Failed", Answer(AddressOf f.cmdDel.PerformClick, Yes, Ok).Last())
        End Using
        ' After the failed cancel, the receipt is still active and its three postings remain.
        Assert.Equal("0 3", Item("select concat_ws(' ',iscancel,(select count(*) from gltranlink where vochtype='CRV')) from OEMast"))
        Assert.Equal({"Are You Sure, Cancel this document ?", "Document Cancelled Seccessfully!"}, Answer(AddressOf f.cmdDel.PerformClick, Yes, Ok))
        Assert.Equal("1 ADMIN 0", Item("select concat_ws(' ',iscancel,cancuser,(select count(*) from gltranlink where vochtype='CRV')) from OEMast where cancdttm<>''"))
        Assert.True(f.isCancel.Visible)
        Assert.False(f.cmdEdt.Enabled OrElse f.cmdDel.Enabled OrElse f.cmdPrnt.Enabled)
    End Sub

    <Fact> Sub PostedPeriodIsRefusedAndALaterCancelStillWorks()
        Dim f = OpenForm()
        ' A posting date five days back puts the receipt dated ten days back inside the posted
        ' period, while the new receipt saved today is outside it.
        Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "update adsetup set postdate=@p0", Format(Today.AddDays(-5), "yyyy/MM/dd")))
        AddReceipt("000000001", Today.AddDays(-10))
        SaveNew(f, "1000")
        f.cmdPrev.PerformClick()
        Assert.Equal({"Cannot delete transactions in Posted Period"}, Answer(AddressOf f.cmdDel.PerformClick, Ok))
        f.cmdNext.PerformClick()
        Assert.Equal(2, Answer(AddressOf f.cmdDel.PerformClick, Yes, Ok).Count)
        ' Ordered by docno, the older receipt stays active and the newer one is cancelled.
        Assert.Equal("0 1", Item("select group_concat(iscancel order by docno separator ' ') from OEMast"))
    End Sub
End Class

Public Class ToolbarTests
    <Fact> Sub PreviousAndNextStepThroughTheBranchsReceipts()
        Dim f = OpenForm()
        AddReceipt("261200001", Today)
        AddReceipt("261200002", Today)
        f.cmdNext.PerformClick()
        f.cmdNext.PerformClick()
        Assert.Equal("261200002", f.docno.Text)
        f.cmdNext.PerformClick()
        ' Next on the last receipt leaves that receipt loaded.
        Assert.Equal("261200002", f.docno.Text)
        f.cmdPrev.PerformClick()
        Assert.Equal("261200001", f.docno.Text)
        Assert.True(f.cmdEdt.Enabled)
    End Sub

    <Fact> Sub CopyStartsANewReceiptFromTheLoadedOne()
        Dim f = OpenForm()
        AddReceipt("261200001", Today.AddDays(-1))
        f.cmdNext.PerformClick()
        f.cmdCopy.PerformClick()
        Assert.Equal("**NEW**", f.docno.Text)
        Assert.Equal(Today, f.docdate.Value.Date)
        Assert.Equal("2001", f.corrcode.Text)
        Assert.Empty(Answer(AddressOf f.cmdSav.PerformClick))
        ' Two rows totalling 500.00 show that the copy was saved as a separate receipt with the
        ' loaded amounts.
        Assert.Equal("2 500.00", Item("select concat_ws(' ',count(*),sum(tcollamnt)) from OEMast"))
    End Sub

    <Fact> Sub PrintPreviewsTheLoadedReceipt()
        Dim f = OpenForm()
        AddReceipt("261200001", Today)
        f.cmdNext.PerformClick()
        Dim pages As Integer
        Assert.Single(Answer(AddressOf f.cmdPrnt.PerformClick,
            Sub(box)
                ' PreviewPrintController renders the pages into memory, so the page count can be
                ' read without a printer.
                Dim pc As New Drawing.Printing.PreviewPrintController
                CType(box, PrintPreviewDialog).Document.PrintController = pc
                CType(box, PrintPreviewDialog).Document.Print()
                pages = pc.GetPreviewPageInfo().Length
                box.Close()
            End Sub))
        Assert.Equal(1, pages)
    End Sub

    <Fact> Sub SwitchBranchBrowsesTheGivenBranch()
        Dim f = OpenForm()
        AddReceipt("261200001", Today)
        f.cmdNext.PerformClick()
        Answer(AddressOf f.cmdSwBranch.PerformClick, Sub(box) box.DialogResult = DialogResult.Cancel)
        Assert.Equal("261200001", f.docno.Text)
        Answer(AddressOf f.cmdSwBranch.PerformClick,
            Sub(box)
                box.Controls.OfType(Of TextBox).First().Text = "2"
                box.DialogResult = DialogResult.OK
            End Sub)
        Assert.Equal("2", f.brancode.Text)
        ' Branch 2 has no receipts, so the form shows no number and Next still finds none.
        Assert.Equal("", f.docno.Text)
        Assert.False(f.cmdEdt.Enabled)
        f.cmdNext.PerformClick()
        Assert.Equal("", f.docno.Text)
    End Sub

    <Fact> Sub ExitClosesTheForm()
        Dim f = OpenForm()
        f.cmdExt.PerformClick()
        ' Exit closes the form, which leaves it disposed.
        Assert.True(f.IsDisposed)
    End Sub
End Class
