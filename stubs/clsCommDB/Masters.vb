'************************************************************************************************
' Stand-ins for the company's master classes (not available here): products, departments, other
' names (colour, size), tax master, staff and reserved-price-change names, read from PostgreSQL.
'************************************************************************************************
Imports Npgsql
Imports clsCommDB.modDB

Namespace clsCommDB
    ''' <summary>Connection of a master class, set by its user.</summary>
    Public MustInherit Class mclsTable
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As mclsCommDB
    End Class
End Namespace

Namespace clsSYOHN
    Public Class mclsSYOHN
        Inherits clsCommDB.mclsTable

        Public Structure Data
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mlngCD As Long
            Dim mstrNM As String
            Dim mstrHINBAN As String
            Dim mintBUMON As Integer
            Dim mintMAKER As Integer
            Dim mintCOLONO As Integer
            Dim mintSIZENO As Integer
            Dim mintCLASS As Integer
            Dim mintURITAX As Integer
            Dim mdecTEIKA As Decimal
            Dim mdecDKIN As Decimal
            Dim mdecDKINS As Decimal
            Dim mdecUKIN As Decimal
            Dim mdecUKINS As Decimal
            Dim mintDELDATE As Integer
        End Structure

        Public mudtSYOHN(0) As Data

        ''' <summary>商品取得: key mudtSYOHN(0) company, store, JAN; False when there is none.</summary>
        Public Function fnc商品_get() As Boolean
            Dim udt As New Data
            With mudtSYOHN(0)
                udt.mintKAISYA = .mintKAISYA : udt.mintTENPO = .mintTENPO : udt.mlngCD = .mlngCD
                Dim dtb As DataTable = fncTable(mcnnMate, "SELECT nm, hinban, bumon, maker, colono, sizeno, class, uritax, teika, dkin, dkins, ukin, ukins, deldate " & _
                                                "FROM syohn WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2", .mintKAISYA, .mintTENPO, .mlngCD)
                If dtb.Rows.Count > 0 Then
                    Dim r As DataRow = dtb.Rows(0)
                    udt.mstrNM = CStr(r("nm")) : udt.mstrHINBAN = CStr(r("hinban"))
                    udt.mintBUMON = CInt(r("bumon")) : udt.mintMAKER = CInt(r("maker"))
                    udt.mintCOLONO = CInt(r("colono")) : udt.mintSIZENO = CInt(r("sizeno"))
                    udt.mintCLASS = CInt(r("class")) : udt.mintURITAX = CInt(r("uritax"))
                    udt.mdecTEIKA = CDec(r("teika")) : udt.mdecDKIN = CDec(r("dkin")) : udt.mdecDKINS = CDec(r("dkins"))
                    udt.mdecUKIN = CDec(r("ukin")) : udt.mdecUKINS = CDec(r("ukins")) : udt.mintDELDATE = CInt(r("deldate"))
                End If
                mudtSYOHN(0) = udt
                Return dtb.Rows.Count > 0
            End With
        End Function
    End Class
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Inherits clsCommDB.mclsTable

        Public Structure Data
            Dim mintKAISYA As Integer
            Dim mintCD As Integer
            Dim mstrNM As String
            Dim mintURITAX As Integer
            Dim mintTAXNO As Integer
        End Structure

        Public mudtBUMON(0) As Data

        ''' <summary>部門取得: key mudtBUMON(0) company, code.</summary>
        Public Function fnc部門_get() As Boolean
            Dim dtb As DataTable = fncTable(mcnnMate, "SELECT nm, uritax, taxno FROM bumon WHERE kaisya = @p0 AND cd = @p1", _
                                            mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
            If dtb.Rows.Count = 0 Then Return False
            mudtBUMON(0).mstrNM = CStr(dtb.Rows(0)("nm"))
            mudtBUMON(0).mintURITAX = CInt(dtb.Rows(0)("uritax"))
            mudtBUMON(0).mintTAXNO = CInt(dtb.Rows(0)("taxno"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSNAME
    ''' <summary>その他名称: MAIN 6 size, 8 colour.</summary>
    Public Class mclsSNAME
        Inherits clsCommDB.mclsTable

        Public Structure Data
            Dim mintKAISYA As Integer
            Dim mintMAIN As Integer
            Dim mlngSUB As Long
            Dim mstrNM As String
        End Structure

        Public mudtSNAME(0) As Data

        Public Function fncその他名_get() As Boolean
            Dim dtb As DataTable = fncTable(mcnnMate, "SELECT nm FROM sname WHERE kaisya = @p0 AND main = @p1 AND sub = @p2", _
                                            mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
            If dtb.Rows.Count = 0 Then Return False
            mudtSNAME(0).mstrNM = CStr(dtb.Rows(0)("nm"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsTAXMF
    ''' <summary>税マスタ: rate 1 before the switch date ZDATE, rate 2 from it.</summary>
    Public Class mclsTAXMF
        Inherits clsCommDB.mclsTable

        Public Structure Data
            Dim mintZDATE As Integer
            Dim mdecRITU1 As Decimal
            Dim mdecRITU2 As Decimal
        End Structure

        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mudtTAXMF(0) As Data

        Public Function fncTAXMF_Check() As Boolean
            Dim dtb As DataTable = fncTable(mcnnMate, "SELECT zdate, ritu1, ritu2 FROM taxmf WHERE kaisya = @p0 AND cd = @p1", mintKAISYA, mintCD)
            If dtb.Rows.Count = 0 Then Return False
            mudtTAXMF(0).mintZDATE = CInt(dtb.Rows(0)("zdate"))
            mudtTAXMF(0).mdecRITU1 = CDec(dtb.Rows(0)("ritu1"))
            mudtTAXMF(0).mdecRITU2 = CDec(dtb.Rows(0)("ritu2"))
            Return True
        End Function

        Public ReadOnly Property mdecRITU1() As Decimal
            Get
                Return mudtTAXMF(0).mdecRITU1
            End Get
        End Property

        Public ReadOnly Property mdecRITU2() As Decimal
            Get
                Return mudtTAXMF(0).mdecRITU2
            End Get
        End Property
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Inherits clsCommDB.mclsTable

        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrTANTO_Name As String = ""
        Public mintPassWord As Integer
        Public mintLevel As Integer

        ''' <summary>担当者チェック: True and name, password (0 = none) and level when the code is registered.</summary>
        Public Function fncTANTO_Check() As Boolean
            Dim dtb As DataTable = fncTable(mcnnMate, "SELECT nm, password, level FROM tanto WHERE kaisya = @p0 AND cd = @p1", mintKAISYA, mlngCD)
            If dtb.Rows.Count = 0 Then Return False
            mstrTANTO_Name = CStr(dtb.Rows(0)("nm"))
            mintPassWord = CInt(dtb.Rows(0)("password"))
            mintLevel = CInt(dtb.Rows(0)("level"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsBAINM
    ''' <summary>予約売価変更名: one name and start date per company, store and number.</summary>
    Public Class mclsBAINM
        Inherits clsCommDB.mclsTable

        Public Structure Data
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mintCD As Integer
            Dim mstrNM As String
            Dim mintSTRDATE As Integer
            Dim mintTNMTNO As Integer
            Dim mstrPGMID As String
        End Structure

        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mintCd As Integer
        Public mlngTANTO As Long
        Public mudtBAINM(0) As Data

        Public Function fnc予約売価変更名_get() As Boolean
            Dim dtb As DataTable = fncTable(mcnnMate, "SELECT nm, strdate FROM bainm WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2", _
                                            mudtBAINM(0).mintKAISYA, mudtBAINM(0).mintTENPO, mudtBAINM(0).mintCD)
            If dtb.Rows.Count = 0 Then Return False
            mudtBAINM(0).mstrNM = CStr(dtb.Rows(0)("nm"))
            mudtBAINM(0).mintSTRDATE = CInt(dtb.Rows(0)("strdate"))
            Return True
        End Function

        ''' <summary>Adds the name of mintKaisya/mintTenpo/mintCd from mudtBAINM(0), or updates it.</summary>
        Public Function fncUpSert() As Boolean
            Try
                With mudtBAINM(0)
                    fncExec(mcnnMate, "INSERT INTO bainm (kaisya, tenpo, cd, nm, strdate, tanto, tnmtno, pgmid) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7) " & _
                            "ON CONFLICT (kaisya, tenpo, cd) DO UPDATE SET nm = @p3, strdate = @p4, tanto = @p5, tnmtno = @p6, pgmid = @p7, upddate = now()", _
                            mintKaisya, mintTenpo, mintCd, .mstrNM, .mintSTRDATE, mlngTANTO, .mintTNMTNO, .mstrPGMID)
                End With
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
