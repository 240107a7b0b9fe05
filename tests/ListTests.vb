''' <summary>
''' Each test fills the work tables through Setup, opens a list as the start does, and checks the
''' heading label and the grid rows that Grid flattens, covering each analysis, the row layout and
''' the empty case.
''' </summary>
Public Class ListTests

    <Fact>
    Public Sub デシル_lists_the_summed_not_deleted_slips_of_the_rank()
        ' Rank 1 holds customers 1, 2 and 4; customer 4's only slip ends in 1 and is left out,
        ' while a NULL there counts like 0, as slip 1 shows.
        Setup("INSERT INTO WK_デシル集計 VALUES (1, 1), (2, 1), (3, 2), (4, 1);" &
              " INSERT INTO D_11_予約売上 VALUES (1, 2006, 1, 1, '山田太郎', 12000, NULL), (1, 2006, 2, 1, '山田太郎', 3000, 0)," &
              " (1, 2006, 3, 2, '鈴木花子', 500, 0), (1, 2006, 4, 3, '佐藤一郎', 800, 0), (1, 2006, 5, 4, '田中次郎', 900, 1);" &
              " INSERT INTO D_12_予約売上明細 VALUES (1, 2006, 1, 1, NULL), (1, 2006, 2, 2, 0), (1, 2006, 3, 2, 0)," &
              " (1, 2006, 4, 1, 0), (1, 2006, 5, 1, 0);")
        Using frm As CustomerList = Show("デシル分析", "1", "0")
            Assert.Equal("デシル1：売上", Find(Of Label)(frm, "lbl_区分").Text)
            ' 15,000 is slips 1 and 2 together (12000 + 3000), shown with a separator and 円.
            Assert.Equal({"False|1|山田太郎様|15,000円", "False|2|鈴木花子様|500円"}, Grid(frm))
        End Using
        ' With 商品分類CD 1 only slip 1, whose detail row carries 1, is summed.
        Using frm As CustomerList = Show("デシル分析", "1", "1")
            Assert.Equal({"False|1|山田太郎様|12,000円"}, Grid(frm))
        End Using
    End Sub

    <Fact>
    Public Sub RCS_lists_the_month_category_and_visit_type_with_the_visit_date()
        ' Only the first row matches every argument; each other row differs in one column, and the
        ' 0 date of 鈴木花子 becomes an empty cell that Grid trims.
        Setup("INSERT INTO wk_RCS集計 VALUES (1, 0, 1, 1, 1, '山田太郎', 20061015), (1, 0, 1, 1, 2, '鈴木花子', 0)," &
              " (1, 0, 1, 2, 3, '佐藤一郎', 20061101), (1, 4, 1, 1, 4, '田中次郎', 20070105)," &
              " (1, 0, 2, 1, 5, '高橋三郎', 20061015), (2, 0, 1, 1, 6, '伊藤四郎', 20061015);")
        Using frm As CustomerList = Show("RCS分析", "1", "0", "1", "9")
            Assert.Equal("9月：新規", Find(Of Label)(frm, "lbl_区分").Text)
            Assert.Equal({"False|1|山田太郎様|2006/10/15", "False|2|鈴木花子様"}, Grid(frm))
        End Using
        ' 99 as 来店区分 gives the 合計 heading and drops that filter, so the first three rows are
        ' listed.
        Using frm As CustomerList = Show("RCS分析", "99", "0", "1", "9")
            Assert.Equal("9月：合計", Find(Of Label)(frm, "lbl_区分").Text)
            Assert.Equal(3, Grid(frm).Length)
        End Using
        ' The month in the heading wraps: 基準月 9 plus 月区分 4 is 13, shown as 1月.
        Using frm As CustomerList = Show("RCS分析", "1", "4", "1", "9")
            Assert.Equal("1月：新規", Find(Of Label)(frm, "lbl_区分").Text)
            Assert.Equal({"False|4|田中次郎様|2007/01/05"}, Grid(frm))
        End Using
    End Sub

    <Fact>
    Public Sub RFM_lists_the_customers_matching_both_conditions()
        Setup("INSERT INTO wk_RFM集計 VALUES (1, 1, '山田太郎', 20061015, 3, 2, 1), (1, 2, '鈴木花子', 20061001, 3, 1, 1)," &
              " (1, 3, '佐藤一郎', 20061002, 2, 2, 1), (2, 4, '伊藤四郎', 20061015, 3, 2, 1);")
        ' Each condition is a column=value pair; 鈴木花子 fails F, 佐藤一郎 fails R, and 伊藤四郎's first
        ' column is 2.
        Using frm As CustomerList = Show("RFM分析", "R=3", "F=2")
            Assert.Equal("RFM R3 F2：売上", Find(Of Label)(frm, "lbl_区分").Text)
            Assert.Equal({"False|1|山田太郎様|2006/10/15"}, Grid(frm))
        End Using
    End Sub

    <Fact>
    Public Sub Up_to_13_customers_one_a_row_and_more_two_a_row_all_shown()
        ' Customers 1 to 13 get F 2, customers 14 and 15 get F 1, and all share M 1.
        Setup("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 15)" &
              " INSERT INTO wk_RFM集計 SELECT 1, i, '顧客' || i, 20061015, 3, CASE WHEN i <= 13 THEN 2 ELSE 1 END, 1 FROM n;")
        Using frm As CustomerList = Show("RFM分析", "R=3", "F=2")
            Dim dgv As DataGridView = Find(Of DataGridView)(frm, "dgv_顧客リスト")
            Assert.Equal(13, dgv.RowCount)
            Assert.Equal({False, False, False}, {dgv.Columns(4).Visible, dgv.Columns(6).Visible, dgv.Columns(7).Visible})
            ' The close button keeps 104 pixels from the right edge, both at the first width and
            ' after the resize to 500.
            Assert.Equal(295 - 104, Find(Of Button)(frm, "btn_閉じる").Left)
            frm.Width = 500
            Assert.Equal({500, 500, 396}, {Find(Of Label)(frm, "lbl_区分").Width, Find(Of Panel)(frm, "pnl_Main").Width, Find(Of Button)(frm, "btn_閉じる").Left})
        End Using
        ' All 15 match M=1, more than 13, so they go two to a row: 8 rows, the last holding
        ' customer 15 alone, with the second block's columns shown.
        Using frm As CustomerList = Show("RFM分析", "R=3", "M=1")
            Dim rows() As String = Grid(frm)
            Assert.Equal(8, rows.Length)
            Assert.Equal("False|1|顧客1様|2006/10/15|False|2|顧客2様|2006/10/15", rows(0))
            Assert.Equal("False|15|顧客15様|2006/10/15", rows(7))
            Assert.True(Find(Of DataGridView)(frm, "dgv_顧客リスト").Columns(6).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub An_analysis_that_matches_nothing_leaves_NoData()
        Setup("INSERT INTO WK_デシル集計 VALUES (1, 1);")
        ' A rank with customers but no slips yields no rows and sets NoData.
        Using frm As CustomerList = StartUp.Open({"デシル分析", "1", "0"})
            Assert.True(frm.NoData)
        End Using
        ' A condition that names no column makes the query fail.
        Using frm As CustomerList = StartUp.Open({"RFM分析", "X=1", "F=2"})
            Assert.True(frm.NoData)
        End Using
    End Sub

End Class
