<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestHelp
    ' Loads the sample data again, then opens the form as Sub Main does.
    Function OpenForm() As OEUpdtCRV
        For Each old As Form In Application.OpenForms.Cast(Of Form).ToList()
            Answer(AddressOf old.Close)
        Next
        Call LoadSetup()
        Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, IO.File.ReadAllText("sample.sql")))
        Dim f As New OEUpdtCRV
        f.Show()
        Return f
    End Function

    ' Runs act and answers each modal box that it opens with the next of answers (a box beyond
    ' them is closed); returns the text of each box.
    Function Answer(ByVal act As Action, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim said As New List(Of String), seen As New List(Of Form), until As Date
        Dim tick As New Timer With {.Interval = 50}
        AddHandler tick.Tick,
            Sub()
                Dim box As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                If box Is Nothing Then Exit Sub
                If Not seen.Contains(box) Then
                    seen.Add(box)
                    until = Now.AddSeconds(10)
                    Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    said.Add(If(text Is Nothing, box.Text, text.GetValue(box)))
                    If said.Count <= answers.Length Then answers(said.Count - 1)(box) Else box.Close()
                ElseIf Now > until Then
                    box.Close()
                End If
            End Sub
        tick.Start()
        act()
        tick.Stop()
        Return said
    End Function

    Public ReadOnly Yes As Action(Of Form) = Sub(box) box.DialogResult = DialogResult.Yes
    Public ReadOnly No As Action(Of Form) = Sub(box) box.DialogResult = DialogResult.No
    Public ReadOnly Ok As Action(Of Form) = Sub(box) box.DialogResult = DialogResult.OK

    ' Picks the row of the lookup popup whose first column is code.
    Function Pick(ByVal code As String) As Action(Of Form)
        Return Sub(box)
                   Dim grid = CType(box, HelpForm).grid
                   grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value.ToString = code).Cells(0)
                   box.DialogResult = DialogResult.OK
               End Sub
    End Function

    ' A receipt stored by SQL, as another session left it.
    Sub AddReceipt(ByVal docno As String, ByVal docdate As Date)
        Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "insert into OEMast(brancode,doctype,docno,docdate,corrcode,refdoctype,refdocno,cashcode,collcash,tcollamnt,iscancel) values(1,'CRV',@p0,@p1,'2001','CSL','CSL0001','1001',250,250,0)", docno, docdate))
    End Sub

    ' Enters and saves a new receipt on invoice CSL0001 as a user would.
    Function SaveNew(ByVal f As OEUpdtCRV, ByVal collcash As String) As List(Of String)
        f.cmdNew.PerformClick()
        f.corrcode.Text = "2001"
        f.refdocno.Text = "CSL0001"
        f.cashcode.Text = "1001"
        f.collcash.Text = collcash
        f.cardcd.Text = "1003"
        f.collcard.Text = "500"
        Return Answer(AddressOf f.cmdSav.PerformClick)
    End Function

    ' Another session that keeps the rows of table locked until it is disposed. The form's
    ' statements, all on one pooled connection, wait 1 second for them and then fail.
    Function Hold(ByVal table As String) As MySqlConnection
        Dim other As New MySqlConnection(dsnCompStr & ";Pooling=false")
        other.Open()
        Call New MySqlCommand("start transaction; select * from " & table & " for update", other).ExecuteNonQuery()
        dsnCompStr &= ";Max Pool Size=1"
        Assert.Equal("", exec_sql(dsnCompType, dsnCompStr, "set session innodb_lock_wait_timeout=1"))
        Return other
    End Function

    Function Item(ByVal query As String, ByVal ParamArray values() As Object) As String
        Return getitem(dsnCompType, dsnCompStr, query, values)
    End Function
End Module
