Public Class ReservationTests

    Private Const LOG As String = "CRM8100_DMMAIL配信.log"

    ''' <summary>
    ''' Clicks the button and waits for the DM stand-in's log line.
    ''' </summary>
    Private Function Click(ByVal frm As Form, ByVal strButton As String) As String
        ' Deleting the log first means any file found afterwards comes from this click.
        IO.File.Delete(LOG)
        Find(Of Button)(frm, strButton).PerformClick()
        ' Polls for about ten seconds (100 tries, 100 ms apart); Nothing means no DM program wrote
        ' a line in that time.
        For i As Integer = 1 To 100
            If IO.File.Exists(LOG) Then Return IO.File.ReadAllText(LOG).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub The_buttons_save_a_reservation_for_the_listed_customers_and_start_the_DM_program()
        Setup("INSERT INTO wk_RFM集計 VALUES (1, 1, '山田太郎', 20061015, 3, 2, 1), (1, 2, '鈴木花子', 20061001, 3, 2, 1)," &
              " (1, 3, '佐藤一郎', 20061002, 3, 2, 1);" &
              " INSERT INTO M_10_顧客 VALUES (1, '山田太郎', '100-0001', '東京都', '千代田区', '1-1', 'yamada@example.jp', 0)," &
              " (2, '鈴木花子', '530-0001', '大阪府', '北区', '2-2', 'suzuki@example.jp', NULL)," &
              " (3, '佐藤一郎', '460-0001', '愛知県', '中区', '3-3', 'sato@example.jp', 1);" &
              " INSERT INTO D_95_送信 (会社CD, 送信予約No) VALUES (1, 41), (2, 99);" &
              " CREATE TEMP TRIGGER 失敗 BEFORE INSERT ON D_96_送信明細 WHEN NEW.送信予約No = 45 AND NEW.顧客CD = 2" &
              " BEGIN SELECT RAISE(ABORT, '失敗'); END;")
        Using frm As CustomerList = Show("RFM分析", "R=3", "F=2")
            ' Company 1's highest number is 41, so the new reservation is 42, passed as eight
            ' digits followed by 1 for Mail; company 2's 99 is not counted.
            Assert.Equal("000000421", Click(frm, "btn_Mail"))
            Assert.Equal(4L, Query("SELECT 送信区分 FROM D_95_送信 WHERE 会社CD = 1 AND 送信予約No = 42")(0)(0))
            Dim rows As DataRowCollection = Query("SELECT 会社CD, 顧客CD, 顧客名, EMail, 郵便番号, 住所1, 住所2, 住所3" &
                                                  " FROM D_96_送信明細 WHERE 送信予約No = 42 ORDER BY 顧客CD")
            ' Customer 3, whose last M_10_顧客 value is 1, gets no detail row although listed; a
            ' NULL there is kept like 0.
            Assert.Equal({"1|1|山田太郎|yamada@example.jp|100-0001|東京都|千代田区|1-1", "1|2|鈴木花子|suzuki@example.jp|530-0001|大阪府|北区|2-2"},
                         rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)))
            ' The label and postcard buttons take the next numbers, 43 and 44, and end in 2 and 3.
            Assert.Equal("000000432", Click(frm, "btn_DMラベル"))
            Assert.Equal("000000443", Click(frm, "btn_DMハガキ"))
            ' A failed detail insert deletes reservation 45 whole and starts no DM program.
            Assert.Null(Click(frm, "btn_Mail"))
            Assert.Equal(0L, Query("SELECT COUNT(*) FROM D_95_送信 WHERE 送信予約No = 45")(0)(0) + Query("SELECT COUNT(*) FROM D_96_送信明細 WHERE 送信予約No = 45")(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub A_two_per_row_list_reserves_every_customer_under_number_1()
        Setup("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 15)" &
              " INSERT INTO wk_RFM集計 SELECT 1, i, '顧客' || i, 20061015, 3, 2, 1 FROM n;" &
              " INSERT INTO M_10_顧客 (顧客CD, 漢字氏名) SELECT 顧客CD, 顧客名称 FROM wk_RFM集計;")
        Using frm As CustomerList = Show("RFM分析", "R=3", "F=2")
            ' With no D_95_送信 rows, numbering starts at 1, and all 15 customers are saved although
            ' the grid shows them in 8 two-per-row lines.
            Assert.Equal("000000011", Click(frm, "btn_Mail"))
            Assert.Equal(15L, Query("SELECT COUNT(DISTINCT 顧客CD) FROM D_96_送信明細 WHERE 送信予約No = 1")(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub Close_closes_the_form()
        Setup("INSERT INTO wk_RFM集計 VALUES (1, 1, '山田太郎', 20061015, 3, 2, 1);")
        ' Not in a Using block: clicking close disposes the form, which the assertion checks.
        Dim frm As CustomerList = Show("RFM分析", "R=3", "F=2")
        Find(Of Button)(frm, "btn_閉じる").PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub

End Class
