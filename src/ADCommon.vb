''' <summary>
''' The globals that the forms read, the program's start, and the shared data routines. Values
''' given after the query stand for @p0, @p1 ... in it.
''' </summary>
Module ADCommon
    Public dsnCompType As String = "MySql"
    Public dsnCompStr As String
    Public sYearTag As String
    Public sUserId As String
    Public sBranCode As String
    Public sEdtdateAlow As Integer
    Public sDtQuery As String = "yyyy/MM/dd"

    Public Sub Main()
        Call LoadSetup()
        Application.Run(New OEUpdtCRV)
    End Sub

    Public Sub LoadSetup()
        dsnCompStr = ConfigurationManager.ConnectionStrings("dsnComp").ConnectionString
        sUserId = ConfigurationManager.AppSettings("UserId")
        sBranCode = ConfigurationManager.AppSettings("BranCode")
        sYearTag = ConfigurationManager.AppSettings("YearTag")
        sEdtdateAlow = Val(getitem(dsnCompType, dsnCompStr, "select edtdatealow from adsetup"))
    End Sub

    Private Function NewCommand(ByVal conn As MySqlConnection, ByVal query As String, ByVal values() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(query, conn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    Public Function getdata(ByVal type As String, ByVal conn As String, ByVal query As String, ByVal ParamArray values() As Object) As DataTable
        Dim d As New DataTable
        Using c As New MySqlConnection(conn)
            Call New MySqlDataAdapter(NewCommand(c, query, values)).Fill(d)
        End Using
        Return d
    End Function

    ''' <summary>The first value of the first row, "" for no row or NULL.</summary>
    Public Function getitem(ByVal type As String, ByVal conn As String, ByVal query As String, ByVal ParamArray values() As Object) As String
        Dim d As DataTable = getdata(type, conn, query, values)
        If d.Rows.Count = 0 OrElse IsDBNull(d.Rows(0)(0)) Then Return ""
        Return d.Rows(0)(0).ToString
    End Function

    ''' <summary>Runs the statement: "" on success, else the error text.</summary>
    Public Function exec_sql(ByVal type As String, ByVal conn As String, ByVal query As String, ByVal ParamArray values() As Object) As String
        Try
            Using c As New MySqlConnection(conn)
                c.Open()
                NewCommand(c, query, values).ExecuteNonQuery()
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function check_tranexist(ByVal type As String, ByVal conn As String, ByVal table As String, ByVal where As String, ByVal ParamArray values() As Object) As Boolean
        Return Val(getitem(type, conn, "select count(*) from " & table & " where " & where, values)) > 0
    End Function

    ''' <summary>True when the date lies within the open period of adsetup.</summary>
    Public Function ChckPerd(ByVal mDate As Date) As Boolean
        Return check_tranexist(dsnCompType, dsnCompStr, "adsetup", "@p0 between perdfrom and perdto", mDate.Date)
    End Function

    ''' <summary>
    ''' Shows the rows that the help code names for the branch in a popup, and returns the field
    ''' column of the row picked with Enter or a double-click, or "" when it is closed with Esc.
    ''' </summary>
    Public Function HelpShow(ByVal helpcode As String, ByVal formname As String, ByVal value As String, ByVal field As String, ByVal brancode As String, ByVal filter As String) As String
        Dim mQuery As String = ""
        Select Case helpcode
            Case "acctcode"
                mQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " where brancode=@p0 order by acctcode"
            Case "find_crv_docno"
                mQuery = "select docno,docdate,corrcode,tcollamnt,iscancel from OEMast" & sYearTag & " where brancode=@p0 and doctype=@p1 order by docno"
            Case "refdocno"
                mQuery = "select vochno,vochdate,corrcode,vochamnt from glmast" & sYearTag & " where brancode=@p0 and vochtype=@p1 order by vochno"
        End Select
        Using frm As New HelpForm
            frm.Text = formname & " - " & helpcode
            frm.grid.DataSource = getdata(dsnCompType, dsnCompStr, mQuery, Val(brancode), value)
            If frm.ShowDialog() = DialogResult.OK AndAlso frm.grid.CurrentRow IsNot Nothing Then
                Return frm.grid.CurrentRow.Cells(field).Value.ToString
            End If
        End Using
        Return ""
    End Function
End Module

''' <summary>The popup of HelpShow: Enter or a double-click picks the current row, Esc cancels.</summary>
Friend Class HelpForm
    Inherits Form
    Friend WithEvents grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}

    Public Sub New()
        Me.Size = New Size(520, 360)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.Add(grid)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If keyData = Keys.Enter Then Me.DialogResult = DialogResult.OK : Return True
        If keyData = Keys.Escape Then Me.DialogResult = DialogResult.Cancel : Return True
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grid.CellDoubleClick
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
