''' <summary>
''' Starts CustomerList in place of the analysis screens of the full program, which are not here:
''' PELNOTRACRM.exe RCS分析 来店区分 月区分 商品分類CD 基準月 | デシル分析 Rank 商品分類CD | RFM分析 condition1 condition2
''' </summary>
Public Module StartUp

    Public Sub Main(ByVal args() As String)
        Dim frm As CustomerList = Open(args)
        If frm.NoData Then
            MessageBox.Show("対象データがありません", "CRMソフトウェア")
        Else
            Application.Run(frm)
        End If
    End Sub

    ''' <summary>
    ''' Creates the list of the analysis named in args, sets its values and calls Fill.
    ''' </summary>
    Public Function Open(ByVal args() As String) As CustomerList
        Dim frm As New CustomerList
        frm.処理区分 = [Enum].Parse(GetType(CustomerList.en処理区分), args(0))
        Select Case args(0)
            Case "RCS分析"
                frm.来店区分 = CInt(args(1))
                frm.月区分 = CInt(args(2))
                frm.商品分類CD = CInt(args(3))
                frm.基準月 = CInt(args(4))
            Case "デシル分析"
                frm.Rank = CInt(args(1))
                frm.商品分類CD = CInt(args(2))
            Case "RFM分析"
                frm.RFM = New ArrayList(New String() {args(1), args(2)})
        End Select
        frm.Fill()
        Return frm
    End Function

End Module
