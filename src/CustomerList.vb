' Shows a list of customers behind one cell of an RCS, decile or RFM analysis, and turns that list
' into a delivery reservation. The caller sets the analysis kind and its filters through the
' write-only properties, then calls Fill, which reads the connection settings and company code and
' queries the matching customers into m_DataSet. The Load handler then builds the heading and
' copies the rows into the grid, after which the data set is disposed. A DM or mail button writes
' a reservation header and one detail row per listed customer, then starts the external delivery
' program with the reservation number.
Imports System.Configuration                                     'アプリケーション構成ファイルを読み込み
Imports System.Windows.Forms

''' <summary>
''' The filter properties must be set before Fill, because Get_対象リスト reads them when building the
''' query, and Fill must run before the form loads, because Load reads m_DataSet and m_NoDataFlg.
''' </summary>
Public Class CustomerList

    'セルの列
    Private Enum EN_Grid_列
        選択1 = 0
        顧客CD1 = 1
        名称1 = 2
        金額1 = 3
        選択2 = 4
        顧客CD2 = 5
        名称2 = 6
        金額2 = 7
    End Enum

    ''' <summary>
    ''' Ordinal positions of the columns in the customer SELECT in Save_配信予約; rows are read by
    ''' index, so this order and that SELECT list must stay in step.
    ''' </summary>
    Private Enum en顧客
        顧客CD
        漢字氏名
        郵便番号
        住所1
        住所2
        住所3
        EMail
    End Enum

Private Structure STRUCT_LOCAL
        Dim int会社CD As Integer
        Dim strAppTitle As String
        Dim strConnectionString As String
    End Structure

    Private m_Local As STRUCT_LOCAL                     'このモジュール内部の変数構体
    Private m_clsICF As cls_PelnotraCommonFunction = New cls_PelnotraCommonFunction   'CRMシステム全体で共通の関数群クラス
    Private m_DataSet As DataSet                            '顧客リスト
    Private m_Where As String
    ''' <summary>
    ''' Set by Save_配信予約 and read by the DM button handler to build the argument for the delivery
    ''' program.
    ''' </summary>
    Private m_送信予約No As Integer
    Private m_来店区分 As Integer = 1                      '1新規２再来３固定４連続
    Private m_月区分 As Integer = 0
    Private m_商品分類CD As Integer = 1
    Private m_基準月 As Integer = 9
    ''' <summary>
    ''' Starts True and is only cleared by Get_対象リスト when the query returns at least one row;
    ''' Set_顧客リスト fills nothing while it stays True.
    ''' </summary>
    Private m_NoDataFlg As Boolean = True
    Private m_処理区分 As en処理区分
    Private m_Rank As Integer = 0
    ''' <summary>
    ''' Holds at least two condition strings: they are joined with AND into the RFM query and, with
    ''' "=" removed, shown in the heading.
    ''' </summary>
    Private m_RFM As ArrayList

    Public WriteOnly Property ConnectionString() As String
        Set(ByVal Value As String)
            m_Local.strConnectionString = Value
            m_clsICF.ConectionString = Value
        End Set
    End Property

    Public WriteOnly Property 会社CD() As Integer
        Set(ByVal Value As Integer)
            m_Local.int会社CD = Value
        End Set
    End Property

    Public WriteOnly Property AppTitle() As String
        Set(ByVal Value As String)
            m_Local.strAppTitle = Value
        End Set
    End Property

    Public WriteOnly Property 来店区分() As Integer
        Set(ByVal Value As Integer)
            m_来店区分 = Value
        End Set
    End Property

    Public WriteOnly Property 月区分() As Integer
        Set(ByVal Value As Integer)
            m_月区分 = Value
        End Set
    End Property

    Public WriteOnly Property 商品分類CD() As Integer
        Set(ByVal Value As Integer)
            m_商品分類CD = Value
        End Set
    End Property

    Public WriteOnly Property 基準月() As Integer
        Set(ByVal Value As Integer)
            m_基準月 = Value
        End Set
    End Property

    Public ReadOnly Property NoData() As Boolean
        Get
            Return m_NoDataFlg
        End Get
    End Property

    Public WriteOnly Property 処理区分() As en処理区分
        Set(ByVal Value As en処理区分)
            m_処理区分 = Value
        End Set
    End Property

    Public WriteOnly Property Rank() As Integer
        Set(ByVal Value As Integer)
            m_Rank = Value
        End Set
    End Property

    Public WriteOnly Property RFM() As ArrayList
        Set(ByVal Value As ArrayList)
            m_RFM = Value
        End Set
    End Property

    ''' <summary>
    ''' Values set earlier through ConnectionString, 会社CD and AppTitle are overwritten here by the
    ''' configuration file and the fixed title.
    ''' </summary>
    Public Sub Fill()
        '接続設定をアプリケーション構成ファイルより読み込み
        ConnectionString = ConfigurationManager.AppSettings("DbConnectionString")     'DB接続設定
        m_Local.int会社CD = CInt(ConfigurationManager.AppSettings("会社CD"))                             '会社CD取得
        m_Local.strAppTitle = "CRMソフトウェア"

        Get_対象リスト() '顧客リストを取得
    End Sub

    Private Sub CustomerList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strTitle As String = ""
        Dim dtmTarget As DateTime

        ' The month is the base month shifted by m_月区分 in the year 2006, so only its month part is
        ' shown; for example, base month 9 and offset 2 give 2006/11/1 and the heading "11月：新規"
        ' for visit type 1.
        dtmTarget = DateAdd(DateInterval.Month, m_月区分, CDate("2006/" & m_基準月 & "/1"))

        Select Case m_処理区分
            Case en処理区分.RCS分析
                Select Case m_来店区分
                    Case 1 : strTitle = "新規"
                    Case 2 : strTitle = "再来"
                    Case 3 : strTitle = "固定"
                    ' 99 is the "all visit types" value; Get_対象リスト drops the visit-type filter for
                    ' it.
                    Case 99 : strTitle = "合計"
                End Select
                lbl_区分.Text = dtmTarget.Month & "月：" & strTitle
            Case en処理区分.デシル分析
                lbl_区分.Text = "デシル" & m_Rank.ToString() & "：売上"
            Case en処理区分.RFM分析
                strTitle = m_RFM(0).ToString.Replace("=", "")
                strTitle &= " " & m_RFM(1).ToString.Replace("=", "")
                lbl_区分.Text = "RFM " & strTitle & "：売上"
        End Select

        Set_顧客リスト()
    End Sub

    Private Sub CustomerList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim W_int幅 As Integer = Me.Width

        lbl_区分.Width = W_int幅
        pnl_Main.Size = New Size(W_int幅, Me.Height)
        pnl_タイトル.Width = W_int幅
        ' Keeps the close button 104 pixels from the right edge and 38 from the bottom as the form
        ' resizes.
        Me.btn_閉じる.Location = New Point((W_int幅 - 104), Me.Height - 38)
    End Sub


    '******************************************************************************
    '　機能：対象の顧客リストを表示
    '　引数：
    '　戻値：
    '******************************************************************************
    Private Sub Set_顧客リスト()
        Dim intPerRow As Integer
        Dim intLast As Integer
        Dim bolDisp As Boolean
        Dim strTemp As String = ""
        Dim strBind() As String

        If m_NoDataFlg = False Then
            With m_DataSet.Tables(0)
                Dim str来店日 As String
                intLast = .Rows.Count - 1

                dgv_顧客リスト.Rows.Clear()

                ' intLast is the last record index, so this means more than 13 records. In that case two
                ' records share one grid row, which gives the eight cells of EN_Grid_列.
                If intLast > 12 Then
                    'スクロール有りの場合
                    intPerRow = 2
                Else
                    'スクロール無しの場合
                    intPerRow = 1
                    ' In single-record layout the form is narrowed and the second-record columns
                    ' are hidden. Column 顧客CD2 is already hidden by the designer.
                    dgv_顧客リスト.Width = 260
                    Me.Width = 295
                    dgv_顧客リスト.Columns.Item(EN_Grid_列.選択2).Visible = False
                    dgv_顧客リスト.Columns.Item(EN_Grid_列.名称2).Visible = False
                    dgv_顧客リスト.Columns.Item(EN_Grid_列.金額2).Visible = False

                End If

                ' With two per row, records pair as (0,1), (2,3) and so on; for 15 records the
                ' grid gets seven full rows and an eighth row holding record 14 alone.
                For i As Integer = 0 To intLast
                    If intPerRow = 1 Then
                        strTemp = ""
                        bolDisp = True
                    ElseIf intPerRow = 2 And (i = 0 Or (i Mod 2) = 0) Then
                        ' A record at an even index starts a new pair. It is buffered and shown
                        ' together with the next record, or alone when it is the last.
                        bolDisp = (i = intLast)
                        strTemp = ""
                    Else
                        ' An odd-index record appends to the buffered even record, so the
                        ' separator makes its fields land in cells 選択2 to 金額2.
                        strTemp &= "|"
                        bolDisp = True
                    End If

                    Select Case m_処理区分
                        Case en処理区分.RCS分析
                            ' The visit date is shown as yyyy/MM/dd when LongToDate's result
                            ' parses as a date, and blank otherwise.
                            str来店日 = Me.m_clsICF.LongToDate(m_DataSet.Tables(0).Rows(i).Item("来店日").ToString)
                            If IsDate(str来店日) Then
                                str来店日 = CDate(str来店日).ToString("yyyy/MM/dd")
                            Else
                                str来店日 = ""
                            End If
                            ' Each record starts with "False" so its check-box cell comes up
                            ' unchecked.
                            strTemp &= "False|"
                            strTemp &= m_DataSet.Tables(0).Rows(i).Item("顧客CD").ToString & "|"
                            strTemp &= m_DataSet.Tables(0).Rows(i).Item("顧客名称").ToString & "様|"
                            strTemp &= str来店日

                        Case en処理区分.デシル分析
                            strTemp &= "False|"
                            strTemp &= m_DataSet.Tables(0).Rows(i).Item("顧客CD").ToString & "|"
                            strTemp &= m_DataSet.Tables(0).Rows(i).Item("顧客名").ToString & "様|"
                            ' Amounts get thousands separators and a yen sign, for example 1234567
                            ' becomes "1,234,567円".
                            strTemp &= Format(m_DataSet.Tables(0).Rows(i).Item("金額"), "#,##0") & "円"

                        Case en処理区分.RFM分析
                            str来店日 = Me.m_clsICF.LongToDate(m_DataSet.Tables(0).Rows(i).Item("来店日").ToString)
                            If IsDate(str来店日) Then
                                str来店日 = CDate(str来店日).ToString("yyyy/MM/dd")
                            Else
                                str来店日 = ""
                            End If
                            strTemp = strTemp & "False|" & m_DataSet.Tables(0).Rows(i).Item("顧客CD").ToString & "|" & m_DataSet.Tables(0).Rows(i).Item("顧客名称").ToString & "様|" & str来店日

                    End Select


                    If bolDisp Then
                        '改行チェック*****************************
                        strBind = Split(strTemp, "|")
                        dgv_顧客リスト.Rows.Add(strBind)
                    End If

                Next i
            End With
        End If

        ' The data set is only needed to fill the grid once; later actions read customer codes
        ' back from the grid.
        If Not IsNothing(m_DataSet) Then
            m_DataSet.Dispose()
        End If

    End Sub

    '************************************************************
    '　機能：閉じるボタン
    '　引数：
    '　戻値：
    '************************************************************
    Private Sub btn_閉じる_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_閉じる.Click
        Me.Close()
    End Sub

    Private Function Get_対象リスト() As Boolean
        Dim blnRet As Boolean
        Dim strSQL As String = ""

        ' Each branch selects three columns in the order Set_顧客リスト expects for the same analysis
        ' kind.
        Select Case m_処理区分
            Case en処理区分.RCS分析

                strSQL = "SELECT 顧客CD , 顧客名称 , 来店日"
                strSQL &= " FROM wk_RCS集計 "
                strSQL &= " WHERE 会社CD = " & m_Local.int会社CD
                strSQL &= "  AND 月区分 = " & m_月区分
                strSQL &= "  AND 商品分類CD = " & m_商品分類CD
                ' 来店区分 99 means all visit types, so no visit-type condition is added.
                If m_来店区分 <> 99 Then
                    strSQL &= "  AND 来店区分 = " & m_来店区分
                End If

            Case en処理区分.デシル分析

                strSQL = "SELECT WK_デシル集計.顧客CD,"
                strSQL &= " D_11_予約売上.顧客名,"
                strSQL &= " SUM(D_11_予約売上.合計金額) AS 金額"
                strSQL &= " FROM D_11_予約売上 "
                strSQL &= " INNER JOIN"
                strSQL &= " WK_デシル集計 ON D_11_予約売上.顧客CD = WK_デシル集計.顧客CD "
                strSQL &= " INNER JOIN"
                strSQL &= " D_12_予約売上明細 ON D_11_予約売上.会社CD = D_12_予約売上明細.会社CD"
                strSQL &= " AND D_11_予約売上.売上年度 = D_12_予約売上明細.売上年度"
                strSQL &= " AND D_11_予約売上.伝票No = D_12_予約売上明細.伝票No"
                strSQL &= " WHERE D_11_予約売上.会社CD = " & m_Local.int会社CD.ToString()
                strSQL &= " AND WK_デシル集計.RANK = " & m_Rank.ToString()
                ' 商品分類CD 0 means every product category; otherwise only detail lines of that
                ' category count towards the summed amount.
                If m_商品分類CD <> 0 Then
                    strSQL &= " AND D_12_予約売上明細.商品分類CD = '" & m_商品分類CD.ToString() & "'"
                End If
                ' Deleted slips and detail lines are left out; a null deletion flag counts as not
                ' deleted.
                strSQL &= " AND ISNULL(D_12_予約売上明細.削除済FLG, 0) = 0"
                strSQL &= " AND ISNULL(D_11_予約売上.削除済FLG, 0) = 0"
                strSQL &= " GROUP BY "
                strSQL &= " WK_デシル集計.顧客CD,"
                strSQL &= " D_11_予約売上.顧客名"
                strSQL &= " ORDER BY D_11_予約売上.顧客名"

            Case en処理区分.RFM分析

                ' The two RFM conditions are inserted into the WHERE clause as given.
                m_Where = m_RFM(0).ToString()
                m_Where &= " AND " & m_RFM(1).ToString()
                strSQL = "SELECT 顧客CD , 顧客名称 , 来店日 " _
                       & " FROM wk_RFM集計 " _
                       & " WHERE 会社CD = " & m_Local.int会社CD _
                       & " AND " & m_Where _
                       & " ; "

        End Select

        m_DataSet = m_clsICF.GetQueryDataSet(strSQL, "t_Tmp")
        If Not IsNothing(m_DataSet) Then
            ' An empty result leaves m_NoDataFlg True, so the grid stays empty.
            If m_DataSet.Tables(0).Rows.Count > 0 Then
                m_NoDataFlg = False
            End If
        End If

        Return blnRet
    End Function

    ''' <summary>
    ''' Returns True only when the header and every detail row were inserted; it stays False if the
    ''' header insert fails, if a detail insert fails, or if the customer lookup finds no row.
    ''' </summary>
    Private Function Save_配信予約() As Boolean
        Dim blnRet As Boolean
        Dim intIndex As Integer
        Dim dsTemp As DataSet
        Dim lngKey As Long
        Dim strSQL As String = ""
        Dim strCD As String

        Save_配信予約 = False

        lngKey = 1
        ' The next reservation number is one above the company's current highest; with none yet it
        ' is 1, and with 41 as the highest it becomes 42.
        strSQL = " SELECT TOP 1 送信予約No FROM D_95_送信  WHERE 会社CD = " & m_Local.int会社CD & " ORDER BY 送信予約No DESC;"

        dsTemp = m_clsICF.GetQueryDataSet(strSQL, "t_Tmp")
        If dsTemp.Tables(0).Rows.Count > 0 Then
            lngKey = CLng(Val(dsTemp.Tables(0).Rows(0).Item("送信予約No").ToString) + 1)
        End If
        dsTemp.Dispose()

        m_送信予約No = CInt(lngKey)

        ' The header is written first, with 送信区分 4, empty subject and body, zero start and end
        ' dates and times, and today's date and time for the registration fields.
        strSQL = " INSERT INTO D_95_送信  (会社CD , 送信予約No , 送信区分 , 件名 , 本文 , 送信開始日付 , 送信開始時間 , 送信終了日付 , 送信終了時間 ,   削除済FLG , 登録日 , 更新日 , 更新時間 ) "
        strSQL &= " VALUES(" & m_Local.int会社CD & "," & lngKey & ",4,'','',"
        strSQL &= "0,0,0,0,0,"
        strSQL &= Now.ToString("yyyyMMdd") & "," & Now.ToString("yyyyMMdd") & "," & Now.ToString("HHmmss") & ");"

        blnRet = m_clsICF.ExecQuery(strSQL)

        If blnRet Then

            strCD = ""

            For intIndex = 0 To Me.dgv_顧客リスト.RowCount - 1
                ' Every listed customer is included whether or not it is checked, in the two-per-row
                ' layout the second one of a row too. Single quotes are doubled to keep each value
                ' inside its SQL literal.
                strCD &= "'" & dgv_顧客リスト.Item(EN_Grid_列.顧客CD1, intIndex).Value.ToString.Replace("'", "''") & "',"
                If dgv_顧客リスト.Item(EN_Grid_列.顧客CD2, intIndex).Value IsNot Nothing Then strCD &= "'" & dgv_顧客リスト.Item(EN_Grid_列.顧客CD2, intIndex).Value.ToString.Replace("'", "''") & "',"
            Next

            ' Drops the trailing comma; this needs at least one grid row, since strCD would
            ' otherwise be empty.
            strCD = strCD.Substring(0, strCD.Length - 1)

            ' Customers marked as deleted in the master are skipped, so the detail rows can be
            ' fewer than the grid entries.
            strSQL = " SELECT 顧客CD , 漢字氏名 , 郵便番号 , 住所1 , 住所2 , 住所3 , EMail " & vbCr _
                   & " FROM M_10_顧客 " & vbCr _
                   & " WHERE IsNull(削除済FLG,0) = 0 " & vbCr _
                   & " AND 顧客CD IN(" & strCD & ") " & vbCr _
                   & " ; " & vbCr

            dsTemp = m_clsICF.GetQueryDataSet(strSQL, "t_Tmp")
            If dsTemp.Tables(0).Rows.Count > 0 Then
                For intIndex = 0 To dsTemp.Tables(0).Rows.Count - 1

                    strSQL = " INSERT INTO D_96_送信明細   (会社CD , 送信予約No , 顧客CD , 顧客名 , EMail , 郵便番号 , 住所1 , 住所2 , 住所3 ,   送信完了日付 , 送信完了時間 ,  削除済FLG , 登録日 , 更新日 , 更新時間 ) "
                    With dsTemp.Tables(0).Rows(intIndex)
                        ' Fields are read by en顧客 position but written in the order of the INSERT
                        ' column list, where EMail comes before 郵便番号.
                        strSQL &= " VALUES(" & m_Local.int会社CD & "," & lngKey & ",'" & .Item(en顧客.顧客CD).ToString.Replace("'", "''") & "','" & .Item(en顧客.漢字氏名).ToString.Replace("'", "''") & "','" & .Item(en顧客.EMail).ToString.Replace("'", "''") & "','" & .Item(en顧客.郵便番号).ToString.Replace("'", "''") & "','" & .Item(en顧客.住所1).ToString.Replace("'", "''") & "','" & .Item(en顧客.住所2).ToString.Replace("'", "''") & "','" & .Item(en顧客.住所3).ToString.Replace("'", "''") & "',"
                    End With
                    ' Completion date, completion time and deletion flag start at zero.
                    strSQL &= "0,0,0,"
                    strSQL &= Now.ToString("yyyyMMdd") & "," & Now.ToString("yyyyMMdd") & "," & Now.ToString("HHmmss") & ");"

                    blnRet = m_clsICF.ExecQuery(strSQL)
                    ' On the first failed detail insert, the header and any details already
                    ' written under this number are deleted, the loop stops and False is returned.
                    If blnRet = False Then
                        strSQL = "DELETE FROM D_95_送信 WHERE 会社CD = " & m_Local.int会社CD _
                               & " AND 送信予約No = " & lngKey _
                               & " ; " _
                               & "DELETE FROM D_96_送信明細 WHERE 会社CD = " & m_Local.int会社CD _
                               & " AND 送信予約No = " & lngKey _
                               & " ; "
                        m_clsICF.ExecQuery(strSQL)
                        Exit For
                    End If

                Next intIndex

                dsTemp.Dispose()

                m_送信予約No = CInt(lngKey)

                Save_配信予約 = blnRet

            End If

        End If

    End Function

    ''' <summary>
    ''' One handler serves the three delivery buttons; the sender decides the one-digit kind passed
    ''' to the delivery program.
    ''' </summary>
    Private Sub btn_DM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DMハガキ.Click, btn_DMラベル.Click, btn_Mail.Click
        Dim strParam As String = ""
        'DMメール配信

        If sender.Equals(btn_Mail) Then
            strParam = "1"
        ElseIf sender.Equals(btn_DMラベル) Then
            strParam = "2"
        ElseIf sender.Equals(btn_DMハガキ) Then
            strParam = "3"
        End If

        ' And evaluates both operands, so the reservation is always saved before the kind is
        ' checked.
        If Save_配信予約() And strParam.Length > 0 Then

            Dim ps() As System.Diagnostics.Process

            ' The program is started only when no process of that name is running; otherwise the
            ' reservation is saved but nothing is launched.
            ps = System.Diagnostics.Process.GetProcessesByName("CRM8100_DMMAIL配信")

            If ps.Length = 0 Then
                Try
                    Dim p As System.Diagnostics.Process
                    ' The argument is the reservation number padded to eight digits followed by
                    ' the kind digit, for example reservation 42 sent by mail gives "000000421".
                    p = Process.Start("CRM8100_DMMAIL配信.exe", m_送信予約No.ToString("00000000") & strParam)
                    ' Disposing the Process object only releases this form's handle; the started
                    ' program keeps running.
                    p.Dispose()
                Catch ex As Exception
                    MessageBox.Show("DMメール配信プログラムが指定フォルダに見つかりませんでした" & vbCrLf & ex.Message, "ファイルエラー - " & m_Local.strAppTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If

        End If

    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region "Enum"
    ''' <summary>
    ''' Public because callers pass it to 処理区分; when that property is never set, the zero value
    ''' RCS分析 applies.
    ''' </summary>
    Public Enum en処理区分
        RCS分析
        デシル分析
        RFM分析
    End Enum
#End Region

End Class
