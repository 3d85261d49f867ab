''' <summary>The GL postings (gltranlink) of a cash receipt voucher.</summary>
Module ADGLLink
    ''' <summary>
    ''' Rewrites the postings of the saved document: each nonzero collection debits its account,
    ''' and the party (corrcode) is credited with the total.
    ''' </summary>
    Public Sub GenrGLLink(ByVal brancode As String, ByVal doctype As String, ByVal docno As String)
        ' Each row pairs a trantype suffix with the OEMast columns holding that collection's
        ' account and amount. For a doctype of CRV with collcash 1000, the loop posts CRV_CASH,
        ' debiting cashcode by 1000.
        Dim mColl(,) As String = {{"_CASH", "cashcode", "collcash"}, {"_CHEQ", "cheqcode", "collcheq"}, {"_CARD", "cardcd", "collcard"}, {"_ONLINE", "onlinecode", "collonline"}}
        Dim d As DataTable = getdata(dsnCompType, dsnCompStr, "select * from OEMast" & sYearTag & " where brancode=@p0 and doctype=@p1 and docno=@p2", Val(brancode), doctype, docno)
        ' The old postings are deleted before the row check, so a document with no row still loses
        ' its postings, and running this again never doubles them.
        Call RemoveGLLink(brancode, doctype, docno)
        If d.Rows.Count <= 0 Then Exit Sub
        For i As Integer = 0 To 3
            If Val(d.Rows(0)(mColl(i, 2))) <> 0 Then
                Call AddGLLink(d.Rows(0), doctype & mColl(i, 0), d.Rows(0)(mColl(i, 1)), d.Rows(0)(mColl(i, 2)), 0)
            End If
        Next
        ' The party line credits tcollamnt. Debits therefore balance credits whenever the total
        ' equals the sum of the four collection amounts.
        Call AddGLLink(d.Rows(0), doctype, d.Rows(0)("corrcode"), 0, d.Rows(0)("tcollamnt"))
    End Sub

    Private Sub AddGLLink(ByVal doc As DataRow, ByVal trantype As String, ByVal acctcode As Object, ByVal dramnt As Object, ByVal cramnt As Object)
        Dim mQuery As String = "insert into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,trantype,acctcode,dramnt,cramnt,iscancel) "
        mQuery += "values(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,0)"
        ' Branch, type, number and date come from the document row, and every posting is written
        ' uncancelled.
        exec_sql(dsnCompType, dsnCompStr, mQuery, doc("brancode"), doc("doctype"), doc("docno"), doc("docdate"), trantype, acctcode, dramnt, cramnt)
    End Sub

    Public Sub RemoveGLLink(ByVal brancode As String, ByVal doctype As String, ByVal docno As String)
        ' Postings are matched on vochtype and vochno, which hold the receipt's doctype and docno.
        exec_sql(dsnCompType, dsnCompStr, "delete from gltranlink" & sYearTag & " where brancode=@p0 and vochtype=@p1 and vochno=@p2", Val(brancode), doctype, docno)
    End Sub
End Module
