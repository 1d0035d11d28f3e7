'************************************************************************************************
' Stand-in for the outside input control NnsTextBox (not available here): a TextBox that limits
' what can be typed by its mode, completes dates, checks the numeric range and formats on leaving,
' moves on with Enter and selects all on entry.
'************************************************************************************************
Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            全て
        End Enum

        Public Enum USE_MODE
            全て
            数値
            日付
        End Enum

        ''' <summary>False switches the leaving check off for every box (e.g. while the mouse is on F1/F3).</summary>
        Public Shared NnsExitCheckSh As Boolean = True

        Public Property NnsCharMode As CHAR_MODE
        Public Property NnsDecimal As Integer
        Public Property NnsDefault As String = ""
        Public Property NnsErrValue As Boolean
        Public Property NnsExitCheck As Boolean = True
        Public Property NnsFormat As String = ""
        Public Property NnsMaxByte As Integer = 32767
        Public Property NnsMaxValue As Decimal
        Public Property NnsMinValue As Decimal
        Public Property NnsMode As USE_MODE
        Public Property NnsMsg As String = ""
        Public Property NnsNextFocus As Boolean
        Public Property NnsOnlyChar As String = ""
        Public Property NnsSelAll As Boolean
        Public Property Nnsﾏｲﾅｽ As Boolean

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If NnsSelAll Then SelectAll()
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            Dim c As Char = e.KeyChar
            If Not Char.IsControl(c) Then
                Select Case NnsMode
                    Case USE_MODE.数値
                        If Not (Char.IsDigit(c) OrElse (c = "."c AndAlso NnsDecimal > 0) OrElse (c = "-"c AndAlso Nnsﾏｲﾅｽ)) Then e.Handled = True
                    Case USE_MODE.日付
                        If Not (Char.IsDigit(c) OrElse c = "/"c) Then e.Handled = True
                End Select
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter AndAlso NnsMode = USE_MODE.日付 Then subCompleteDate()
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter AndAlso NnsNextFocus AndAlso Not e.Handled AndAlso Focused Then
                e.SuppressKeyPress = True
                FindForm().SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnValidating(e)
            If Not (NnsExitCheck AndAlso NnsExitCheckSh) OrElse Text.Trim = "" Then Exit Sub
            Select Case NnsMode
                Case USE_MODE.数値
                    If Not IsNumeric(Text) OrElse CDec(Text) < NnsMinValue OrElse CDec(Text) > NnsMaxValue Then
                        If NnsMsg <> "" Then MessageBox.Show(NnsMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                        SelectAll()
                    ElseIf NnsFormat <> "" Then
                        Text = CDec(Text).ToString(NnsFormat)
                    End If
                Case USE_MODE.日付
                    subCompleteDate()
            End Select
        End Sub

        ''' <summary>Short dates take the missing leading digits from today: "1220" gives this year's 12/20.</summary>
        Private Sub subCompleteDate()
            Dim strDate As String = Text.Replace("/", "").Trim
            If strDate = "" OrElse strDate.Length > 8 OrElse Not IsNumeric(strDate) Then Exit Sub
            strDate = Today.ToString("yyyyMMdd").Substring(0, 8 - strDate.Length) & strDate
            Dim dtm As Date
            If Date.TryParseExact(strDate, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtm) Then Text = dtm.ToString("yyyy/MM/dd")
        End Sub
    End Class
End Namespace
