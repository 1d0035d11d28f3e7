'************************************************************************************************
' Stand-in for the batch program MT0556.EXE 売価差額在庫データ作成 (not available here): records the
' selling-price differences of what was applied on that date for the stores given.
'************************************************************************************************
Module MT0556
    Function Main(ByVal args() As String) As Integer
        Return fncRunBatch(args, New String() { _
            "DELETE FROM baisa WHERE kaisya = @p0 AND tenpo = @p1 AND strdate = @p2 AND cd BETWEEN @p3 AND @p4", _
            "INSERT INTO baisa (kaisya, tenpo, strdate, cd, jan, befor_ukin, ukin, sagaku) " & _
            "SELECT kaisya, tenpo, strdate, cd, jan, befor_ukin, ukin, ukin - befor_ukin FROM baihn_hist " & _
            "WHERE kaisya = @p0 AND tenpo = @p1 AND strdate = @p2 AND cd BETWEEN @p3 AND @p4"})
    End Function
End Module
