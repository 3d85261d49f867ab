' Saves a collection document shown on the form, and supports the account-code lookups used while
' entering it. The save handler first validates the entry. In add mode it assigns a document
' number from the branch, doctype and month of the date. It inserts a key-only row into OEMast
' when none exists, then updates every field. After that it calls ADGLLink.GenrGLLink, copies the
' collection amounts onto the referenced glmast voucher and flags that voucher's collection link
' rows in gltranlink as cancelled. Revert and find reload through InitReco after clearing AddMode,
' and each account field opens HelpShow from a button or F2 only while AddMode is at least 1,
' checking the code against glaccts when focus leaves.
Partial Public Class OEUpdtCRV
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The save runs in a fixed order: validation, numbering, the OEMast insert-or-update,
    ''' GenrGLLink, then the two GL statements. Any failure shows a message and exits, leaving the
    ''' form in its current mode.
    ''' </summary>
    Private Sub cmdsav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSav.Click
        '=========================================================================
        '   purpose: to save the data which is displayed on the form in database
        '=========================================================================
        'check for validations before Saving Data
        Call RefrTotal()
        ' The counter is reset after RefrTotal, so only the checks below decide whether saving
        ' goes on, whatever an earlier attempt left in it.
        misErrors = 0
        ' Every check first tests misErrors <= 0, so only the first failing rule shows a message.
        ' For example, a missing party code together with a cash amount of 150 and no cash account
        ' reports only the party code.
        If misErrors <= 0 And IsDBNull(docdate.Value) = True Then
            MsgBox("Date not properly entered!", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If

        If misErrors <= 0 And Len(Trim(corrcode.Text)) <= 0 Then
            MsgBox("Invalid Party Code, Document cannot be Saved!", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        ' An account code is required only when its matching amount is nonzero. A cash amount of 0
        ' with an empty cashcode passes, but 150 with an empty cashcode fails. The same rule
        ' repeats for cheque, card and online.
        If misErrors <= 0 And Len(Trim(cashcode.Text)) <= 0 And Val(collcash.Text) <> 0 Then
            MsgBox("Invalid Cash Collection A/c Code, Document cannot be Saved!", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And Len(Trim(cheqcode.Text)) <= 0 And Val(collcheq.Text) <> 0 Then
            MsgBox("Invalid Cheque Collection A/c Code, Document cannot be Saved!", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And Len(Trim(cardcd.Text)) <= 0 And Val(collcard.Text) <> 0 Then
            MsgBox("Invalid Card Collection A/c Code, Document cannot be Saved!", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And Len(Trim(onlinecode.Text)) <= 0 And Val(collonline.Text) <> 0 Then
            MsgBox("Invalid Online Collection A/c Code, Document cannot be Saved!", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        ' Val of blank or non-numeric text gives 0, so an empty total fails this check just like a
        ' negative one.
        If misErrors <= 0 And Val(tcollamnt.Text) <= 0 Then
            MsgBox("Invalid Amount Collected, Document cannot be Saved!", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        ' Focus returns to the date field whichever of the checks above failed.
        If misErrors > 0 Then
            docdate.Focus()
            Exit Sub
        End If
        Dim mdocdate As Date = docdate.Value
        ' ChckPerd decides whether the date is acceptable. A False result stops the save before
        ' any number is assigned or any row is written.
        Dim mchkdate As Boolean = ChckPerd(docdate.Value)
        If mchkdate = False Then
            MsgBox("Invalid Date", vbOKOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors > 0 Then
            Exit Sub
        End If
        'generate new number for add mode
        If Val(docno.Text) <= 0 Then
            ' A docno of zero or blank means a new document. The next number is the highest docno
            ' for this branch and doctype whose first four characters equal the date's yyMM, plus
            ' one, padded to nine digits.
            Dim mmaxno As String = ""
            Dim mmaxquery As String = "select max(docno) as MAXDOCNO "
            mmaxquery = mmaxquery & "from OEMast" & sYearTag & " "
            mmaxquery = mmaxquery & "where brancode=" & Val(brancode.Text) & " and doctype='" & Replace(doctype.Text, "'", "''") & "' "
            mmaxquery = mmaxquery & "and left(docno,4)='" & Format(mdocdate, "yyMM") & "' "
            Dim dmax As DataTable = getdata(dsnCompType, dsnCompStr, mmaxquery)
            If dmax.Rows.Count >= 1 Then
                ' No matching document gives a NULL maximum, so numbering for that prefix starts
                ' at the prefix followed by 00001.
                If IsDBNull(dmax.Rows(0)("MAXDOCNO")) Then
                    mmaxno = Format(mdocdate, "yyMM") & "00001"
                Else
                    ' Val turns the stored text into a number, so a maximum of 123400042 becomes
                    ' 123400043. The four-digit prefix carries over inside the number itself.
                    mmaxno = Format(Val(dmax.Rows(0)("MAXDOCNO")) + 1, "000000000")
                End If
            Else
                mmaxno = Format(mdocdate, "yyMM") & "00001"
            End If
            ' Writing the number back to docno lets the existence check and both statements below
            ' key on it.
            docno.Text = mmaxno
        End If
        txtMessage.Text = ""
        misErrors = 0
        ' The message is cleared so that the modify path, which runs no insert, reaches the update
        ' with an empty message.
        mErrMessage = ""
        'seacrh the record which is going to be modified now.
        mQuery = "brancode=" & Val(brancode.Text) & " and doctype='" & Trim(Replace(doctype.Text, "'", "''")) & "' "
        mQuery = mQuery & "and docno='" & Trim(Replace(docno.Text, "'", "''")) & "' "
        ' The branch, doctype and docno key decides between modify mode, when the row exists, and
        ' add mode.
        Dim mchkflg As Boolean = check_tranexist(dsnCompType, dsnCompStr, "OEMast" & sYearTag, mQuery) 'checks for existence of record
        If mchkflg = True Then   'means programme is running in modify mode
        Else                     ''means programme is running in Add mode
            ' Add mode inserts only the key columns with cancel flags and entry user and time. The
            ' common update below fills every other column, so add and modify share one write
            ' path.
            mQuery = "Insert Into OEMast" & sYearTag & "(brancode,doctype,docno,iscancel,cancuser,cancdttm,entruser,entrdttm) "
            mQuery = mQuery & "Values(" & Val(brancode.Text) & ",'" & Replace(doctype.Text, "'", "''") & "',"
            mQuery = mQuery & "'" & Replace(docno.Text, "'", "''") & "',"
            mQuery = mQuery & "0,'','','" & sUserId & "','" & Format(Now, "yyyy/MM/dd HH:mm") & "'"
            mQuery = mQuery & ")"
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery) 'execute the cmd and returns error message if fails
            If Len(Trim(mErrMessage)) <= 0 Then 'no error means record has been inserted
                CurRec = vbNull 'set the currentrecord pointer to newly created record
            Else
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If
        ' This holds after a successful insert and in modify mode, because a failed insert has
        ' already exited.
        If Len(Trim(mErrMessage)) <= 0 Then
            '    now start saving the record
            mQuery = "Update OEMast" & sYearTag & " Set "
            mQuery = mQuery & "docdate='" & Format(docdate.Value, "yyyy/MM/dd") & "',"
            mQuery = mQuery & "corrcode='" & Replace(corrcode.Text, "'", "''") & "',"
            mQuery = mQuery & "refbrancode=" & Val(brancode.Text) & ","
            mQuery = mQuery & "refdoctype='" & Replace(refdoctype.Text, "'", "''") & "',"
            mQuery = mQuery & "refdocno='" & Replace(refdocno.Text, "'", "''") & "',"
            mQuery = mQuery & "cashcode='" & Trim(Replace(cashcode.Text, "'", "''")) & "',"
            mQuery = mQuery & "collcash=" & Val(collcash.Text) & ","
            mQuery = mQuery & "cheqcode='" & Trim(Replace(cheqcode.Text, "'", "''")) & "',"
            mQuery = mQuery & "collcheq=" & Val(collcheq.Text) & ","
            mQuery = mQuery & "cheqno='" & Trim(Replace(cheqno.Text, "'", "")) & "',"
            mQuery = mQuery & "cheqbank='" & Trim(Replace(cheqbank.Text, "'", "")) & "',"
            mQuery = mQuery & "cardcd='" & Trim(Replace(cardcd.Text, "'", "''")) & "',"
            mQuery = mQuery & "collcard=" & Val(collcard.Text) & ","
            mQuery = mQuery & "cardno='" & Trim(Replace(cardno.Text, "'", "")) & "',"
            mQuery = mQuery & "cardbank='" & Trim(Replace(cardbank.Text, "'", "")) & "',"
            mQuery = mQuery & "onlinecode='" & Trim(Replace(onlinecode.Text, "'", "''")) & "',"
            mQuery = mQuery & "collonline=" & Val(collonline.Text) & ","
            mQuery = mQuery & "onlinerefno='" & Trim(Replace(onlinerefno.Text, "'", "")) & "',"
            mQuery = mQuery & "onlinebank='" & Trim(Replace(onlinebank.Text, "'", "")) & "',"
            mQuery = mQuery & "tcollamnt=" & Val(tcollamnt.Text) & ","
            ' These are fixed values written on every save, not taken from the form. The next line
            ' also clears any cancellation flags on the document.
            mQuery = mQuery & "drcrtype='Ç',drcrsign=-1,"
            mQuery = mQuery & "iscancel=0,cancuser='',cancdttm='',"
            mQuery = mQuery & "updtuser='" & sUserId & "',"
            ' Timestamps are stored as text formatted to the minute, as yyyy/MM/dd HH:mm, matching
            ' the entry time written by the insert.
            mQuery = mQuery & "updtdttm='" & Format(Now, "yyyy/MM/dd HH:mm") & "' where "
            mQuery = mQuery & "brancode=" & Val(brancode.Text) & " and doctype='" & Trim(Replace(doctype.Text, "'", "''")) & "' "
            mQuery = mQuery & "and docno='" & Trim(Replace(docno.Text, "'", "''")) & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery) 'execute the cmd and returns error message if fails  
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If

        ' By this point the OEMast row has been written, since every earlier failure exits.
        ' GenrGLLink receives the raw text of branch, doctype and docno.
        Call ADGLLink.GenrGLLink(brancode.Text, doctype.Text, docno.Text)
        'save in glmast table
        If Len(Trim(mErrMessage)) <= 0 Then
            ' The collection amounts are copied onto the glmast voucher this document refers to,
            ' matched in the form's branch by refdoctype as vochtype and refdocno as vochno.
            mQuery = "Update glmast" & sYearTag & " Set "
            mQuery = mQuery & "collcash=" & Val(collcash.Text) & ","
            mQuery = mQuery & "collcheq=" & Val(collcheq.Text) & ","
            mQuery = mQuery & "collcard=" & Val(collcard.Text) & ","
            mQuery = mQuery & "collonline=" & Val(collonline.Text) & ","
            mQuery = mQuery & "tcollamnt=" & Val(tcollamnt.Text) & " where "
            mQuery = mQuery & "brancode=" & Val(brancode.Text) & " and vochtype='" & Trim(Replace(refdoctype.Text, "'", "''")) & "' "
            mQuery = mQuery & "and vochno='" & Trim(Replace(refdocno.Text, "'", "''")) & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery) 'execute the cmd and returns error message if fails
        End If
        ' Each of these statements runs only when the one before left no error message, so a
        ' failed glmast update skips the gltranlink step.
        If Len(Trim(mErrMessage)) <= 0 Then
            ' Link rows of the referenced voucher are flagged cancelled only when their trantype
            ' is one of the four collection types. Rows with a NULL or any other trantype are left
            ' untouched.
            mQuery = "Update gltranlink" & sYearTag & " Set iscancel=1 where "
            mQuery = mQuery & "brancode=" & Val(brancode.Text) & " and vochtype='" & Trim(Replace(refdoctype.Text, "'", "''")) & "' "
            mQuery = mQuery & "and vochno='" & Trim(Replace(refdocno.Text, "'", "''")) & "' and trantype is not null and trantype in('CSL_CASH','CSL_CHEQ','CSL_CARD','CSL_ONLINE') "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery) 'execute the cmd and returns error message if fails
        End If
        ' The message of the first statement that failed reaches this check.
        If Len(Trim(mErrMessage)) > 0 Then
            misErrors = misErrors + 1
            txtMessage.Text = mErrMessage
            MsgBox("Saving Failed ...... " & Trim(mErrMessage))
            Exit Sub
        Else
            ' The form returns to browse mode on the saved record before it is redrawn.
            mCurrDate = docdate.Value
            AddMode = VariantType.Empty
            CurRec = vbNull
            Call RefrForm()
            Call ActiForm()
        End If
    End Sub
    ''' <summary>
    ''' Clearing CurRec and AddMode before InitReco returns the form to browse mode. The lookups and
    ''' warnings below, which need AddMode &gt;= 1, then stop acting.
    ''' </summary>
    Private Sub cmdrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRev.Click
        '=========================================================================
        '   purpose: to reverse back the changes in the data which is displayed 
        '            on the form. 
        '=========================================================================
        CurRec = VariantType.Empty
        AddMode = VariantType.Empty
        Call InitReco() 'display the original data back
    End Sub
    ''' <summary>
    ''' The first tab is selected, then HelpShow lists documents of the current doctype and branch
    ''' so one docno can be chosen.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        '=========================================================================
        '   purpose: to find a particular record.
        '            All the existing records are shown in a popup window.
        '            Interface to select a particular record OR cancel the option.
        '            on the form. 
        '=========================================================================
        TabControl1.SelectedTab = TabPage1
        Dim mdocno As String = ""
        'change the caption and table name according to your need
        mdocno = HelpShow("find_crv_docno", Me.Name, doctype.Text, "docno", brancode.Text, "")
        ' An empty return means the lookup was cancelled, and the displayed record stays as it is.
        If Len(Trim(mdocno)) = 0 Then Exit Sub
        docno.Text = mdocno
        ' AddMode is cleared so the chosen document opens in browse mode when InitReco loads it.
        AddMode = VariantType.Empty
        Call InitReco()
    End Sub
    ''' <summary>
    ''' The help button opens the account lookup only while AddMode is at least 1. The current text
    ''' is passed in and the returned code replaces it, and focus goes back to the field.
    ''' </summary>
    Private Sub h_corrcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_corrcode.Click
        If AddMode >= 1 Then
            corrcode.Text = HelpShow("acctcode", Me.Name, corrcode.Text, "acctcode", brancode.Text, "")
            corrcode.Focus()
        End If
    End Sub
    ''' <summary>
    ''' F2 in the field does the same as the help button, and other keys pass through unchanged.
    ''' Outside add mode both do nothing.
    ''' </summary>
    Private Sub corrcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles corrcode.KeyDown
        If AddMode >= 1 Then
            If e.KeyCode = Keys.F2 Then
                corrcode.Text = HelpShow("acctcode", Me.Name, corrcode.Text, "acctcode", brancode.Text, "")
                corrcode.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other code fields, this check runs only in AddMode and also fills corrdesc from
    ''' acctdesc. corrdesc is cleared first, so an old description never stays beside a new code,
    ''' and a NULL acctdesc shows as blank.
    ''' </summary>
    Private Sub corrcode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles corrcode.LostFocus
        'validate the correspondent code
        Dim d As DataTable
        If AddMode >= 1 Then
            corrdesc.Text = ""
            If Len(Trim(corrcode.Text)) <> 0 Then
                '        'search the description for acct code from master table
                mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(corrcode.Text, "'", "''") & "' "
                d = getdata(dsnCompType, dsnCompStr, mQuery)
                If d.Rows.Count >= 1 Then
                    corrdesc.Text = IIf(IsDBNull(d.Rows(0)("acctdesc")), "", d.Rows(0)("acctdesc"))
                Else
                    '        'means account doesnt exist in master.
                    If Len(Trim(corrcode.Text)) <> 0 And AddMode >= 1 Then
                        MsgBox("Invalid Code, Please re-enter correct one!")
                        ' Focus goes back to the field so an unknown code gets corrected. An empty
                        ' field is accepted here and caught by the save checks.
                        corrcode.Focus()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Help button for the cash collection account, following the same AddMode rule as the party
    ''' code lookup.
    ''' </summary>
    Private Sub h_cashcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_cashcode.Click
        If AddMode >= 1 Then
            cashcode.Text = HelpShow("acctcode", Me.Name, cashcode.Text, "acctcode", brancode.Text, "")
            cashcode.Focus()
        End If
    End Sub
    ''' <summary>
    ''' F2 opens the same lookup as the cash help button, only in AddMode.
    ''' </summary>
    Private Sub cashcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cashcode.KeyDown
        If AddMode >= 1 Then
            If e.KeyCode = Keys.F2 Then
                cashcode.Text = HelpShow("acctcode", Me.Name, cashcode.Text, "acctcode", brancode.Text, "")
                cashcode.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The glaccts lookup runs in any mode, but the warning appears only in AddMode, and no
    ''' description is shown for this code.
    ''' </summary>
    Private Sub cashcode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cashcode.LostFocus
        'validate the correspondent code
        Dim d As DataTable
        If Len(Trim(cashcode.Text)) <> 0 Then
            '        'search the description for acct code from master table
            mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(cashcode.Text, "'", "''") & "' "
            d = getdata(dsnCompType, dsnCompStr, mQuery)
            ' A found row needs nothing further; only a missing code is acted on.
            If d.Rows.Count >= 1 Then
            Else
                '        'means account doesnt exist in master.
                If Len(Trim(cashcode.Text)) <> 0 And AddMode >= 1 Then
                    MsgBox("Invalid Code, Please re-enter correct one!")
                    cashcode.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same lookup pattern, for the cheque collection account.
    ''' </summary>
    Private Sub h_cheqcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_cheqcode.Click
        If AddMode >= 1 Then
            cheqcode.Text = HelpShow("acctcode", Me.Name, cheqcode.Text, "acctcode", brancode.Text, "")
            cheqcode.Focus()
        End If
    End Sub
    ''' <summary>
    ''' F2 opens the cheque account lookup, only in AddMode.
    ''' </summary>
    Private Sub cheqcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cheqcode.KeyDown
        If AddMode >= 1 Then
            If e.KeyCode = Keys.F2 Then
                cheqcode.Text = HelpShow("acctcode", Me.Name, cheqcode.Text, "acctcode", brancode.Text, "")
                cheqcode.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' An empty field skips the check. Save requires this code only when the cheque amount is
    ''' nonzero.
    ''' </summary>
    Private Sub cheqcode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cheqcode.LostFocus
        'validate the correspondent code
        Dim d As DataTable
        If Len(Trim(cheqcode.Text)) <> 0 Then
            '        'search the description for acct code from master table
            mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(cheqcode.Text, "'", "''") & "' "
            d = getdata(dsnCompType, dsnCompStr, mQuery)
            If d.Rows.Count >= 1 Then

            Else
                '        'means account doesnt exist in master.
                If Len(Trim(cheqcode.Text)) <> 0 And AddMode >= 1 Then
                    MsgBox("Invalid Code, Please re-enter correct one!")
                    cheqcode.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same lookup pattern, for the card collection account.
    ''' </summary>
    Private Sub h_cardcd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_cardcd.Click
        If AddMode >= 1 Then
            cardcd.Text = HelpShow("acctcode", Me.Name, cardcd.Text, "acctcode", brancode.Text, "")
            cardcd.Focus()
        End If
    End Sub
    ''' <summary>
    ''' F2 opens the card account lookup, only in AddMode.
    ''' </summary>
    Private Sub cardcd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cardcd.KeyDown
        If AddMode >= 1 Then
            If e.KeyCode = Keys.F2 Then
                cardcd.Text = HelpShow("acctcode", Me.Name, cardcd.Text, "acctcode", brancode.Text, "")
                cardcd.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' An empty card code is not checked here. Save rejects it only when the card amount is
    ''' nonzero.
    ''' </summary>
    Private Sub cardcd_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cardcd.LostFocus
        'validate the correspondent code
        Dim d As DataTable
        If Len(Trim(cardcd.Text)) <> 0 Then
            '        'search the description for acct code from master table
            mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(cardcd.Text, "'", "''") & "' "
            d = getdata(dsnCompType, dsnCompStr, mQuery)
            If d.Rows.Count >= 1 Then

            Else
                '        'means account doesnt exist in master.
                If Len(Trim(cardcd.Text)) <> 0 And AddMode >= 1 Then
                    MsgBox("Invalid Code, Please re-enter correct one!")
                    cardcd.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same lookup pattern, for the online collection account.
    ''' </summary>
    Private Sub h_onlinecode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_onlinecode.Click
        If AddMode >= 1 Then
            onlinecode.Text = HelpShow("acctcode", Me.Name, onlinecode.Text, "acctcode", brancode.Text, "")
            onlinecode.Focus()
        End If
    End Sub
    ''' <summary>
    ''' F2 opens the online account lookup, only in AddMode.
    ''' </summary>
    Private Sub onlinecode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles onlinecode.KeyDown
        If AddMode >= 1 Then
            If e.KeyCode = Keys.F2 Then
                onlinecode.Text = HelpShow("acctcode", Me.Name, onlinecode.Text, "acctcode", brancode.Text, "")
                onlinecode.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' An empty online code is not checked here. Save rejects it only when the online amount is
    ''' nonzero, and an unknown code returns focus to the field in AddMode.
    ''' </summary>
    Private Sub onlinecode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles onlinecode.LostFocus
        'validate the correspondent code
        Dim d As DataTable
        If Len(Trim(onlinecode.Text)) <> 0 Then
            '        'search the description for acct code from master table
            mQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(onlinecode.Text, "'", "''") & "' "
            d = getdata(dsnCompType, dsnCompStr, mQuery)
            If d.Rows.Count >= 1 Then

            Else
                '        'means account doesnt exist in master.
                If Len(Trim(onlinecode.Text)) <> 0 And AddMode >= 1 Then
                    MsgBox("Invalid Code, Please re-enter correct one!")
                    onlinecode.Focus()
                End If
            End If
        End If
    End Sub
End Class
