''' <summary>
''' Shows a month calendar for picking a date and reports the outcome through public fields that
''' stay readable after the form closes. Each closing path sets mblnOutFlag: Escape, F3 and the
''' cancel button set it to False, while Enter and a mouse date selection set it to True and copy
''' the calendar's SelectionEnd into mdtmOutDate. The form's KeyDown handler does keyboard
''' navigation by moving SelectionEnd itself. The constructor resizes and repositions the form based
''' on the operating system name and the screen size.
''' </summary>
Public Class mFrmMCalender
    '月次区分
    Public mstrInType As String
    '終了区分
    Public mblnOutFlag As Boolean
    '月次データ
    Public mdtmOutDate As Date

    ''' <summary>
    ''' フォームクロースイベント
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントパラメータを格納しているオブジェクト</param>
    Private Sub mFrmMCalender_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' フォームロードイベント
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントパラメータを格納しているオブジェクト</param>
    Private Sub mFrmMCalender_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub mFrmMCalender_KeyDown(ByVal sender As System.Object, _
                                ByVal e As System.Windows.Forms.KeyEventArgs) _
                                Handles MyBase.KeyDown

        ' This is the lower limit for backward moves: Up, Left and PgUp clamp SelectionEnd to 1
        ' January 1900 rather than going earlier, while forward moves have no clamp here.
        Dim dtmMinDate As Date = CDate("1900/01/01")

        Select Case e.KeyCode
            'ｷｬﾝｾﾙ(ESC)
            Case System.Windows.Forms.Keys.Escape
                mblnOutFlag = False
                Me.Close()
                'ｷｬﾝｾﾙ(F3)
            Case System.Windows.Forms.Keys.F3
                mblnOutFlag = False
                Me.Close()
                '上カーソル
            Case System.Windows.Forms.Keys.Up
                ' For example, from 1900/01/05 a step back of seven days would give 1899/12/29, so
                ' the date is pinned at 1900/01/01 instead.
                If mclMCalender1.SelectionEnd.AddDays(-7) < dtmMinDate Then
                    mclMCalender1.SelectionEnd = dtmMinDate
                Else
                    mclMCalender1.SelectionEnd = mclMCalender1.SelectionEnd.AddDays(-7)
                End If
                '下カーソル
            Case System.Windows.Forms.Keys.Down
                mclMCalender1.SelectionEnd = mclMCalender1.SelectionEnd.AddDays(+7)
                'PgUp
            Case System.Windows.Forms.Keys.Prior
                If mclMCalender1.SelectionEnd.AddMonths(-1) < dtmMinDate Then
                    mclMCalender1.SelectionEnd = dtmMinDate
                Else
                    mclMCalender1.SelectionEnd = mclMCalender1.SelectionEnd.AddMonths(-1)
                End If
                'PgDn
            Case System.Windows.Forms.Keys.Next
                mclMCalender1.SelectionEnd = mclMCalender1.SelectionEnd.AddMonths(+1)
                '右カーソル
            Case System.Windows.Forms.Keys.Right
                mclMCalender1.SelectionEnd = mclMCalender1.SelectionEnd.AddDays(+1)
                '左カーソル
            Case System.Windows.Forms.Keys.Left
                If mclMCalender1.SelectionEnd.AddDays(-1) < dtmMinDate Then
                    mclMCalender1.SelectionEnd = dtmMinDate
                Else
                    mclMCalender1.SelectionEnd = mclMCalender1.SelectionEnd.AddDays(-1)
                End If
                'Enter
            Case System.Windows.Forms.Keys.Return
                mblnOutFlag = True
                ' SelectionEnd is the date reported to the caller, the same as in the mouse
                ' selection handler.
                mdtmOutDate = mclMCalender1.SelectionEnd
                Me.Close()
            Case Else
        End Select

        ' Every key is marked handled, including those that fall to Case Else, so arrow and page
        ' keys move the date only through the steps above.
        e.Handled = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mblnOutFlag = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' A mouse selection commits the date the same way as Enter.
    ''' </summary>
    Private Sub mclMCalender_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles mclMCalender1.DateSelected
        mblnOutFlag = True
        mdtmOutDate = mclMCalender1.SelectionEnd
        Me.Close()
    End Sub

    Private Sub mFrmMCalender_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The calendar receives focus as soon as the form is visible, so keys act on it at once.
        mclMCalender1.Focus()
    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        If 0 < My.Computer.Info.OSFullName.IndexOf("Vista") Or (0 < My.Computer.Info.OSFullName.IndexOf("7")) Then
            '幅拡張
            Me.Width = 226
            ' The form moves left by 28 pixels (84 in the other branch) as it widens, and the
            ' cancel button is placed for the new width; each test needs the text found after the
            ' first character of the name.
            Me.Left = Me.Left - 28
            btnCancel.Left = 23
        ElseIf 0 < My.Computer.Info.OSFullName.IndexOf("2008") Then
            Me.Width = 282
            Me.Left = Me.Left - 84
            btnCancel.Left = 52
        End If

        '上下センタリング
        Dim intHeight As Integer
        intHeight = My.Computer.Screen.Bounds.Height
        ' On screens taller than 768 pixels, Top is set to half the extra height and Left shifts
        ' by half the width beyond 1024; for example, 1920x1080 gives Top 156 and adds 448 to
        ' Left.
        If 768 < intHeight Then
            Me.Top = (intHeight - 768) \ 2
            Me.Left = Me.Left + (My.Computer.Screen.Bounds.Width - 1024) \ 2
        End If

    End Sub
End Class
