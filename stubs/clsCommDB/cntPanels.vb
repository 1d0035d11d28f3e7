'************************************************************************************************
' Stand-ins for the outside header and function-key panels cntHaedPanel / cntFkeyPanel
' (not available here).
'************************************************************************************************
Namespace cntHaedPanel

    ''' <summary>Header: 0 title, 1 company, 2 version, 3/4 store, 5/6 terminal, 7/8/9 staff.</summary>
    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME(9) As String
        Private ReadOnly mlbl(9) As Label

        Public Sub mcntHP_Init()
            Dim pos() As Point = {New Point(4, 8), New Point(560, 8), New Point(880, 8), New Point(300, 68), New Point(370, 68), _
                                  New Point(450, 68), New Point(530, 68), New Point(590, 68), New Point(660, 68), New Point(730, 68)}
            For i As Integer = 0 To 9
                mcntHP_NAME(i) = ""
                If mlbl(i) Is Nothing Then
                    mlbl(i) = New Label With {.Location = pos(i), .AutoSize = True}
                    If i = 0 Then mlbl(i).Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
                    Controls.Add(mlbl(i))
                End If
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 9
                If mlbl(i) IsNot Nothing Then mlbl(i).Text = mcntHP_NAME(i)
            Next
        End Sub
    End Class
End Namespace

Namespace cntFkeyPanel

    ''' <summary>F1-F12 on the first layer, F13-F24 (Shift) on the second, and a message line.</summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        Public Event cntFkey_Down(ByVal intFkey As Integer)
        Public Event cntFkey_Mouse(ByVal blnEnter As Boolean, ByVal intFkey As Integer)

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Private mintLayer As Integer = 1
        Private ReadOnly mlblMsg As New Label With {.Location = New Point(4, 4), .Size = New Size(1000, 24), .BorderStyle = BorderStyle.Fixed3D}
        Private ReadOnly mlblKey(11) As Label

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            If mlblKey(0) IsNot Nothing Then Exit Sub
            Controls.Add(mlblMsg)
            For i As Integer = 0 To 11
                mlblKey(i) = New Label With {.Location = New Point(4 + i * 84 + (i \ 4) * 4, 34), .Size = New Size(80, 56), _
                                             .BorderStyle = BorderStyle.Fixed3D, .TextAlign = ContentAlignment.MiddleCenter, .Tag = i + 1}
                AddHandler mlblKey(i).Click, AddressOf subKey_Click
                AddHandler mlblKey(i).MouseEnter, Sub(s, e) RaiseEvent cntFkey_Mouse(True, fncIndex(s))
                AddHandler mlblKey(i).MouseLeave, Sub(s, e) RaiseEvent cntFkey_Mouse(False, fncIndex(s))
                Controls.Add(mlblKey(i))
            Next
        End Sub

        Private Function fncIndex(ByVal sender As Object) As Integer
            Return CInt(CType(sender, Label).Tag) + If(mintLayer = 2, 12, 0)
        End Function

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Label).Tag))
        End Sub

        ''' <summary>1: first layer, 2: second layer, 5: the message line.</summary>
        Public Sub cntsubFP_Disp(ByVal intDisp As Integer)
            Select Case intDisp
                Case 1, 2
                    mintLayer = intDisp
                    For i As Integer = 0 To 11
                        If mlblKey(i) Is Nothing Then Exit Sub
                        Dim n As Integer = i + 1 + If(intDisp = 2, 12, 0)
                        mlblKey(i).Text = mcntFPstrL_NAME(n) & vbCrLf & mcntFPstrB_NAME(n)
                        mlblKey(i).BackColor = mcntFPcolBColor(n)
                        mlblKey(i).ForeColor = mcntFPcolFColor(n)
                        mlblKey(i).Enabled = mcntFPintF_FUNC(n) AndAlso mcntFPstrL_NAME(n) <> ""
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
            End Select
        End Sub

        ''' <summary>Key n (1-12, or 1-24) pressed; on the second layer 1-12 mean 13-24. Only enabled keys are raised.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intFkey As Integer)
            If mintLayer = 2 AndAlso intFkey <= 12 Then intFkey += 12
            If intFkey < 1 OrElse intFkey > 24 OrElse Not mcntFPintF_FUNC(intFkey) Then Exit Sub
            RaiseEvent cntFkey_Down(intFkey)
        End Sub
    End Class
End Namespace
