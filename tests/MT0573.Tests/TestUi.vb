Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test bodies on one UI thread, answers the modal boxes and dialogs the form opens (in the
''' order queued, else OK / cancel), resets the database and the settings file before each test.
''' </summary>
Public Module TestUi
    Private ReadOnly mqueWork As New BlockingCollection(Of Action)
    Private mthdUi As Thread
    Private ReadOnly mqueAnswer As New Queue(Of Func(Of Form, Boolean))
    Private ReadOnly msetSeen As New HashSet(Of Form)
    Private mtmr As System.Windows.Forms.Timer
    ''' <summary>Texts of the message boxes shown since the test began.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public ReadOnly Property AppDir As String
        Get
            Return IO.Path.GetDirectoryName(GetType(MT0573.frmMT0573).Assembly.Location)
        End Get
    End Property

    ''' <summary>Where F5 looks for HtBaihen.dat: beside the program that was started (here the test runner).</summary>
    Public ReadOnly Property HandyDir As String
        Get
            Return IO.Path.Combine(Application.StartupPath, "Handy")
        End Get
    End Property

    ''' <summary>Runs the body on the UI thread with fresh data and settings.</summary>
    Public Sub Run(ByVal body As Action)
        If mthdUi Is Nothing Then
            mthdUi = New Thread(Sub()
                                    For Each work As Action In mqueWork.GetConsumingEnumerable()
                                        work()
                                    Next
                                End Sub)
            mthdUi.SetApartmentState(ApartmentState.STA)
            mthdUi.IsBackground = True
            mthdUi.Start()
        End If
        Dim exBody As Exception = Nothing
        Dim evtDone As New ManualResetEvent(False)
        mqueWork.Add(Sub()
                         Try
                             subReset()
                             body()
                         Catch ex As Exception
                             exBody = ex
                         Finally
                             subCloseAll()
                             evtDone.Set()
                         End Try
                     End Sub)
        If Not evtDone.WaitOne(180000) Then Throw New TimeoutException("UI test did not finish")
        If exBody IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(exBody).Throw()
    End Sub

    Private Sub subReset()
        Messages.Clear()
        mqueAnswer.Clear()
        MT0573.modMT0573.gobjCommDB = Nothing
        For Each strFile As String In {"CommDB.xml", "MT0573_予約入力.xml"}
            IO.File.Copy(IO.Path.Combine(AppDir, "db", strFile), IO.Path.Combine(AppDir, "INI", strFile), True)
        Next
        For Each strFile As String In {"Handy_B.xml"}
            IO.File.Delete(IO.Path.Combine(AppDir, "INI", strFile))
        Next
        If IO.Directory.Exists(HandyDir) Then IO.Directory.Delete(HandyDir, True)
        For Each strFile As String In {"schema.sql", "sample.sql"}
            Sql(IO.File.ReadAllText(IO.Path.Combine(AppDir, "db", strFile)))
        Next
        If mtmr Is Nothing Then
            mtmr = New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler mtmr.Tick, AddressOf subAnswer
            mtmr.Start()
        End If
    End Sub

    Private Sub subCloseAll()
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            frm.Close()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Queues how the next modal box or dialog is answered; True when it was handled.</summary>
    Public Sub Answer(ByVal fnc As Func(Of Form, Boolean))
        mqueAnswer.Enqueue(fnc)
    End Sub

    ''' <summary>Queues a click on the button with that text (or DialogResult) of the next box.</summary>
    Public Sub AnswerButton(ByVal strText As String)
        Answer(Function(frm) ClickButton(frm, strText))
    End Sub

    Public Function ClickButton(ByVal ctl As Control, ByVal strText As String) As Boolean
        For Each c As Control In ctl.Controls
            If TypeOf c Is Button AndAlso (c.Text = strText OrElse CType(c, Button).DialogResult.ToString = strText) Then
                CType(c, Button).PerformClick()
                Return True
            End If
            If ClickButton(c, strText) Then Return True
        Next
        Return False
    End Function

    Private Function fncMessageText(ByVal frm As Form) As String
        Dim fld As FieldInfo = frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fld IsNot Nothing Then Return CStr(fld.GetValue(frm))
        Return frm.Text
    End Function

    Private Sub subAnswer(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not frm.Modal OrElse Not frm.Visible OrElse msetSeen.Contains(frm) Then Continue For
            msetSeen.Add(frm)
            Dim blnBox As Boolean = frm.GetType.Name = "MessageBoxForm"
            If blnBox Then Messages.Add(fncMessageText(frm))
            If mqueAnswer.Count > 0 AndAlso mqueAnswer.Dequeue()(frm) Then
            ElseIf blnBox Then
                If Not ClickButton(frm, "OK") Then ClickButton(frm, "Yes")
            Else
                frm.DialogResult = DialogResult.Cancel
            End If
            msetSeen.Remove(frm)
            Exit For
        Next
    End Sub

    ''' <summary>Opens the main screen and lets it finish its start.</summary>
    Public Function OpenMain() As MT0573.frmMT0573
        Dim frm As New MT0573.frmMT0573
        frm.Show()
        Pump()
        Return frm
    End Function

    Public Sub Pump()
        For i As Integer = 1 To 20
            Application.DoEvents()
            Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>Raises the control's KeyDown (for the form: its key preview) as a pressed key would.</summary>
    Public Sub Key(ByVal ctl As Control, ByVal keyData As Keys, Optional ByVal blnUp As Boolean = False)
        Dim mi As MethodInfo = GetType(Control).GetMethod(If(blnUp, "OnKeyUp", "OnKeyDown"), BindingFlags.NonPublic Or BindingFlags.Instance)
        mi.Invoke(ctl, New Object() {New KeyEventArgs(keyData)})
        Pump()
    End Sub

    ''' <summary>Calls a protected On... method of the control, as the control itself does when the user acts.</summary>
    Public Sub Fire(ByVal ctl As Object, ByVal strMethod As String, Optional ByVal e As EventArgs = Nothing)
        ctl.GetType.GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {If(e Is Nothing, GetType(EventArgs), e.GetType)}, Nothing) _
           .Invoke(ctl, {If(e, EventArgs.Empty)})
        Pump()
    End Sub

    ''' <summary>Chooses the rows with those codes in a list dialog and presses OK.</summary>
    Public Function ChooseInList(ByVal frm As Form, ByVal ParamArray strCodes() As String) As Boolean
        Dim lvw As ListView = frm.Controls.OfType(Of ListView).First
        For Each itm As ListViewItem In lvw.Items
            itm.Selected = strCodes.Contains(itm.Text)
            itm.Checked = strCodes.Contains(itm.Text)
        Next
        Return ClickButton(frm, "OK")
    End Function

    ''' <summary>Types the text into the box and leaves it, so it is validated as on the screen.</summary>
    Public Sub Enter(ByVal ctl As Control, ByVal strText As String)
        ctl.Focus()
        ctl.Text = strText
        ctl.FindForm.SelectNextControl(ctl, True, True, True, True)
        Pump()
    End Sub
End Module

Public Module TestDB
    ''' <summary>Runs SQL on the test database with the values bound to @p0, @p1, ...; returns the rows.</summary>
    Public Function Sql(ByVal strSQL As String, ByVal ParamArray objValues() As Object) As DataTable
        Dim objDB As New clsCommDB.mclsCommDB
        Dim dtb As New DataTable
        objDB.mcnnMate.Open()
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, objDB.mcnnMate)
            For i As Integer = 0 To objValues.Length - 1
                cmd.Parameters.AddWithValue("p" & i, objValues(i))
            Next
            dtb.Load(cmd.ExecuteReader())
        End Using
        objDB.mcnnMate.Close()
        Return dtb
    End Function

    Public ReadOnly Property Today8 As Integer
        Get
            Return CInt(Date.Today.ToString("yyyyMMdd"))
        End Get
    End Property
End Module
