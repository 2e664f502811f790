<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program on one STA thread, where all its windows live, and plays the user: each step
''' waits for a window of its type to show and then acts on it. Message boxes are recorded and
''' answered (OK unless a step says otherwise); any other window left unanswered is closed.
''' </summary>
Friend Module Ui

    Private ReadOnly _Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private _Thread As Threading.Thread
    Private WithEvents _Timer As Timer
    Private ReadOnly _Steps As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly _Seen As New Dictionary(Of Form, Date)
    Private _Failure As Exception

    ''' <summary> The text of every message box, and the type of every modal window, shown since the start. </summary>
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Dialogs As New List(Of String)

    ''' <summary> The program's folder in the tests, and its INI file. </summary>
    Public ReadOnly ExeDir As String = Path.GetDirectoryName(GetType(Global.Syreza.Form1).Assembly.Location)
    Public ReadOnly Ini As String = Path.Combine(ExeDir, "Syreza.ini")

    ''' <summary> Runs oAction on the UI thread and waits for it. </summary>
    Public Sub Run(oAction As Action)
        If _Thread Is Nothing Then
            _Thread = New Threading.Thread(Sub()
                                               _Timer = New Timer With {.Interval = 50}
                                               _Timer.Start()
                                               For Each oWork In _Work.GetConsumingEnumerable()
                                                   oWork()
                                               Next
                                           End Sub)
            _Thread.SetApartmentState(Threading.ApartmentState.STA)
            _Thread.IsBackground = True
            _Thread.Start()
        End If
        Dim oError As Exception = Nothing
        Dim oDone As New Threading.ManualResetEventSlim
        _Work.Add(Sub()
                      Try
                          oAction()
                      Catch ex As Exception
                          oError = ex
                      Finally
                          If oError Is Nothing Then oError = _Failure
                          _Failure = Nothing
                          _Steps.Clear()
                          oDone.Set()
                      End Try
                  End Sub)
        If Not oDone.Wait(TimeSpan.FromSeconds(120)) Then Throw New TimeoutException("The UI thread did not finish.")
        If oError IsNot Nothing Then Throw New Exception(oError.ToString(), oError)
    End Sub

    ''' <summary> When a window of type T shows (a modal one, if bModal), acts on it. </summary>
    Public Sub [When](Of T As Form)(oAction As Action(Of T), Optional bModal As Boolean = False)
        _Steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T AndAlso (f.Modal OrElse Not bModal), Sub(f) oAction(CType(f, T))))
    End Sub

    ''' <summary>
    ''' Answers the next file or folder dialog as a user would: types sName (if any) into its file name
    ''' box and presses its Open or OK button.
    ''' </summary>
    Public Sub Choose(Optional sName As String = Nothing)
        [When](Of Form)(Sub(d)
                            If sName IsNot Nothing Then d.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = sName
                            d.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "OK").PerformClick()
                        End Sub, True)
    End Sub

    ''' <summary> Answers the next message box with oResult. </summary>
    Public Sub Reply(oResult As DialogResult)
        _Steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(AddressOf IsMessageBox, Sub(f) f.DialogResult = oResult))
    End Sub

    ''' <summary>
    ''' Starts the program as its Main does, with no INI file, runs oBody once the main window shows,
    ''' and closes it.
    ''' </summary>
    Public Sub StartProgram(oBody As Action(Of Global.Syreza.Form1), ParamArray sArgs() As String)
        DeleteIni()
        Restart(oBody, sArgs)
    End Sub

    ''' <summary> Starts the program again, with the INI file that the last run left. </summary>
    Public Sub Restart(oBody As Action(Of Global.Syreza.Form1), ParamArray sArgs() As String)
        Messages.Clear()
        Dialogs.Clear()
        ' A new process starts with fresh shared state, and without the short name that Init appends to.
        Global.Syreza.Setting = New Global.Syreza.clsSetting
        Global.Syreza.tBgw = Nothing
        GetType(Global.Syreza.AppUtil).GetField("_ExeShortName", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        [When](Of Global.Syreza.Form1)(Sub(f)
                                           Try
                                               oBody(f)
                                           Finally
                                               f.Close()
                                           End Try
                                       End Sub)
        Global.Syreza.My.MyProject.Application.Run(sArgs)
    End Sub

    ''' <summary> Searches the listed documents for sText from the search tab, as a user would. </summary>
    Public Sub Search(f As Global.Syreza.Form1, sText As String)
        f.tabSyori.SelectedIndex = 0
        f.cboSearch.Text = sText
        f.btnSearch.PerformClick()
    End Sub

    ''' <summary> Replaces every hit with sReplace, answering the confirmation with oAnswer. </summary>
    Public Sub ReplaceAll(f As Global.Syreza.Form1, sReplace As String, Optional oAnswer As DialogResult = DialogResult.Yes)
        f.lvwReplace.SelectAllItem()
        f.cboReplace.Text = sReplace
        Reply(oAnswer)
        f.btnReplace.PerformClick()
    End Sub

    Public Sub DeleteIni()
        File.Delete(Ini)
        File.Delete(Path.ChangeExtension(Application.ExecutablePath, ".ini"))
    End Sub

    ''' <summary> Lets the program's windows handle what is waiting for them. </summary>
    Public Sub Pump(Optional iMilliseconds As Integer = 200)
        Dim dEnd = Now.AddMilliseconds(iMilliseconds)
        Do While Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Function IsMessageBox(f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    Private Sub _Timer_Tick(sender As Object, e As EventArgs) Handles _Timer.Tick
        For Each f In _Seen.Keys.Where(Function(k) Not k.Visible OrElse k.IsDisposed).ToList()
            _Seen.Remove(f)
        Next
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Visible OrElse f.IsDisposed Then Continue For
            If Not _Seen.ContainsKey(f) Then
                _Seen(f) = Now
                If f.Modal Then Dialogs.Add(f.GetType().Name)
                If IsMessageBox(f) Then Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)))
            End If
            If _Steps.Count > 0 AndAlso _Steps.Peek().Key.Invoke(f) Then
                ' The step runs after this tick, so that the timer ticks again while its action waits
                ' for a window that the next step answers.
                Dim oAction = _Steps.Dequeue().Value
                f.BeginInvoke(New Action(Sub()
                                             Try
                                                 oAction(f)
                                             Catch ex As Exception
                                                 If _Failure Is Nothing Then _Failure = ex
                                             End Try
                                         End Sub))
                Exit Sub
            End If
            If f.Modal AndAlso Now > _Seen(f).AddMilliseconds(300) Then
                If IsMessageBox(f) Then f.DialogResult = DialogResult.OK Else f.Close()
                Exit Sub
            End If
        Next
    End Sub

End Module
