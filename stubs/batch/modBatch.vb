'************************************************************************************************
' Stand-in shared by the batch programs MH0529.EXE and MT0556.EXE (not available here): reads the
' argument "yyyyMMdd,stores joined by -,from,to" and runs the program's SQL for each store in one
' transaction on the connection of clsCommDB.
'************************************************************************************************
Imports Npgsql

Module modBatch
    ''' <summary>Runs each statement per store with @p0 company, @p1 store, @p2 date, @p3 from, @p4 to.</summary>
    Public Function fncRunBatch(ByVal strArgs() As String, ByVal strSQL() As String) As Integer
        Dim s() As String = String.Join(",", strArgs).Split(","c)
        Dim objCommDB As New clsCommDB.mclsCommDB
        Dim cnn As NpgsqlConnection = objCommDB.mcnnMate
        cnn.Open()
        Using trn As NpgsqlTransaction = cnn.BeginTransaction()
            For Each strTenpo As String In s(1).Split("-"c)
                For Each strStatement As String In strSQL
                    Using cmd As New NpgsqlCommand(strStatement, cnn, trn)
                        cmd.Parameters.AddWithValue("p0", CInt(objCommDB.Xml初期設定.Xml会社))
                        cmd.Parameters.AddWithValue("p1", CInt(strTenpo))
                        cmd.Parameters.AddWithValue("p2", CInt(s(0)))
                        cmd.Parameters.AddWithValue("p3", CInt(s(2)))
                        cmd.Parameters.AddWithValue("p4", CInt(s(3)))
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Next
            trn.Commit()
        End Using
        cnn.Close()
        Return 0
    End Function
End Module
