Public Class ListTests

    <Fact>
    Public Sub デシル_lists_the_summed_not_deleted_slips_of_the_rank()
        Setup("INSERT INTO WK_デシル集計 VALUES (1, 1), (2, 1), (3, 2), (4, 1);" &
              " INSERT INTO D_11_予約売上 VALUES (1, 2006, 1, 1, '山田太郎', 12000, NULL), (1, 2006, 2, 1, '山田太郎', 3000, 0)," &
              " (1, 2006, 3, 2, '鈴木花子', 500, 0), (1, 2006, 4, 3, '佐藤一郎', 800, 0), (1, 2006, 5, 4, '田中次郎', 900, 1);" &
              " INSERT INTO D_12_予約売上明細 VALUES (1, 2006, 1, 1, NULL), (1, 2006, 2, 2, 0), (1, 2006, 3, 2, 0)," &
              " (1, 2006, 4, 1, 0), (1, 2006, 5, 1, 0);")
        Using frm As CustomerList = Show("デシル分析", "1", "0")
            Assert.Equal("デシル1：売上", Find(Of Label)(frm, "lbl_区分").Text)
            Assert.Equal({"False|1|山田太郎様|15,000円", "False|2|鈴木花子様|500円"}, Grid(frm))
        End Using
        Using frm As CustomerList = Show("デシル分析", "1", "1")
            Assert.Equal({"False|1|山田太郎様|12,000円"}, Grid(frm))
        End Using
    End Sub

    <Fact>
    Public Sub An_analysis_that_matches_nothing_leaves_NoData()
        Setup("INSERT INTO WK_デシル集計 VALUES (1, 1);")
        Using frm As CustomerList = StartUp.Open({"デシル分析", "1", "0"})
            Assert.True(frm.NoData)
        End Using
    End Sub

End Class
