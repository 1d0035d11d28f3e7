'************************************************************************************************
' Stand-in for the company's shared library clsCommDB (not available here).
' mclsCommDB holds the initial settings file INI\CommDB.xml beside this dll and the database
' connection; PostgreSQL (Npgsql) stands in for the company's Oracle server.
'************************************************************************************************
Imports Npgsql

Namespace clsCommDB

    ''' <summary>初期設定 (INI\CommDB.xml)</summary>
    Public Class XmlInitData
        Public Xml会社 As String = "1"
        Public Xml店舗 As String = "0"
        Public Xml端末 As String = "0"
        Public Xml処理店舗 As String = "99999"
        Public Xml担当者 As String = "0"
        Public Xml担当Level As String = "0"
        Public XmlプリンタName As String = ""
        Public XmlCSV_WRITE_PATHLast As String = ""
        Public XmlSYS_TYPE As String = "0"
        Public XmlUSER_DIR As String = ""
        Public XmlUSER_ID As String = ""
        Public XmlDB_HOST As String = "127.0.0.1"
        Public XmlDB_PORT As String = "5432"
        Public XmlDB_NAME As String = ""
        Public XmlDB_USER As String = ""
        Public XmlDB_PASSWORD As String = ""
    End Class

    Public Class mclsCommDB
        Public mcnnMate As NpgsqlConnection
        Public Xml初期設定 As XmlInitData
        Public gintSYS_TYPE As Integer
        Public mstrUSER_DIR As String
        Public gstrUSER_ID As String
        Private mintDBDate As Integer

        Public Sub New()
            Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(XmlInitData))
            Using sr As New System.IO.StreamReader(fncIniPath(), System.Text.Encoding.UTF8)
                Xml初期設定 = CType(xs.Deserialize(sr), XmlInitData)
            End Using
            With Xml初期設定
                gintSYS_TYPE = CInt(Val(.XmlSYS_TYPE))
                mstrUSER_DIR = .XmlUSER_DIR
                gstrUSER_ID = .XmlUSER_ID
                mcnnMate = New NpgsqlConnection(String.Format("Host={0};Port={1};Database={2};Username={3};Password={4}", _
                                                .XmlDB_HOST, .XmlDB_PORT, .XmlDB_NAME, .XmlDB_USER, .XmlDB_PASSWORD))
            End With
        End Sub

        Private Shared Function fncIniPath() As String
            Return System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(mclsCommDB).Assembly.Location), "INI", "CommDB.xml")
        End Function

        ''' <summary>共通終了: 初期設定をファイルへ書き戻す</summary>
        Public Sub psb共通終了()
            Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(XmlInitData))
            Using sw As New System.IO.StreamWriter(fncIniPath(), False, New System.Text.UTF8Encoding(False))
                xs.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>データベースの日付を mintSYSDATE (yyyyMMdd) に取得</summary>
        Public Sub pfcGetSysdate()
            mintDBDate = CInt(modDB.fncTable(mcnnMate, "SELECT to_char(current_date, 'YYYYMMDD')").Rows(0)(0))
        End Sub

        Public ReadOnly Property mintSYSDATE() As Integer
            Get
                Return mintDBDate
            End Get
        End Property
    End Class

    ''' <summary>Parameterised queries of the stand-in classes; values bind to @p0, @p1, ...</summary>
    Friend Module modDB
        Private Function fncCommand(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal objValues() As Object) As NpgsqlCommand
            If cnn.State = ConnectionState.Closed Then cnn.Open()
            Dim cmd As New NpgsqlCommand(strSQL, cnn)
            For i As Integer = 0 To objValues.Length - 1
                cmd.Parameters.AddWithValue("p" & i, objValues(i))
            Next
            Return cmd
        End Function

        Public Function fncTable(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objValues() As Object) As DataTable
            Dim dtb As New DataTable
            Using cmd As NpgsqlCommand = fncCommand(cnn, strSQL, objValues), rdr As NpgsqlDataReader = cmd.ExecuteReader()
                dtb.Load(rdr)
            End Using
            Return dtb
        End Function

        Public Function fncExec(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objValues() As Object) As Integer
            Using cmd As NpgsqlCommand = fncCommand(cnn, strSQL, objValues)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Module
End Namespace
