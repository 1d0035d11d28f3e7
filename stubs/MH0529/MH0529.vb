'************************************************************************************************
' Stand-in for the batch program MH0529.EXE 予約売価適用 (not available here): applies the registered,
' not excluded details of that date to the product master of the stores given, and records them
' as executed in baihn_hist.
'************************************************************************************************
Module MH0529
    Private Const C_KEY As String = "b.kaisya = @p0 AND b.tenpo = @p1 AND b.strdate = @p2 AND b.cd BETWEEN @p3 AND @p4 AND b.chkdelete = 0"

    Function Main(ByVal args() As String) As Integer
        Return fncRunBatch(args, New String() { _
            "UPDATE syohn s SET dkin = b.dkin, dkins = b.dkins, ukin = b.ukin, ukins = b.ukins, class = b.class FROM baihn b " & _
            "WHERE " & C_KEY & " AND s.kaisya = b.kaisya AND s.tenpo = b.tenpo AND s.cd = b.jan", _
            "DELETE FROM baihn_hist b WHERE " & C_KEY, _
            "INSERT INTO baihn_hist SELECT b.* FROM baihn b WHERE " & C_KEY})
    End Function
End Module
