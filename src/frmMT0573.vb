' Sets up and tears down a maintenance screen built around a detail sheet, shop and sale-code
' inputs and a discount-rate box. Load makes sure a shared database object exists and records the
' connection state. It then runs the startup routine, which ends the process if it fails, and
' reads the screen definition and settings. Shown clears the screen, opens the database and
' adjusts the tax labels from global flags. FormClosed writes operator and CSV-path settings back
' through the shared object and closes the connection only if it was closed when the form loaded.
Partial Class frmMT0573
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls are declared WithEvents so that handlers elsewhere in this partial class can
    ''' attach to them with Handles clauses.
    ''' </summary>
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents pnlKey As System.Windows.Forms.Panel
    Friend WithEvents lblSDate As System.Windows.Forms.Label
    Friend WithEvents txtSDate As NnsTextBox.NnsTextBox
    Friend WithEvents cboTenpo As System.Windows.Forms.ComboBox
    Friend WithEvents txtTenpo As NnsTextBox.NnsTextBox
    Friend WithEvents lblTenpoNM As System.Windows.Forms.Label
    Friend WithEvents lblTenpoCD As System.Windows.Forms.Label
    Friend WithEvents txtTOKUBAI As NnsTextBox.NnsTextBox
    Friend WithEvents lbl特売CD As System.Windows.Forms.Label
    Friend WithEvents txtTOKUBAI_NM As NnsTextBox.NnsTextBox
    Friend WithEvents cboTOKUBAI As System.Windows.Forms.ComboBox
    Friend WithEvents mrsMEISAI As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbn定価 As System.Windows.Forms.RadioButton
    Friend WithEvents rbn売単価 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt値引率 As NnsTextBox.NnsTextBox
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lblTaxName As System.Windows.Forms.Label

    ''' <summary>
    ''' Upper bound 24 gives 25 flags, which Load passes to subInit_FuncPanel to configure the
    ''' function-key panel.
    ''' </summary>
    Private mblnFkeyUse(24) As Boolean
#Region "変数宣言（KEY用)"
    ''' <summary>
    ''' Upper bound 5 gives six slots for the key-entry controls.
    ''' </summary>
    Private mctrlKey(5) As System.Windows.Forms.Control
    Private mblnDoubleAction As Boolean = False '--- 両fmVBL007Fの問題
#End Region

#Region "ADO関連変数宣言 "
    ''' <summary>
    ''' Captured in Load before any startup work, so FormClosed can tell whether the connection was
    ''' already open when the form started.
    ''' </summary>
    Private mIniCnnState As System.Data.ConnectionState
#End Region

    'ASP.NET用 2011/06/23---------------------------START
    Private mblnModeASP As Boolean = False
    ''' <summary>
    ''' Stays empty unless Load detects web mode, then holds "\" &amp; user dir &amp; "\" &amp; user
    ''' ID.
    ''' </summary>
    Private mstrUserDir As String = ""
    'ASP.NET用 2011/06/23-----------------------------END

    '非同期でサマリｰを更新するか()
    Private mblnTekiyoTody As Boolean = False
    Private mblnSokuHanei As Boolean = False

    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        gstrVER = "Ver " + Me.ProductVersion()
    End Sub

    Public Sub New(ByVal strArg As String)

        '// この呼び出しを追加(バッチから起動時(引数あり)はせて実行する)
        Me.New()
    End Sub

    ''' <summary>
    ''' Stores the caller's shared object in the global, so Load does not create its own instance.
    ''' </summary>
    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
        Me.New()
        gobjCommDB = objCommDB
    End Sub

    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strArg As String)
        Me.New()
        gobjCommDB = objCommDB
    End Sub

    ''' <summary>
    ''' Puts a default caption in each screen-definition name that is Nothing. A configured name
    ''' builds the matching not-registered message instead, for example "店舗A" gives "店舗A 未登録". A
    ''' default name leaves that message as it was, and the supplier name never produces a message.
    ''' </summary>
    Private Sub subCheckMasterName()
        If mXml画面定義.XmlTENPO Is Nothing Then
            mXml画面定義.XmlTENPO = "店舗"
        Else
            gstrMsg店舗未登録 = mXml画面定義.XmlTENPO & " 未登録"
        End If
        If mXml画面定義.XmlBUMON Is Nothing Then
            mXml画面定義.XmlBUMON = "部門"
        Else
            gstrMsg部門未登録 = mXml画面定義.XmlBUMON & " 未登録"
            gstrMsg部門扱い = mXml画面定義.XmlBUMON & "扱い"
        End If
        If mXml画面定義.XmlSIIRE Is Nothing Then
            mXml画面定義.XmlSIIRE = "仕入先"
        End If
        If mXml画面定義.XmlSYOHN Is Nothing Then
            mXml画面定義.XmlSYOHN = "商品"
        Else
            gstrMsg商品未登録 = mXml画面定義.XmlSYOHN & " 未登録"
        End If
        If mXml画面定義.XmlTANTO Is Nothing Then
            mXml画面定義.XmlTANTO = "担当者"
        Else
            gstrMsg担当者未登録 = mXml画面定義.XmlTANTO & " 未登録"
        End If
    End Sub


    '--------------------------------------------------------------------------------
    '機　能：初期処理
    '引　数：なし
    '戻り値：なし
    '機　能：
    '備　考：
    '--------------------------------------------------------------------------------
    Private Sub frmMT0573_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' A negative value from fncReadHandyIni means the settings file could not be used. A
        ' warning is shown and loading still continues.
        Dim intRtn As Integer
        Dim strMSG As String = ""

        'DBを使用しないで初期値を設定する場合にインスタンスを生成
        If gobjCommDB Is Nothing Then
            gobjCommDB = New clsCommDB.mclsCommDB
        End If

        mIniCnnState = gobjCommDB.mcnnMate.State

        ' The mode is set to new entry before the startup routine runs. If that routine returns
        ' False, End stops the whole application, not just this form.
        genmMode = 処理Mode.新規
        If fncStartMain() = False Then
            End
        End If

        ' The screen definition must be read before subCheckMasterName, which looks at the names
        ' it loads.
        Call subXml_画面定義_Read()
        Call subCheckMasterName()

        Call subInit_HeadPanel()
        Call subInit_FuncPanel(mblnFkeyUse)

        ' 表示項目の設定
        Call subSet_MrsPropaty()

        'ASP.NET用 2011/06/23---------------------------START
        mblnModeASP = False
        mstrUserDir = ""
        Dim fvi As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(gstrAPL_PATH & "\clsCommDB.dll")
        If Val(fvi.ProductVersion.Replace(".", "")) >= 2050 Then
            ' Web mode is set only when the version test passes and the system type is 1.
            If gobjCommDB.gintSYS_TYPE = 1 Then 'Web_ASP
                mblnModeASP = True
                mstrUserDir = "\" & gobjCommDB.mstrUSER_DIR & "\" & gobjCommDB.gstrUSER_ID
            End If
        End If
        'ASP.NET用 2011/06/23-----------------------------END


        intRtn = fncReadHandyIni()
        If intRtn < 0 Then
            strMSG = "設定ファイル Handy_B.xmlが無いか、又は 設定内容が不正です。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub
    Private Sub frmMT0573_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown

        'Form表示
        Call sub画面初期化(True)

        Call subFkey_Function()
        CntHP.mcntHP_Disp()

        Me.Refresh()

        ' Refresh repaints the cleared screen before subInitDB runs.
        Call subInitDB()

        ' When list prices exclude tax, the header at column 7, row 0 of the sheet is relabeled
        ' and a note is appended to the tax label.
        If gbln定価_税抜 = True Then
            mrsMEISAI.ColumnHeaders(7, 0).Value = "定価(税抜)"
            lblTaxName.Text &= " （定価は税抜）"
            mrsMEISAI.Refresh()
        End If

        ' A configured tax name replaces the whole label text, including any list-price note
        ' appended just above.
        If Not Trim(gstrTaxName) = "" Then
            lblTaxName.Text = gstrTaxName
        End If

        ' Tax type 2 shows the "price excludes tax" label. The tax-name label is hidden only when
        ' no tax name is configured.
        If gintTaxType = 2 Then
            lbl売価は税抜額.Visible = True
            If Trim(gstrTaxName) = "" Then
                lblTaxName.Visible = False '税区分名を非表示
            End If
        End If
        If gint原価_税抜 = 2 Then
            'LBL:"原価額は税抜"
            lbl原価は税抜額.Visible = True
        End If

    End Sub


    '--------------------------------------------------------------------------------
    '機　能：終了処理
    '引　数：なし
    '戻り値：なし
    '機　能：
    '備　考：
    '--------------------------------------------------------------------------------
    Private Sub frmMT0573_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        'Xml担当者 終了処理()-----------------------------------------------------
        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString
        'Xml担当Level 終了処理()--------------------------
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        'Xml_CSV出力 終了処理()---------------------------
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        'Xmlへ設定保存 終了処理()-------------------------
        gobjCommDB.psb共通終了()
        '-------------------------------------------------------------------------------

        'DB関連------------------------------------------------------------------------
        If mIniCnnState = ConnectionState.Closed Then
            ' The connection is closed only when it was closed at load time, so a connection the
            ' caller passed in already open stays open. The settings are copied into the shared
            ' object before psb共通終了 runs.
            gobjCommDB.mcnnMate.Close()
        End If
        '-------------------------------------------------------------------------------

    End Sub


End Class
