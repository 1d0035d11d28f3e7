' Shared helpers for the forms: converting amounts between tax-exclusive and tax-inclusive,
' choosing a printer, showing a calendar dialog, cleaning and converting input strings, checking
' product codes, sizing text by Shift_JIS byte width, and completing partial date input. Both tax
' functions follow the same path: an optional department lookup gives a tax number, the tax master
' gives a rate that depends on the slip date, and the shared gobj共通TAX object does the arithmetic.
' Each call overwrites fields on the global objects gobjBumon, gobjTaxmf and gobj共通TAX and resets
' gblnErrTax, so that flag only describes the most recent call.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports MH0529

Module modMyTool

    ''' <summary>
    ''' 税込額計算
    ''' </summary>
    ''' <param name="dec税抜額"></param>
    ''' <param name="int端数処理"></param>
    ''' <param name="intBumon"></param>
    ''' <param name="intDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGet税込額(ByVal dec税抜額 As Decimal, ByVal int端数処理 As Integer, ByVal intBumon As Integer, Optional ByVal intDate As Integer = 0) As Decimal

        ' Tax number 1 is used when intBumon is zero or negative; the department's own tax number
        ' replaces it only when the lookup succeeds.
        Dim intTAXNO As Integer = 1
        Dim blnFLG As Boolean = True

        Dim dec税率 As Decimal
        dec税率 = 0

        Dim int伝票日付 As Integer = intDate

        ' Cleared on every call so the caller can test it after this call returns.
        gblnErrTax = False

        If intBumon > 0 Then '部門コードがある場合

            ' The key goes into element 0 before the lookup, and the tax number is read back from
            ' that same element.
            ReDim gobjBumon.mudtBUMON(0)
            gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
            gobjBumon.mudtBUMON(0).mintCD = intBumon

            blnFLG = gobjBumon.fnc部門_get()

            If blnFLG Then
                intTAXNO = gobjBumon.mudtBUMON(0).mintTAXNO
            End If
        End If

        If blnFLG Then

            '初期化処理
            ReDim gobjTaxmf.mudtTAXMF(0)

            With gobjTaxmf

                .mintKAISYA = gintIni会社
                .mintCD = intTAXNO

                ' A failed check leaves dec税率 at 0 and skips the date logic.
                blnFLG = .fncTAXMF_Check

                If blnFLG Then

                    ' A slip date of 0 means no date was given, so the database system date is
                    ' used instead.
                    If int伝票日付 = 0 Then
                        gobjCommDB.pfcGetSysdate()
                        int伝票日付 = gobjCommDB.mintSYSDATE()
                    End If

                    ' The rate is chosen by the switch date: 0 or a date later than the slip date
                    ' selects RITU1, otherwise RITU2. For example, with ZDATE 20191001, slip date
                    ' 20190930 gives RITU1 and 20191001 gives RITU2.
                    If gobjTaxmf.mudtTAXMF(0).mintZDATE = 0 Or gobjTaxmf.mudtTAXMF(0).mintZDATE > int伝票日付 Then
                        dec税率 = .mdecRITU1()
                    Else
                        dec税率 = .mdecRITU2()
                    End If

                End If

            End With

        End If

        ' A failure only warns the user; the calculation still runs at rate 0, so callers must
        ' check gblnErrTax to tell a real result from a fallback.
        If blnFLG = False Then
            gblnErrTax = True
            Dim strMSG As String = "税率の取得失敗。 税率 = 0"
            System.Windows.Forms.MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' The exclusive amount goes in as TAXOutData, subTAXIN applies the rate with the given
        ' rounding mode and 0 digits, and the inclusive amount is read back from TAXInData.
        With gobj共通TAX
            .mdecTAXOutData = dec税抜額
            .mintInType = int端数処理
            .mintInKeta = 0
            .mintTAX = dec税率
            .subTAXIN()
        End With

        Return gobj共通TAX.mdecTAXInData

    End Function

    ''' <summary>
    ''' 税抜額計算
    ''' </summary>
    ''' <param name="dec税込額"></param>
    ''' <param name="int端数処理"></param>
    ''' <param name="intBumon"></param>
    ''' <param name="intDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGet税抜額(ByVal dec税込額 As Decimal, ByVal int端数処理 As Integer, ByVal intBumon As Integer, Optional ByVal intDate As Integer = 0) As Decimal

        ' Same lookup and rate selection as fncGet税込額; only the direction of the final calculation
        ' differs.
        Dim intTAXNO As Integer = 1
        Dim blnFLG As Boolean = True

        Dim dec税率 As Decimal
        dec税率 = 0

        Dim int伝票日付 As Integer = intDate

        gblnErrTax = False

        If intBumon > 0 Then '部門コードがある場合

            ReDim gobjBumon.mudtBUMON(0)
            gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
            gobjBumon.mudtBUMON(0).mintCD = intBumon

            blnFLG = gobjBumon.fnc部門_get()

            If blnFLG Then
                intTAXNO = gobjBumon.mudtBUMON(0).mintTAXNO
            End If
        End If

        If blnFLG Then

            '初期化処理
            ReDim gobjTaxmf.mudtTAXMF(0)

            With gobjTaxmf

                .mintKAISYA = gintIni会社
                .mintCD = intTAXNO

                blnFLG = .fncTAXMF_Check
                If blnFLG Then

                    If int伝票日付 = 0 Then
                        gobjCommDB.pfcGetSysdate()
                        int伝票日付 = gobjCommDB.mintSYSDATE()
                    End If

                    If gobjTaxmf.mudtTAXMF(0).mintZDATE = 0 Or gobjTaxmf.mudtTAXMF(0).mintZDATE > int伝票日付 Then
                        dec税率 = .mdecRITU1
                    Else
                        dec税率 = .mdecRITU2
                    End If
                End If

            End With

        End If

        If blnFLG = False Then
            gblnErrTax = True
            Dim strMSG As String = "税率の取得失敗。 税率 = 0"
            System.Windows.Forms.MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' The direction is reversed: the inclusive amount goes in as TAXInData, subTAXOut runs,
        ' and the exclusive amount is read from TAXOutData.
        With gobj共通TAX
            .mdecTAXInData = dec税込額
            .mintInType = int端数処理
            .mintInKeta = 0
            .mintTAX = dec税率
            .subTAXOut()
        End With

        Return gobj共通TAX.mdecTAXOutData

    End Function


    ''' <summary>
    ''' プリンタ名チェック
    ''' </summary>
    ''' <param name="strMyPrinter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncCheckPrinter(ByVal strMyPrinter As String) As String
        Dim strDefautPrinter As String = ""
        Dim blnExist As Boolean = False

        ' One PrinterSettings object is reused; setting PrinterName on each pass lets
        ' IsDefaultPrinter test that installed printer.
        Dim oPrint As New Printing.PrinterSettings()
        For Each strPrinter As String In Printing.PrinterSettings.InstalledPrinters()
            oPrint.PrinterName = strPrinter
            If oPrint.IsDefaultPrinter() = True Then
                strDefautPrinter = strPrinter
            End If

            '初期設定読込み時に取得したプリンタ名が存在するか？
            If strPrinter = gstrIniプリンター Then
                blnExist = True
            End If

            ' A match on the requested name returns at once, so the requested printer takes
            ' priority over everything else.
            If strPrinter = strMyPrinter Then
                Return strMyPrinter '指定されたプリンタ名が存在している場合、そのまま返す
            End If
        Next

        ' Second choice is the printer from the initial settings, if installed; last is the
        ' machine default, which stays at its initial value when no installed printer reports
        ' itself as default.
        If blnExist = True Then
            Return gstrIniプリンター '初期設定読込み時のマシンの既定のプリンタが存在する場合、そのプリンタを返す
        End If

        Return strDefautPrinter   'マシンの既定のプリンタを返す

    End Function


    ''' <summary>
    ''' カレンダー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Public Sub subShowCalendar(ByVal sender As Object)

        ' A disabled control opens no dialog, and the text is changed only when the calendar sets
        ' mblnOutFlag.
        Dim ctlTextbox As System.Windows.Forms.Control = CType(sender, Control)

        If ctlTextbox.Enabled Then

            mFrmMCalender.ShowDialog()
            If mFrmMCalender.mblnOutFlag Then
                ctlTextbox.Text = Format(mFrmMCalender.mdtmOutDate, "yyyy/MM/dd")
            End If
        End If

    End Sub

    ''' <summary>
    ''' 税率区分の取得。
    ''' </summary>
    ''' <param name="intTax"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetTaxName(ByVal intTax As Integer) As String

        ' Any code other than 0, 1 or 2 returns the empty string.
        fncGetTaxName = ""

        Select Case intTax
            Case 0
                fncGetTaxName = "外税"
            Case 1
                fncGetTaxName = "内税"
            Case 2
                fncGetTaxName = "非課税"
        End Select

    End Function

    ''' <summary>
    ''' NULL格納文字列の削除、およびカンマ除去
    ''' </summary>
    ''' <param name="objValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncCheckNothing(ByVal objValue As Object) As String

        ' Nothing yields "0" rather than an empty string, so numeric conversion of the result
        ' still works.
        fncCheckNothing = ""
        If IsNothing(objValue) Then
            '初期化
            Return "0"
        Else
            '文字列の整形（カンマや"\"を取り除く）
            fncCheckNothing = Replace(objValue.ToString, ",", "")
            ' Commas and backslashes are removed, so "\1,234" becomes "1234".
            fncCheckNothing = Replace(fncCheckNothing, "\", "")
        End If

    End Function

    ''' <summary>
    ''' 文字をInteger型に変換する（空白チェック含む）
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncCheck_CInt(ByVal strValue As String) As Integer

        ' Blank or whitespace-only input gives 0 instead of a conversion error.
        If Trim(strValue) = "" Then Return 0

        ' Removing separators turns "2024/01/05" into 20240105 and "12:30" into 1230; any other
        ' non-numeric text makes CInt throw.
        Dim strWork As String = Replace(strValue, ",", "")
        strWork = Replace(strWork, "/", "")
        strWork = Replace(strWork, ":", "")

        Return CInt(strWork)

    End Function

    ''' <summary>
    ''' 文字をLong型に変換する（空白チェック含む）
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncCheck_CLng(ByVal strValue As String) As Long

        If Trim(strValue) = "" Then Return 0

        ' Same cleaning as fncCheck_CInt, but converted to Long for values beyond the Integer
        ' range.
        Dim strWork As String = Replace(strValue, ",", "")
        strWork = Replace(strWork, "/", "")
        strWork = Replace(strWork, ":", "")

        Return CLng(strWork)

    End Function

    ''' <summary>
    ''' JANチェック
    ''' </summary>
    ''' <param name="strJanValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncCheckJAN_Tool(ByVal strJanValue As String, ByVal blnChk_Cancel As Boolean) As Boolean
        Dim blnFLG As Boolean = False
        Dim strMSG As String = ""

        ' OrElse keeps CLng from running on an empty string; non-numeric text still makes CLng
        ' throw here.
        If strJanValue = "" OrElse CLng(strJanValue) = 0 Then
            strMSG = "商品コードの入力がありません"
        Else
            gobj共通JAN.mlngInJAN = CLng(strJanValue)

            If gobj共通JAN.fncＪＡＮ_Chk() Then
                blnFLG = True
            Else
                strMSG = "商品コードのチェックディジット エラー"
            End If
        End If

        ' blnChk_Cancel only suppresses the message box; the returned result is the same either
        ' way.
        If strMSG <> "" AndAlso Not blnChk_Cancel Then

            System.Windows.Forms.MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        Return blnFLG

    End Function

    ''' <summary>
    ''' PadRight
    ''' </summary>
    ''' <param name="strSorce"></param>
    ''' <param name="intWidth"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncPadRightByte(ByVal strSorce As String, ByVal intWidth As Integer) As String

        Dim strWork As String = "" & strSorce
        Dim intLen As Integer
        ' Width is counted in Shift_JIS bytes, so a full-width character counts as 2. For example,
        ' "あA" is 3 bytes, and a width of 5 adds 2 spaces.
        intLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strWork)

        ' Text already at or over intWidth bytes comes back unchanged, not shortened.
        If intWidth > intLen Then
            strWork = strSorce & Space(intWidth - intLen)
        End If

        Return strWork

    End Function

    ''' <summary>
    ''' TrimByteSize
    ''' </summary>
    ''' <param name="strSorce"></param>
    ''' <param name="intWidth"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncTrimByteSize(ByVal strSorce As String, ByVal intWidth As Integer) As String

        Dim strWork As String = strSorce
        If strSorce Is Nothing Then Return ""
        Dim intLen As Integer = strSorce.Length()
        Dim intWorkByteSize As Integer

        ' Characters are dropped from the end one at a time until the Shift_JIS byte count fits.
        ' For example, "あいう" (6 bytes) with width 5 gives "あい" (4 bytes). An empty string skips
        ' the loop and is returned as is. If even the first character is too wide, the loop stops
        ' at i = 1 and returns that character.
        For i As Integer = intLen To 1 Step -1

            strWork = strSorce.Substring(0, i)
            intWorkByteSize = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strWork)
            If intWorkByteSize <= intWidth Then
                Exit For
            End If

        Next

        Return strWork

    End Function

    ''' <summary>
    ''' 半角
    ''' </summary>
    ''' <param name="strStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncCheck_2ByteStr(ByVal strStr As String) As Boolean
        Dim strWork As String = "" & strStr
        Dim intLen As Integer
        intLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strWork)

        ' The result is True when any character takes more than one Shift_JIS byte. Half-width
        ' katakana take one byte, so they count as single-byte.
        If strWork.Length() = intLen Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 日付入力補完
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fcCheckDate(ByVal strValue As String) As String
        Dim intDate As Integer
        Dim strDate As String = strValue.Replace("/", "")
        Dim strNow As String = Microsoft.VisualBasic.Format(Now, "yyyyMMdd")

        ' Empty input (or only slashes) returns today's date.
        If strDate = "" Then Return Microsoft.VisualBasic.Format(Now, "yyyy/MM/dd")

        ' Missing leading digits are filled from today. With today as 20240315: "5" becomes
        ' 202403*100+5 = 20240305, "1225" becomes 20241225, and "240101" becomes 20*1000000+240101
        ' = 20240101. Input longer than 8 digits matches no case, so intDate stays 0.
        Select Case Len(strDate)
            Case 1 To 2
                '日付（dd）
                intDate = (CInt(strNow.Substring(0, 6)) * 100) + CInt(strDate)

            Case 3 To 4
                '日付（MMdd）
                intDate = (CInt(strNow.Substring(0, 4)) * 10000) + CInt(strDate)

            Case 5 To 6
                '日付（yyMMdd）
                intDate = (CInt(strNow.Substring(0, 2)) * 1000000) + CInt(strDate)

            Case 7
                '日付（yyyMMdd）
                intDate = (CInt(strNow.Substring(0, 1)) * 10000000) + CInt(strDate)

            Case 8
                '日付（yyyyMMdd）
                intDate = CInt(strDate)

        End Select

        ' Formatting 20240305 gives "2024/03/05"; if IsDate rejects it, as with a month of 13, the
        ' empty string is returned.
        If IsDate(Microsoft.VisualBasic.Format(intDate, "####/##/##")) Then
            Return Microsoft.VisualBasic.Format(intDate, "####/##/##")
        End If

        Return ""

    End Function

End Module
