'************************************************************************************************
' Stand-in for the third-party grid GrapeCity.Win.ElTabelle.MultiRowSheet (not available here):
' a plain one-row-per-record grid drawn by itself, with one text box for editing. Only the members
' the program calls. The cell layout comes from TemplateData, read from the form's resources as
' "KEY|Caption|Width|Kind|Editable|Format;..." (Kind T text, N number, C check).
'************************************************************************************************
Imports System.ComponentModel

Namespace GrapeCity.Win.ElTabelle

    Public Enum MKeyAction
        NextColumn = 1
        EntryMode = 2
        EnterNextRow = 3
        LastMRowCell = 4
        LastColumnCell = 5
        FirstMRow = 16
        FirstCell = 18
    End Enum

    Public Enum EditType
        CurrentCellMode
        EditMode
        [ReadOnly]
    End Enum

    Public Enum CellNotifyEvents
        ValueChanged
        Click
    End Enum

    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Name As CellNotifyEvents
        Public Sub New(ByVal enmName As CellNotifyEvents)
            Name = enmName
        End Sub
    End Class

    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class

    Public Class MLeaveCellEventArgs
        Inherits CancelEventArgs
    End Class

    Public Class MCellDef
        Public Key As String
        Public Caption As String
        Public Width As Integer
        Public Kind As String
        Public Editable As Boolean
        Public Format As String
    End Class

    <TypeConverter(GetType(TemplateDataConverter))> _
    Public Class TemplateData
        Public Cells As New List(Of MCellDef)

        Public Shared Function Parse(ByVal strData As String) As TemplateData
            Dim tpl As New TemplateData
            For Each strCell As String In strData.Split(";"c)
                If strCell.Trim = "" Then Continue For
                Dim s() As String = strCell.Trim.Split("|"c)
                tpl.Cells.Add(New MCellDef With {.Key = s(0), .Caption = s(1), .Width = CInt(s(2)), _
                                                 .Kind = s(3), .Editable = s(4) = "1", .Format = s(5)})
            Next
            Return tpl
        End Function
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then Return TemplateData.Parse(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    ''' <summary>One cell of the sheet: Value holds the data, Text its shown (or edited) form.</summary>
    Public Class MCell
        Private ReadOnly mSheet As MultiRowSheet
        Private ReadOnly mintRow As Integer
        Private ReadOnly mintCol As Integer

        Friend Sub New(ByVal sheet As MultiRowSheet, ByVal intRow As Integer, ByVal intCol As Integer)
            mSheet = sheet : mintRow = intRow : mintCol = intCol
        End Sub

        Public Property Value() As Object
            Get
                Return mSheet.GetValue(mintRow, mintCol)
            End Get
            Set(ByVal v As Object)
                mSheet.SetValue(mintRow, mintCol, v)
            End Set
        End Property

        Public Property Text() As String
            Get
                Return mSheet.GetText(mintRow, mintCol)
            End Get
            Set(ByVal v As String)
                mSheet.SetText(mintRow, mintCol, v)
            End Set
        End Property
    End Class

    Public Class MHeaderCell
        Private ReadOnly mlstCaptions As List(Of String)
        Private ReadOnly mintIndex As Integer
        Private ReadOnly mSheet As MultiRowSheet

        Friend Sub New(ByVal sheet As MultiRowSheet, ByVal lst As List(Of String), ByVal intIndex As Integer)
            mSheet = sheet : mlstCaptions = lst : mintIndex = intIndex
        End Sub

        Public Property Caption() As String
            Get
                Return mlstCaptions(mintIndex)
            End Get
            Set(ByVal v As String)
                mlstCaptions(mintIndex) = v
                mSheet.Invalidate()
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return Caption
            End Get
            Set(ByVal v As Object)
                Caption = CStr(v)
            End Set
        End Property

        Public ReadOnly Property Size() As Size
            Get
                Return New Size(mSheet.ColumnWidth(mintIndex), MultiRowSheet.ROW_HEIGHT)
            End Get
        End Property
    End Class

    Public Class MColumnHeaders
        Private ReadOnly mSheet As MultiRowSheet
        Friend Sub New(ByVal sheet As MultiRowSheet)
            mSheet = sheet
        End Sub
        ''' <summary>
        ''' Only the column index picks a caption here, so every header row of a column gives back
        ''' the same caption, while the real MultiRowSheet can lay out several header rows per
        ''' record.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal intCol As Integer, ByVal intRow As Integer) As MHeaderCell
            Get
                Return New MHeaderCell(mSheet, mSheet.mlstColCaptions, intCol)
            End Get
        End Property
    End Class

    Public Class MRowHeaders
        Private ReadOnly mSheet As MultiRowSheet
        Public MaxMHeaders As Integer
        Friend Sub New(ByVal sheet As MultiRowSheet)
            mSheet = sheet
        End Sub
        ''' <summary>
        ''' Only the row index picks a caption, and intCol and intCol2 are ignored, so each record
        ''' has one row header in this stub.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal intRow As Integer, ByVal intCol As Integer, Optional ByVal intCol2 As Integer = 0) As MHeaderCell
            Get
                Return New MHeaderCell(mSheet, mSheet.mlstRowCaptions, intRow)
            End Get
        End Property
        ''' <summary>
        ''' Gives the fixed ROW_HEADER_WIDTH (40) for any column index passed in.
        ''' </summary>
        Public Function GetColumnWidth(ByVal intCol As Integer) As Integer
            Return MultiRowSheet.ROW_HEADER_WIDTH
        End Function
    End Class

    Public Class MRowFooters
        ''' <summary>
        ''' Stored but never read, so this stub draws no row footers, whatever the count set.
        ''' </summary>
        Public MaxMFooters As Integer
    End Class

    Public Class MShortcuts
        Friend ReadOnly mdic As New Dictionary(Of Keys, Object)
        Public Sub Add(ByVal key As Keys, ByVal objActions As Object)
            mdic(key) = objActions
        End Sub
    End Class

    Public Class MultiRowSheet
        Inherits UserControl
        Implements ISupportInitialize

        Friend Const ROW_HEIGHT As Integer = 22
        Friend Const ROW_HEADER_WIDTH As Integer = 40

        Public Event CellNotify(ByVal sender As Object, ByVal e As MCellNotifyEventArgs)
        Public Event EnterEdit(ByVal sender As Object, ByVal e As MEnterEditEventArgs)
        Public Event LeaveCell(ByVal sender As Object, ByVal e As MLeaveCellEventArgs)

        ''' <summary>
        ''' AlternateMRowColor and MRowColorPattern are read when painting; KeepHighlighted,
        ''' ExitOnArrows, AllowUserToAddMRows, VResizeTipFormat and ScrollBars below are stored and
        ''' never read, so setting them has no effect in this stub.
        ''' </summary>
        Public AlternateMRowColor As Boolean
        Public MRowColorPattern() As Color
        Public KeepHighlighted As Boolean
        Public HighlightEditText As Boolean
        Public ExitOnArrows As Boolean
        Public AllowUserToAddMRows As Boolean
        Public VResizeTipFormat As String
        Public ScrollBars As ScrollBars
        Public ReadOnly ColumnHeaders As MColumnHeaders
        Public ReadOnly RowHeaders As MRowHeaders
        Public ReadOnly RowFooters As New MRowFooters
        Public ReadOnly Shortcuts As New MShortcuts

        Friend mlstColCaptions As New List(Of String)
        Friend mlstRowCaptions As New List(Of String)
        Private mTemplate As New TemplateData
        Private ReadOnly mlstRows As New List(Of Object())
        Private mintRow As Integer = -1
        Private mintCol As Integer = -1
        Private mintTop As Integer
        Private menmEditType As EditType = EditType.CurrentCellMode
        Private mblnEditing As Boolean
        Private WithEvents mtxtEdit As New TextBox
        Private WithEvents mvsb As New VScrollBar

        Public Sub New()
            ColumnHeaders = New MColumnHeaders(Me)
            RowHeaders = New MRowHeaders(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Selectable, True)
            BackColor = Color.White
            mtxtEdit.BorderStyle = BorderStyle.None
            mtxtEdit.Visible = False
            mvsb.Dock = DockStyle.Right
            Controls.Add(mtxtEdit)
            Controls.Add(mvsb)
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit have empty bodies: property changes made between them take effect
        ''' at once instead of being held until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property Data() As TemplateData
            Get
                Return mTemplate
            End Get
            Set(ByVal v As TemplateData)
                mTemplate = v
                mlstColCaptions = New List(Of String)
                For Each c As MCellDef In v.Cells
                    mlstColCaptions.Add(c.Caption)
                Next
                Invalidate()
            End Set
        End Property

        Public Property MaxMRows() As Integer
            Get
                Return mlstRows.Count
            End Get
            Set(ByVal v As Integer)
                While mlstRows.Count < v
                    mlstRows.Add(New Object(mTemplate.Cells.Count - 1) {})
                    mlstRowCaptions.Add((mlstRows.Count).ToString)
                End While
                If mlstRows.Count > v Then
                    mlstRows.RemoveRange(v, mlstRows.Count - v)
                    mlstRowCaptions.RemoveRange(v, mlstRowCaptions.Count - v)
                    If mintRow >= v Then
                        subEndEdit(False)
                        mintRow = v - 1
                        If v = 0 Then mintCol = -1
                    End If
                End If
                subLayout()
            End Set
        End Property

        Public Property EditType() As EditType
            Get
                Return menmEditType
            End Get
            Set(ByVal v As EditType)
                menmEditType = v
                If v = ElTabelle.EditType.ReadOnly Then subEndEdit(True)
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal intRow As Integer, ByVal strKey As String) As MCell
            Get
                Return New MCell(Me, intRow, fncCol(strKey))
            End Get
        End Property

        Public ReadOnly Property ActiveCell() As MCell
            Get
                Return New MCell(Me, mintRow, mintCol)
            End Get
        End Property

        Public Property ActiveCellKey() As String
            Get
                If mintCol < 0 Then Return ""
                Return mTemplate.Cells(mintCol).Key
            End Get
            Set(ByVal v As String)
                fncMoveTo(Math.Max(mintRow, 0), fncCol(v))
            End Set
        End Property

        Public Property ActiveMRowIndex() As Integer
            Get
                Return mintRow
            End Get
            Set(ByVal v As Integer)
                fncMoveTo(v, If(mintCol < 0, fncNextEditable(-1), mintCol))
            End Set
        End Property

        Public Sub Clear()
            subEndEdit(False)
            For Each row As Object() In mlstRows
                Array.Clear(row, 0, row.Length)
            Next
            Invalidate()
        End Sub

        Public Sub KeyAction(ByVal enmAction As MKeyAction)
            If mlstRows.Count = 0 Then Exit Sub
            Select Case enmAction
                Case MKeyAction.NextColumn
                    Dim intNext As Integer = fncNextEditable(mintCol)
                    If intNext >= 0 Then
                        fncMoveTo(mintRow, intNext)
                    ElseIf mintRow < mlstRows.Count - 1 Then
                        fncMoveTo(mintRow + 1, fncNextEditable(-1))
                    End If
                Case MKeyAction.EntryMode
                    subBeginEdit(Nothing)
                Case MKeyAction.EnterNextRow
                    If mintRow < mlstRows.Count - 1 Then fncMoveTo(mintRow + 1, mintCol)
                Case MKeyAction.LastMRowCell, MKeyAction.LastColumnCell
                    fncMoveTo(mlstRows.Count - 1, Math.Max(mintCol, 0))
                Case MKeyAction.FirstMRow
                    fncMoveTo(0, Math.Max(mintCol, 0))
                Case MKeyAction.FirstCell
                    fncMoveTo(Math.Max(mintRow, 0), fncNextEditable(-1))
            End Select
        End Sub

#Region "cells"
        Friend Function ColumnWidth(ByVal intCol As Integer) As Integer
            Return mTemplate.Cells(intCol).Width
        End Function

        Private Function fncCol(ByVal strKey As String) As Integer
            Return mTemplate.Cells.FindIndex(Function(c) c.Key = strKey)
        End Function

        Private Function fncNextEditable(ByVal intCol As Integer) As Integer
            For i As Integer = intCol + 1 To mTemplate.Cells.Count - 1
                If mTemplate.Cells(i).Editable Then Return i
            Next
            Return -1
        End Function

        Friend Function GetValue(ByVal intRow As Integer, ByVal intCol As Integer) As Object
            Return mlstRows(intRow)(intCol)
        End Function

        Friend Sub SetValue(ByVal intRow As Integer, ByVal intCol As Integer, ByVal v As Object)
            If mTemplate.Cells(intCol).Kind = "C" Then v = CBool(v)
            mlstRows(intRow)(intCol) = v
            If mblnEditing AndAlso intRow = mintRow AndAlso intCol = mintCol Then mtxtEdit.Text = fncFormat(intCol, v)
            Invalidate()
        End Sub

        Friend Function GetText(ByVal intRow As Integer, ByVal intCol As Integer) As String
            Dim strText As String
            If mblnEditing AndAlso intRow = mintRow AndAlso intCol = mintCol Then
                strText = mtxtEdit.Text
            Else
                strText = fncFormat(intCol, mlstRows(intRow)(intCol))
            End If
            If mTemplate.Cells(intCol).Kind = "N" AndAlso strText.Trim = "" Then Return "0"
            Return strText
        End Function

        Friend Sub SetText(ByVal intRow As Integer, ByVal intCol As Integer, ByVal v As String)
            If mblnEditing AndAlso intRow = mintRow AndAlso intCol = mintCol Then mtxtEdit.Text = v
            mlstRows(intRow)(intCol) = fncParse(intCol, v)
            Invalidate()
        End Sub

        Private Function fncFormat(ByVal intCol As Integer, ByVal v As Object) As String
            If v Is Nothing OrElse TypeOf v Is Boolean Then Return ""
            If mTemplate.Cells(intCol).Kind = "N" AndAlso IsNumeric(v) Then Return CDec(v).ToString(mTemplate.Cells(intCol).Format)
            Return v.ToString
        End Function

        Private Function fncParse(ByVal intCol As Integer, ByVal v As String) As Object
            If mTemplate.Cells(intCol).Kind <> "N" Then Return v
            If v.Trim = "" Then Return Nothing
            If IsNumeric(v) Then Return CDec(v)
            Return v
        End Function
#End Region

#Region "moving and editing"
        ''' <summary>Leaves the current cell (LeaveCell may cancel) and makes (row, col) current.</summary>
        Private Function fncMoveTo(ByVal intRow As Integer, ByVal intCol As Integer) As Boolean
            If intRow < 0 OrElse intRow >= mlstRows.Count OrElse intCol < 0 Then Return False
            If intRow = mintRow AndAlso intCol = mintCol Then
                If ContainsFocus Then subBeginEdit(Nothing)
                Return True
            End If
            If mintRow >= 0 AndAlso mintCol >= 0 Then
                subCommitEdit()
                Dim e As New MLeaveCellEventArgs
                RaiseEvent LeaveCell(Me, e)
                If e.Cancel Then
                    If mblnEditing Then mtxtEdit.Focus()
                    Return False
                End If
                subEndEdit(False)
            End If
            mintRow = Math.Min(intRow, mlstRows.Count - 1)
            mintCol = intCol
            subEnsureVisible()
            Invalidate()
            If ContainsFocus Then subBeginEdit(Nothing)
            Return True
        End Function

        Private Sub subBeginEdit(ByVal strFirst As String)
            If mintRow < 0 OrElse mintCol < 0 OrElse Not mTemplate.Cells(mintCol).Editable Then Exit Sub
            If menmEditType = ElTabelle.EditType.ReadOnly Then Exit Sub
            If Not mblnEditing Then
                mblnEditing = True
                mtxtEdit.Text = fncFormat(mintCol, mlstRows(mintRow)(mintCol))
                mtxtEdit.TextAlign = If(mTemplate.Cells(mintCol).Kind = "N", HorizontalAlignment.Right, HorizontalAlignment.Left)
                subPlaceEditor()
                mtxtEdit.Visible = True
                RaiseEvent EnterEdit(Me, New MEnterEditEventArgs)
                If Not mblnEditing Then Exit Sub
            End If
            mtxtEdit.Focus()
            If strFirst IsNot Nothing Then
                mtxtEdit.Text = strFirst
                mtxtEdit.SelectionStart = mtxtEdit.TextLength
            ElseIf HighlightEditText Then
                mtxtEdit.SelectAll()
            End If
        End Sub

        ''' <summary>Puts the text being edited into the current cell's value.</summary>
        Private Sub subCommitEdit()
            If mblnEditing AndAlso mintRow >= 0 AndAlso mintRow < mlstRows.Count Then mlstRows(mintRow)(mintCol) = fncParse(mintCol, mtxtEdit.Text)
        End Sub

        Private Sub subEndEdit(ByVal blnCommit As Boolean)
            If Not mblnEditing Then Exit Sub
            If blnCommit Then subCommitEdit()
            mblnEditing = False
            Dim blnFocus As Boolean = mtxtEdit.Focused
            mtxtEdit.Visible = False
            If blnFocus Then Focus()
            Invalidate()
        End Sub

        Private Function fncCellRect(ByVal intRow As Integer, ByVal intCol As Integer) As Rectangle
            Dim x As Integer = ROW_HEADER_WIDTH
            For i As Integer = 0 To intCol - 1
                x += mTemplate.Cells(i).Width
            Next
            Return New Rectangle(x, ROW_HEIGHT * (intRow - mintTop + 1), mTemplate.Cells(intCol).Width, ROW_HEIGHT)
        End Function

        Private Sub subPlaceEditor()
            Dim r As Rectangle = fncCellRect(mintRow, mintCol)
            mtxtEdit.Font = Font
            mtxtEdit.SetBounds(r.X + 2, r.Y + 4, r.Width - 4, r.Height - 6)
        End Sub

        Private Function fncVisibleRows() As Integer
            Return Math.Max(1, Height \ ROW_HEIGHT - 1)
        End Function

        Private Sub subEnsureVisible()
            If mintRow < mintTop Then mintTop = mintRow
            If mintRow >= mintTop + fncVisibleRows() Then mintTop = mintRow - fncVisibleRows() + 1
            subLayout()
        End Sub

        Private Sub subLayout()
            mintTop = Math.Max(0, Math.Min(mintTop, mlstRows.Count - fncVisibleRows()))
            mvsb.Maximum = Math.Max(0, mlstRows.Count - 1)
            mvsb.LargeChange = fncVisibleRows()
            mvsb.Value = Math.Min(mintTop, mvsb.Maximum)
            If mblnEditing Then
                subPlaceEditor()
                mtxtEdit.Visible = mintRow >= mintTop AndAlso mintRow < mintTop + fncVisibleRows()
            End If
            Invalidate()
        End Sub

        Private Sub mvsb_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles mvsb.Scroll
            mintTop = e.NewValue
            subLayout()
        End Sub

        Private Function fncHitTest(ByVal pt As Point, ByRef intRow As Integer, ByRef intCol As Integer) As Boolean
            intRow = pt.Y \ ROW_HEIGHT - 1 + mintTop
            If pt.Y < ROW_HEIGHT OrElse intRow >= mlstRows.Count Then Return False
            Dim x As Integer = ROW_HEADER_WIDTH
            For intCol = 0 To mTemplate.Cells.Count - 1
                If pt.X >= x AndAlso pt.X < x + mTemplate.Cells(intCol).Width Then Return True
                x += mTemplate.Cells(intCol).Width
            Next
            Return False
        End Function
#End Region

#Region "input"
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If mlstRows.Count = 0 Then Exit Sub
            If mintRow < 0 OrElse mintCol < 0 Then
                mintRow = Math.Max(mintRow, 0)
                mintCol = fncNextEditable(-1)
            End If
            If menmEditType = ElTabelle.EditType.EditMode Then subBeginEdit(Nothing)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim intRow, intCol As Integer
            If Not ContainsFocus Then Focus()
            If fncHitTest(e.Location, intRow, intCol) AndAlso fncMoveTo(intRow, intCol) Then
                If mTemplate.Cells(intCol).Kind = "C" Then RaiseEvent CellNotify(Me, New MCellNotifyEventArgs(CellNotifyEvents.Click))
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            mintTop -= Math.Sign(e.Delta) * 3
            subLayout()
        End Sub

        Private Sub mtxtEdit_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mtxtEdit.MouseDown
            MyBase.OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, e.X + mtxtEdit.Left, e.Y + mtxtEdit.Top, e.Delta))
        End Sub

        Private Sub mtxtEdit_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mtxtEdit.DoubleClick
            OnDoubleClick(e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return True
        End Function

        Private Sub mtxtEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mtxtEdit.KeyDown
            OnKeyDown(e)
            If e.Handled Then e.SuppressKeyPress = True
        End Sub

        Private Sub mtxtEdit_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles mtxtEdit.PreviewKeyDown
            If e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then e.IsInputKey = True
        End Sub

        Private Sub mtxtEdit_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles mtxtEdit.KeyPress
            If mTemplate.Cells(mintCol).Kind = "N" AndAlso Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = "."c OrElse e.KeyChar = "-"c) Then e.Handled = True
        End Sub

        Private Sub mtxtEdit_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles mtxtEdit.Leave
            subCommitEdit()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse mlstRows.Count = 0 Then Exit Sub
            If Shortcuts.mdic.ContainsKey(e.KeyData) Then
                For Each objAction As Object In CType(Shortcuts.mdic(e.KeyData), IEnumerable)
                    If CInt(objAction) >= 0 Then KeyAction(CType(objAction, MKeyAction))
                Next
                e.Handled = True
                Exit Sub
            End If
            e.Handled = True
            Select Case e.KeyCode
                Case Keys.Tab, Keys.Enter
                    KeyAction(MKeyAction.NextColumn)
                Case Keys.Up
                    fncMoveTo(mintRow - 1, mintCol)
                Case Keys.Down
                    fncMoveTo(mintRow + 1, mintCol)
                Case Keys.Escape
                    If mblnEditing Then mtxtEdit.Text = fncFormat(mintCol, mlstRows(mintRow)(mintCol))
                Case Else
                    e.Handled = False
            End Select
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not mblnEditing AndAlso Not Char.IsControl(e.KeyChar) Then subBeginEdit(e.KeyChar.ToString)
        End Sub
#End Region

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            subLayout()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim sfC As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Dim sfL As New StringFormat With {.LineAlignment = StringAlignment.Center}
            Dim sfR As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
            Using brFore As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText)), brBack As New SolidBrush(Color.White)
                For intCol As Integer = 0 To mTemplate.Cells.Count - 1
                    Dim r As Rectangle = fncCellRect(mintTop - 1, intCol)
                    g.FillRectangle(SystemBrushes.Control, r)
                    g.DrawRectangle(SystemPens.ControlDark, r)
                    g.DrawString(mlstColCaptions(intCol), Font, SystemBrushes.ControlText, r, sfC)
                Next
                For intRow As Integer = mintTop To Math.Min(mlstRows.Count, mintTop + fncVisibleRows()) - 1
                    Dim rh As New Rectangle(0, ROW_HEIGHT * (intRow - mintTop + 1), ROW_HEADER_WIDTH, ROW_HEIGHT)
                    g.FillRectangle(SystemBrushes.Control, rh)
                    g.DrawRectangle(SystemPens.ControlDark, rh)
                    g.DrawString(mlstRowCaptions(intRow), Font, SystemBrushes.ControlText, rh, sfC)
                    brBack.Color = Color.White
                    If AlternateMRowColor AndAlso MRowColorPattern IsNot Nothing Then brBack.Color = MRowColorPattern(intRow Mod MRowColorPattern.Length)
                    For intCol As Integer = 0 To mTemplate.Cells.Count - 1
                        Dim r As Rectangle = fncCellRect(intRow, intCol)
                        g.FillRectangle(brBack, r)
                        g.DrawRectangle(Pens.Silver, r)
                        Dim v As Object = mlstRows(intRow)(intCol)
                        If mTemplate.Cells(intCol).Kind = "C" Then
                            ControlPaint.DrawCheckBox(g, r.X + (r.Width - 14) \ 2, r.Y + 4, 14, 14, _
                                If(v IsNot Nothing AndAlso CBool(v), ButtonState.Checked, ButtonState.Normal))
                        Else
                            g.DrawString(fncFormat(intCol, v), Font, brFore, r, If(mTemplate.Cells(intCol).Kind = "N", sfR, sfL))
                        End If
                        If intRow = mintRow AndAlso intCol = mintCol Then g.DrawRectangle(Pens.Blue, r.X + 1, r.Y + 1, r.Width - 2, r.Height - 2)
                    Next
                Next
            End Using
        End Sub
    End Class
End Namespace
