Partial Class frmMT0573
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnTaisyoGai As System.Windows.Forms.Button
    Friend WithEvents btnTaisyo As System.Windows.Forms.Button
    Friend WithEvents lbl原価は税抜額 As System.Windows.Forms.Label
    Friend WithEvents lbl売価は税抜額 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMT0573))
        Me.CntHP = New cntHaedPanel.cntHeadPanel
        Me.lbl処理区分 = New System.Windows.Forms.Label
        Me.pnlKey = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txt値引率 = New NnsTextBox.NnsTextBox
        Me.rbn売単価 = New System.Windows.Forms.RadioButton
        Me.rbn定価 = New System.Windows.Forms.RadioButton
        Me.cboTOKUBAI = New System.Windows.Forms.ComboBox
        Me.txtTOKUBAI = New NnsTextBox.NnsTextBox
        Me.lbl特売CD = New System.Windows.Forms.Label
        Me.cboTenpo = New System.Windows.Forms.ComboBox
        Me.txtTenpo = New NnsTextBox.NnsTextBox
        Me.lblTenpoNM = New System.Windows.Forms.Label
        Me.lblTenpoCD = New System.Windows.Forms.Label
        Me.txtSDate = New NnsTextBox.NnsTextBox
        Me.lblSDate = New System.Windows.Forms.Label
        Me.txtTOKUBAI_NM = New NnsTextBox.NnsTextBox
        Me.mrsMEISAI = New GrapeCity.Win.ElTabelle.MultiRowSheet
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.lblTaxName = New System.Windows.Forms.Label
        Me.lbl売価は税抜額 = New System.Windows.Forms.Label
        Me.lbl原価は税抜額 = New System.Windows.Forms.Label
        Me.btnTaisyo = New System.Windows.Forms.Button
        Me.btnTaisyoGai = New System.Windows.Forms.Button
        Me.pnlKey.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.mrsMEISAI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'CntHP
        Me.CntHP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1013, 96)
        Me.CntHP.TabIndex = 1
        Me.CntHP.TabStop = False
        'lbl処理区分
        Me.lbl処理区分.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl処理区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl処理区分.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl処理区分.Location = New System.Drawing.Point(4, 62)
        Me.lbl処理区分.Name = "lbl処理区分"
        Me.lbl処理区分.Size = New System.Drawing.Size(256, 28)
        Me.lbl処理区分.TabIndex = 2
        Me.lbl処理区分.Text = "処理区分"
        'pnlKey
        Me.pnlKey.BackColor = System.Drawing.SystemColors.Control
        Me.pnlKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlKey.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlKey.Controls.Add(Me.GroupBox1)
        Me.pnlKey.Controls.Add(Me.cboTOKUBAI)
        Me.pnlKey.Controls.Add(Me.txtTOKUBAI)
        Me.pnlKey.Controls.Add(Me.lbl特売CD)
        Me.pnlKey.Controls.Add(Me.cboTenpo)
        Me.pnlKey.Controls.Add(Me.txtTenpo)
        Me.pnlKey.Controls.Add(Me.lblTenpoNM)
        Me.pnlKey.Controls.Add(Me.lblTenpoCD)
        Me.pnlKey.Controls.Add(Me.txtSDate)
        Me.pnlKey.Controls.Add(Me.lblSDate)
        Me.pnlKey.Controls.Add(Me.txtTOKUBAI_NM)
        Me.pnlKey.Enabled = False
        Me.pnlKey.Location = New System.Drawing.Point(4, 94)
        Me.pnlKey.Name = "pnlKey"
        Me.pnlKey.Size = New System.Drawing.Size(1004, 74)
        Me.pnlKey.TabIndex = 0
        Me.pnlKey.TabStop = True
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txt値引率)
        Me.GroupBox1.Controls.Add(Me.rbn売単価)
        Me.GroupBox1.Controls.Add(Me.rbn定価)
        Me.GroupBox1.Location = New System.Drawing.Point(468, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(512, 36)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        'Label3
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(20, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "値引の対象 :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label2
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(304, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "値引率 :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(460, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(F設定, F実行)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "％"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        'txt値引率
        Me.txt値引率.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt値引率.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txt値引率.Location = New System.Drawing.Point(388, 10)
        Me.txt値引率.MaxLength = 7
        Me.txt値引率.Name = "txt値引率"
        Me.txt値引率.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.全て
        Me.txt値引率.NnsDecimal = 2
        Me.txt値引率.NnsDefault = "0.00"
        Me.txt値引率.NnsErrValue = False
        Me.txt値引率.NnsExitCheck = True
        Me.txt値引率.NnsFormat = "#0.00"
        Me.txt値引率.NnsMaxByte = 32767
        Me.txt値引率.NnsMaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.txt値引率.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txt値引率.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値
        Me.txt値引率.NnsMsg = "入力の値が正しくありません"
        Me.txt値引率.NnsNextFocus = True
        Me.txt値引率.NnsOnlyChar = ""
        Me.txt値引率.NnsSelAll = True
        Me.txt値引率.Nnsﾏｲﾅｽ = False
        Me.txt値引率.Size = New System.Drawing.Size(68, 22)
        Me.txt値引率.TabIndex = 2
        Me.txt値引率.Tag = "1"
        Me.txt値引率.Text = "0.00"
        Me.txt値引率.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'rbn売単価
        Me.rbn売単価.AutoSize = True
        Me.rbn売単価.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn売単価.Location = New System.Drawing.Point(220, 10)
        Me.rbn売単価.Name = "rbn売単価"
        Me.rbn売単価.Size = New System.Drawing.Size(70, 19)
        Me.rbn売単価.TabIndex = 1
        Me.rbn売単価.Text = "売単価"
        Me.rbn売単価.UseVisualStyleBackColor = True
        'rbn定価
        Me.rbn定価.AutoSize = True
        Me.rbn定価.Checked = True
        Me.rbn定価.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn定価.Location = New System.Drawing.Point(140, 10)
        Me.rbn定価.Name = "rbn定価"
        Me.rbn定価.Size = New System.Drawing.Size(55, 19)
        Me.rbn定価.TabIndex = 0
        Me.rbn定価.TabStop = True
        Me.rbn定価.Text = "定価"
        Me.rbn定価.UseVisualStyleBackColor = True
        'cboTOKUBAI
        Me.cboTOKUBAI.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboTOKUBAI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTOKUBAI.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboTOKUBAI.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboTOKUBAI.FormattingEnabled = True
        Me.cboTOKUBAI.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboTOKUBAI.Items.AddRange(New Object() {" 01 仕入", " 02 返品", " 03 値引", " 04 現金仕入", " 05 現金返品"})
        Me.cboTOKUBAI.Location = New System.Drawing.Point(168, 40)
        Me.cboTOKUBAI.MaxDropDownItems = 10
        Me.cboTOKUBAI.Name = "cboTOKUBAI"
        Me.cboTOKUBAI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTOKUBAI.Size = New System.Drawing.Size(20, 21)
        Me.cboTOKUBAI.TabIndex = 8
        Me.cboTOKUBAI.TabStop = False
        Me.cboTOKUBAI.Tag = "1"
        'txtTOKUBAI
        Me.txtTOKUBAI.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTOKUBAI.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTOKUBAI.Location = New System.Drawing.Point(112, 40)
        Me.txtTOKUBAI.MaxLength = 3
        Me.txtTOKUBAI.Name = "txtTOKUBAI"
        Me.txtTOKUBAI.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.全て
        Me.txtTOKUBAI.NnsDecimal = 0
        Me.txtTOKUBAI.NnsDefault = "0"
        Me.txtTOKUBAI.NnsErrValue = False
        Me.txtTOKUBAI.NnsExitCheck = True
        Me.txtTOKUBAI.NnsFormat = ""
        Me.txtTOKUBAI.NnsMaxByte = 32767
        Me.txtTOKUBAI.NnsMaxValue = New Decimal(New Integer() {999, 0, 0, 0})
        Me.txtTOKUBAI.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTOKUBAI.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値
        Me.txtTOKUBAI.NnsMsg = "予約番号は １ ～ ９９９ です"
        Me.txtTOKUBAI.NnsNextFocus = True
        Me.txtTOKUBAI.NnsOnlyChar = ""
        Me.txtTOKUBAI.NnsSelAll = True
        Me.txtTOKUBAI.Nnsﾏｲﾅｽ = False
        Me.txtTOKUBAI.Size = New System.Drawing.Size(56, 22)
        Me.txtTOKUBAI.TabIndex = 1
        Me.txtTOKUBAI.Tag = "2"
        Me.txtTOKUBAI.Text = "123"
        Me.txtTOKUBAI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'lbl特売CD
        Me.lbl特売CD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl特売CD.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl特売CD.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl特売CD.Location = New System.Drawing.Point(16, 40)
        Me.lbl特売CD.Name = "lbl特売CD"
        Me.lbl特売CD.Size = New System.Drawing.Size(96, 22)
        Me.lbl特売CD.TabIndex = 6
        Me.lbl特売CD.Text = "予約番号*:"
        Me.lbl特売CD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'cboTenpo
        Me.cboTenpo.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboTenpo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTenpo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboTenpo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboTenpo.FormattingEnabled = True
        Me.cboTenpo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboTenpo.Items.AddRange(New Object() {" 01 仕入", " 02 返品", " 03 値引", " 04 現金仕入", " 05 現金返品"})
        Me.cboTenpo.Location = New System.Drawing.Point(168, 10)
        Me.cboTenpo.MaxDropDownItems = 10
        Me.cboTenpo.Name = "cboTenpo"
        Me.cboTenpo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTenpo.Size = New System.Drawing.Size(20, 21)
        Me.cboTenpo.TabIndex = 7
        Me.cboTenpo.TabStop = False
        Me.cboTenpo.Tag = "1"
        'txtTenpo
        Me.txtTenpo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTenpo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTenpo.Location = New System.Drawing.Point(112, 10)
        Me.txtTenpo.MaxLength = 5
        Me.txtTenpo.Name = "txtTenpo"
        Me.txtTenpo.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.全て
        Me.txtTenpo.NnsDecimal = 0
        Me.txtTenpo.NnsDefault = "0"
        Me.txtTenpo.NnsErrValue = False
        Me.txtTenpo.NnsExitCheck = True
        Me.txtTenpo.NnsFormat = ""
        Me.txtTenpo.NnsMaxByte = 32767
        Me.txtTenpo.NnsMaxValue = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.txtTenpo.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTenpo.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値
        Me.txtTenpo.NnsMsg = "入力の値が正しくありません"
        Me.txtTenpo.NnsNextFocus = True
        Me.txtTenpo.NnsOnlyChar = ""
        Me.txtTenpo.NnsSelAll = True
        Me.txtTenpo.Nnsﾏｲﾅｽ = False
        Me.txtTenpo.Size = New System.Drawing.Size(56, 22)
        Me.txtTenpo.TabIndex = 0
        Me.txtTenpo.Tag = "1"
        Me.txtTenpo.Text = "12345"
        Me.txtTenpo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'lblTenpoNM
        Me.lblTenpoNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTenpoNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoNM.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoNM.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpoNM.Location = New System.Drawing.Point(188, 10)
        Me.lblTenpoNM.Name = "lblTenpoNM"
        Me.lblTenpoNM.Size = New System.Drawing.Size(184, 21)
        Me.lblTenpoNM.TabIndex = 9
        Me.lblTenpoNM.Text = "12345678901234567890"
        Me.lblTenpoNM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'lblTenpoCD
        Me.lblTenpoCD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoCD.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoCD.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpoCD.Location = New System.Drawing.Point(16, 10)
        Me.lblTenpoCD.Name = "lblTenpoCD"
        Me.lblTenpoCD.Size = New System.Drawing.Size(96, 22)
        Me.lblTenpoCD.TabIndex = 5
        Me.lblTenpoCD.Text = "店舗ｺｰﾄﾞ*:"
        Me.lblTenpoCD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txtSDate
        Me.txtSDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSDate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSDate.Location = New System.Drawing.Point(824, 40)
        Me.txtSDate.MaxLength = 10
        Me.txtSDate.Name = "txtSDate"
        Me.txtSDate.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.全て
        Me.txtSDate.NnsDecimal = 0
        Me.txtSDate.NnsDefault = ""
        Me.txtSDate.NnsErrValue = False
        Me.txtSDate.NnsExitCheck = True
        Me.txtSDate.NnsFormat = "0000/00/00"
        Me.txtSDate.NnsMaxByte = 32767
        Me.txtSDate.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtSDate.NnsMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSDate.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.日付
        Me.txtSDate.NnsMsg = ""
        Me.txtSDate.NnsNextFocus = False
        Me.txtSDate.NnsOnlyChar = ""
        Me.txtSDate.NnsSelAll = True
        Me.txtSDate.Nnsﾏｲﾅｽ = False
        Me.txtSDate.Size = New System.Drawing.Size(100, 22)
        Me.txtSDate.TabIndex = 4
        Me.txtSDate.Tag = "4"
        Me.txtSDate.Text = "9999/99/99"
        Me.txtSDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'lblSDate
        Me.lblSDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSDate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSDate.Location = New System.Drawing.Point(732, 40)
        Me.lblSDate.Name = "lblSDate"
        Me.lblSDate.Size = New System.Drawing.Size(92, 22)
        Me.lblSDate.TabIndex = F検索
        Me.lblSDate.Text = "適用日付:"
        Me.lblSDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'txtTOKUBAI_NM
        Me.txtTOKUBAI_NM.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTOKUBAI_NM.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTOKUBAI_NM.Location = New System.Drawing.Point(188, 40)
        Me.txtTOKUBAI_NM.MaxLength = 50
        Me.txtTOKUBAI_NM.Name = "txtTOKUBAI_NM"
        Me.txtTOKUBAI_NM.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.全て
        Me.txtTOKUBAI_NM.NnsDecimal = 0
        Me.txtTOKUBAI_NM.NnsDefault = "0"
        Me.txtTOKUBAI_NM.NnsErrValue = False
        Me.txtTOKUBAI_NM.NnsExitCheck = True
        Me.txtTOKUBAI_NM.NnsFormat = ""
        Me.txtTOKUBAI_NM.NnsMaxByte = 32767
        Me.txtTOKUBAI_NM.NnsMaxValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTOKUBAI_NM.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTOKUBAI_NM.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.全て
        Me.txtTOKUBAI_NM.NnsMsg = ""
        Me.txtTOKUBAI_NM.NnsNextFocus = True
        Me.txtTOKUBAI_NM.NnsOnlyChar = ""
        Me.txtTOKUBAI_NM.NnsSelAll = True
        Me.txtTOKUBAI_NM.Nnsﾏｲﾅｽ = False
        Me.txtTOKUBAI_NM.Size = New System.Drawing.Size(428, 22)
        Me.txtTOKUBAI_NM.TabIndex = 2
        Me.txtTOKUBAI_NM.Tag = "3"
        Me.txtTOKUBAI_NM.Text = "12345678901234567890123456789012345678901234567890"
        'mrsMEISAI
        Me.mrsMEISAI.AccessibleDescription = "r"
        Me.mrsMEISAI.Data = CType(resources.GetObject("mrsMEISAI.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrsMEISAI.Location = New System.Drawing.Point(4, 192)
        Me.mrsMEISAI.MaxMRows = 0
        Me.mrsMEISAI.Name = "mrsMEISAI"
        Me.mrsMEISAI.RowFooters.MaxMFooters = 0
        Me.mrsMEISAI.RowHeaders.MaxMHeaders = 0
        Me.mrsMEISAI.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.mrsMEISAI.Size = New System.Drawing.Size(1004, 420)
        Me.mrsMEISAI.TabIndex = 28
        Me.mrsMEISAI.Text = "MultiRowSheet1"
        Me.mrsMEISAI.VResizeTipFormat = "r"
        'CntFP
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 4
        Me.CntFP.TabStop = False
        'lblTaxName
        Me.lblTaxName.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTaxName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTaxName.Location = New System.Drawing.Point(796, 174)
        Me.lblTaxName.Name = "lblTaxName"
        Me.lblTaxName.Size = New System.Drawing.Size(191, 15)
        Me.lblTaxName.TabIndex = 29
        Me.lblTaxName.Text = "価格は税込額"
        Me.lblTaxName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lbl売価は税抜額
        Me.lbl売価は税抜額.AutoSize = True
        Me.lbl売価は税抜額.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl売価は税抜額.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl売価は税抜額.Location = New System.Drawing.Point(684, 174)
        Me.lbl売価は税抜額.Name = "lbl売価は税抜額"
        Me.lbl売価は税抜額.Size = New System.Drawing.Size(46, F担当)
        Me.lbl売価は税抜額.TabIndex = 33
        Me.lbl売価は税抜額.Text = "税抜額"
        Me.lbl売価は税抜額.Visible = False
        'lbl原価は税抜額
        Me.lbl原価は税抜額.AutoSize = True
        Me.lbl原価は税抜額.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl原価は税抜額.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl原価は税抜額.Location = New System.Drawing.Point(558, 174)
        Me.lbl原価は税抜額.Name = "lbl原価は税抜額"
        Me.lbl原価は税抜額.Size = New System.Drawing.Size(46, F担当)
        Me.lbl原価は税抜額.TabIndex = 34
        Me.lbl原価は税抜額.Text = "税抜額"
        Me.lbl原価は税抜額.Visible = False
        'btnTaisyo
        Me.btnTaisyo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnTaisyo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTaisyo.ForeColor = System.Drawing.Color.Black
        Me.btnTaisyo.Location = New System.Drawing.Point(773, 168)
        Me.btnTaisyo.Name = "btnTaisyo"
        Me.btnTaisyo.Size = New System.Drawing.Size(111, 24)
        Me.btnTaisyo.TabIndex = 35
        Me.btnTaisyo.Text = "全対象"
        Me.btnTaisyo.UseVisualStyleBackColor = False
        'btnTaisyoGai
        Me.btnTaisyoGai.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnTaisyoGai.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTaisyoGai.Location = New System.Drawing.Point(890, 168)
        Me.btnTaisyoGai.Name = "btnTaisyoGai"
        Me.btnTaisyoGai.Size = New System.Drawing.Size(111, 24)
        Me.btnTaisyoGai.TabIndex = 36
        Me.btnTaisyoGai.Text = "全対象外"
        Me.btnTaisyoGai.UseVisualStyleBackColor = False
        'frmMT0573
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnTaisyoGai)
        Me.Controls.Add(Me.btnTaisyo)
        Me.Controls.Add(Me.lbl原価は税抜額)
        Me.Controls.Add(Me.lbl売価は税抜額)
        Me.Controls.Add(Me.lblTaxName)
        Me.Controls.Add(Me.mrsMEISAI)
        Me.Controls.Add(Me.pnlKey)
        Me.Controls.Add(Me.lbl処理区分)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.CntFP)
        Me.KeyPreview = True
        Me.Name = "frmMT0573"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "MT0573 予約売変入力処理"
        Me.pnlKey.ResumeLayout(False)
        Me.pnlKey.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.mrsMEISAI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
