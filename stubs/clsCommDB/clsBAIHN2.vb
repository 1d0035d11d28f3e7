'************************************************************************************************
' Stand-in for the company's class clsBAIHN2 (not available here): the details of a reserved
' selling-price change (予約売価変更) per company, store and number, and their executed history.
'************************************************************************************************
Imports clsCommDB.modDB

Namespace clsBAIHN2
    Public Class mclsBAIHN2
        Inherits clsCommDB.mclsTable

        ''' <summary>明細 (the program keeps rows from index 1)</summary>
        Public Structure Meisai
            Dim lngJAN As Long
            Dim intSTRDATE As Integer
            Dim decDKIN As Decimal
            Dim decDKINS As Decimal
            Dim decUKIN As Decimal
            Dim decUKINS As Decimal
            Dim intCLASS As Integer
            Dim intchkDelete As Integer
            Dim decBEFOR_DKIN As Decimal
            Dim decBEFOR_DKINS As Decimal
            Dim decBEFOR_UKIN As Decimal
            Dim decBEFOR_UKINS As Decimal
            Dim decBEFOR_TEIKA As Decimal
        End Structure

        Private Const C_COLUMNS As String = "jan, strdate, dkin, dkins, ukin, ukins, class, chkdelete, befor_dkin, befor_dkins, befor_ukin, befor_ukins, befor_teika"

        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mintCd As Integer
        Public mintStartDate As Integer
        Public mintTNMTNO As Integer
        Public mstrPGMID As String = ""
        Public mudtM(0) As Meisai
        Public mintM_Raed_Max As Integer
        Public mintM_udt_Max As Integer

        ''' <summary>Number of detail rows of mintKaisya/mintTenpo/mintCd, -1 on an error.</summary>
        Public Function FncGetCount() As Long
            Try
                Return CLng(fncTable(mcnnMate, "SELECT count(*) FROM baihn WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2", mintKaisya, mintTenpo, mintCd).Rows(0)(0))
            Catch ex As Exception
                Return -1
            End Try
        End Function

        ''' <summary>Reads the details into mudtM(1..mintM_Raed_Max).</summary>
        Public Function FncData_Get() As Boolean
            Return fncRead(fncTable(mcnnMate, "SELECT " & C_COLUMNS & " FROM baihn WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2 ORDER BY gyo", _
                                    mintKaisya, mintTenpo, mintCd))
        End Function

        ''' <summary>Reads the details executed for mintStartDate (MH0529) into mudtM(1..mintM_Raed_Max).</summary>
        Public Function FncData_Get_Hist() As Boolean
            Return fncRead(fncTable(mcnnMate, "SELECT " & C_COLUMNS & " FROM baihn_hist WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2 AND strdate = @p3 ORDER BY gyo", _
                                    mintKaisya, mintTenpo, mintCd, mintStartDate))
        End Function

        Private Function fncRead(ByVal dtb As DataTable) As Boolean
            mintM_Raed_Max = dtb.Rows.Count
            ReDim mudtM(mintM_Raed_Max)
            For i As Integer = 1 To mintM_Raed_Max
                Dim r As DataRow = dtb.Rows(i - 1)
                With mudtM(i)
                    .lngJAN = CLng(r("jan")) : .intSTRDATE = CInt(r("strdate"))
                    .decDKIN = CDec(r("dkin")) : .decDKINS = CDec(r("dkins")) : .decUKIN = CDec(r("ukin")) : .decUKINS = CDec(r("ukins"))
                    .intCLASS = CInt(r("class")) : .intchkDelete = CInt(r("chkdelete"))
                    .decBEFOR_DKIN = CDec(r("befor_dkin")) : .decBEFOR_DKINS = CDec(r("befor_dkins"))
                    .decBEFOR_UKIN = CDec(r("befor_ukin")) : .decBEFOR_UKINS = CDec(r("befor_ukins")) : .decBEFOR_TEIKA = CDec(r("befor_teika"))
                End With
            Next
            Return mintM_Raed_Max > 0
        End Function

        Public Function FncDelete_Syori() As Boolean
            Try
                fncExec(mcnnMate, "DELETE FROM baihn WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2", mintKaisya, mintTenpo, mintCd)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Inserts mudtM(1..mintM_udt_Max) under mintKaisya/mintCd for each store, all or nothing.</summary>
        Public Function FncBAIHN_Insert_Syori(ByVal intTenpo() As Integer) As Boolean
            If mcnnMate.State = ConnectionState.Closed Then mcnnMate.Open()
            Using trn As Npgsql.NpgsqlTransaction = mcnnMate.BeginTransaction()
                Try
                    For Each intT As Integer In intTenpo
                        For i As Integer = 1 To mintM_udt_Max
                            With mudtM(i)
                                fncExec(mcnnMate, "INSERT INTO baihn (kaisya, tenpo, cd, gyo, " & C_COLUMNS & ", tnmtno, pgmid) VALUES " & _
                                        "(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18)", _
                                        mintKaisya, intT, mintCd, i, .lngJAN, .intSTRDATE, .decDKIN, .decDKINS, .decUKIN, .decUKINS, .intCLASS, .intchkDelete, _
                                        .decBEFOR_DKIN, .decBEFOR_DKINS, .decBEFOR_UKIN, .decBEFOR_UKINS, .decBEFOR_TEIKA, mintTNMTNO, mstrPGMID)
                            End With
                        Next
                    Next
                    trn.Commit()
                    Return True
                Catch ex As Exception
                    trn.Rollback()
                    Return False
                End Try
            End Using
        End Function
    End Class
End Namespace
