<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in once, on the port of App.config with a new database file, puts each
''' test's rows in through the project's own ExecQuery, and opens lists as the start does.
''' </summary>
Public Module TestDb

    Private m_clsICF As cls_PelnotraCommonFunction

    ''' <summary>
    ''' Empties every table, then runs the test's fixed SQL.
    ''' </summary>
    Public Sub Setup(ByVal strSQL As String)
        If m_clsICF Is Nothing Then
            Dim strConnection As String = ConfigurationManager.AppSettings("DbConnectionString")
            Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".db")
            SqlServerStub.Start(CInt(strConnection.Split(";"c)(0).Split(","c)(1)), strFile)
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
            m_clsICF = New cls_PelnotraCommonFunction With {.ConectionString = strConnection}
        End If
        Assert.True(m_clsICF.ExecQuery("DELETE FROM wk_RCS集計; DELETE FROM WK_デシル集計; DELETE FROM D_11_予約売上;" &
            " DELETE FROM D_12_予約売上明細; DELETE FROM wk_RFM集計; DELETE FROM D_95_送信; DELETE FROM D_96_送信明細;" &
            " DELETE FROM M_10_顧客; " & strSQL))
    End Sub

    Public Function Query(ByVal strSQL As String) As DataRowCollection
        Return m_clsICF.GetQueryDataSet(strSQL, "t").Tables(0).Rows
    End Function

    ''' <summary>
    ''' The list of the analysis in args, opened by the start and shown.
    ''' </summary>
    Public Function Show(ParamArray args() As String) As CustomerList
        Dim frm As CustomerList = StartUp.Open(args)
        Assert.False(frm.NoData)
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Public Function Find(Of T As Control)(ByVal frm As Form, ByVal strName As String) As T
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    ''' <summary>
    ''' Each grid row as its cells joined by "|", empty cells at the end left out.
    ''' </summary>
    Public Function Grid(ByVal frm As Form) As String()
        Return Find(Of DataGridView)(frm, "dgv_顧客リスト").Rows.Cast(Of DataGridViewRow)().Select(
            Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) "" & c.Value)).TrimEnd("|"c)).ToArray()
    End Function

End Module
