''' <summary>
''' Every test runs in one collection, one at a time, on a fresh install: a scratch HOME for the
''' registry (tests.runsettings) and a scratch working folder that takes the trial file. A window
''' manager gives the windows activation, as on a desktop.
''' </summary>
<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class

Public Class AppFixture
    Implements IDisposable

    Public Shared ReadOnly g_cScratch As String = IO.Path.Combine(IO.Path.GetTempPath(), "SolLuna.Tests")
    Public Shared ReadOnly g_cWork As String = IO.Path.Combine(g_cScratch, "work")
    Private m_oWindowManager As Process

    Public Sub New()
        Dim cHome As String = Environment.GetEnvironmentVariable("HOME")
        If Not cHome.StartsWith(g_cScratch) Then Throw New InvalidOperationException("Run the tests with tests.runsettings (scratch HOME).")
        If IO.Directory.Exists(g_cScratch) Then IO.Directory.Delete(g_cScratch, True)
        IO.Directory.CreateDirectory(cHome)
        IO.Directory.CreateDirectory(g_cWork)
        Environment.CurrentDirectory = g_cWork
        m_oWindowManager = Process.Start("openbox")
        Thread.Sleep(500)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_oWindowManager.HasExited Then m_oWindowManager.Kill()
    End Sub

End Class

''' <summary>
''' One thread runs the program's windows for the whole run, as its own message loop would.
''' </summary>
Public Module Ui

    Private m_ctlInvoker As Control
    Private ReadOnly m_oLock As New Object
    Private m_tmrAnswer As System.Windows.Forms.Timer
    Private m_iAnswer As DialogResult
    Private m_lstSeen As List(Of String)

    Private Sub Start()
        Dim oReady As New ManualResetEvent(False)
        Dim oThread As New Thread(Sub()
                                      m_ctlInvoker = New Control
                                      m_ctlInvoker.CreateControl()
                                      oReady.Set()
                                      Application.Run()
                                  End Sub)
        oThread.IsBackground = True
        oThread.SetApartmentState(ApartmentState.STA)
        oThread.Start()
        oReady.WaitOne()
    End Sub

    ''' <summary>
    ''' Runs the action on the UI thread and hands back what it threw.
    ''' </summary>
    Public Sub Run(ByVal oAction As Action)
        SyncLock m_oLock
            If m_ctlInvoker Is Nothing Then Start()
        End SyncLock
        Dim exThrown As Exception = Nothing
        m_ctlInvoker.Invoke(New MethodInvoker(Sub()
                                                  Try
                                                      oAction()
                                                  Catch ex As Exception
                                                      exThrown = ex
                                                  Finally
                                                      CloseAll()
                                                  End Try
                                              End Sub))
        If exThrown IsNot Nothing Then Throw New Exception(exThrown.Message, exThrown)
    End Sub

    ''' <summary>
    ''' From now on answers each message box with iAnswer; the list it returns gathers their texts.
    ''' </summary>
    Public Function Answer(ByVal iAnswer As DialogResult) As List(Of String)
        m_iAnswer = iAnswer
        m_lstSeen = New List(Of String)
        If m_tmrAnswer Is Nothing Then
            m_tmrAnswer = New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler m_tmrAnswer.Tick, AddressOf AnswerTick
        End If
        m_tmrAnswer.Start()
        Return m_lstSeen
    End Function

    Private Sub AnswerTick(ByVal sender As Object, ByVal e As EventArgs)
        For Each frmOpen As Form In Application.OpenForms
            If frmOpen.GetType.Name = "MessageBoxForm" AndAlso frmOpen.Visible AndAlso frmOpen.DialogResult = DialogResult.None Then
                m_lstSeen.Add(CStr(frmOpen.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmOpen)))
                frmOpen.DialogResult = m_iAnswer
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts the program as frmMain.Main does, answering its trial question with iAnswer.
    ''' </summary>
    Public Function StartMain(ByVal iAnswer As DialogResult, Optional ByRef lstSeen As List(Of String) = Nothing) As frmMain
        lstSeen = Answer(iAnswer)
        Dim frm As New frmMain
        frm.Show()
        WaitActive(frm)
        Return frm
    End Function

    ''' <summary>
    ''' Opens Rise/Set through the main screen and enters a place, for GMT.
    ''' </summary>
    Public Function OpenRiseSet(ByVal cLatDeg As String, ByVal cLatMin As String, ByVal cLonEW As String, ByVal cLonDeg As String, ByVal cLonMin As String) As frmRiseSet
        StartMain(DialogResult.No).mnuCalcs_RiseSet.PerformClick()
        Dim frm As frmRiseSet = OpenForm(Of frmRiseSet)()
        frm.cboLatNS.SelectedIndex = 0
        frm.txtLatDeg.Text = cLatDeg
        frm.txtLatMin.Text = cLatMin
        frm.cboLonEW.SelectedIndex = frm.cboLonEW.Items.IndexOf(cLonEW)
        frm.txtLonDeg.Text = cLonDeg
        frm.txtLonMin.Text = cLonMin
        frm.chkGMT.Checked = True
        Return frm
    End Function

    ''' <summary>
    ''' Runs the action with a trial file of its own, in a scratch folder of that name.
    ''' </summary>
    Public Sub InOwnFolder(ByVal cName As String, ByVal oAction As Action)
        Dim cOwn As String = IO.Path.Combine(AppFixture.g_cScratch, cName)
        IO.Directory.CreateDirectory(cOwn)
        Environment.CurrentDirectory = cOwn
        Try
            oAction()
        Finally
            Environment.CurrentDirectory = AppFixture.g_cWork
        End Try
    End Sub

    ''' <summary>
    ''' The open window of the given type, once the window manager has activated it.
    ''' </summary>
    Public Function OpenForm(Of T As Form)() As T
        Dim frm As T = Application.OpenForms.OfType(Of T).Single
        WaitActive(frm)
        Return frm
    End Function

    Public Sub WaitActive(ByVal frm As Form)
        Dim dtEnd As Date = Now.AddSeconds(5)
        Do Until Form.ActiveForm Is frm OrElse Now > dtEnd
            Pump(20)
        Loop
    End Sub

    ''' <summary>
    ''' Lets the loop run its pending messages for a moment.
    ''' </summary>
    Public Sub Pump(Optional ByVal iMilliseconds As Integer = 100)
        Dim dtEnd As Date = Now.AddMilliseconds(iMilliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While Now < dtEnd
    End Sub

    ''' <summary>
    ''' What the form's Paint handler draws, on a blank bitmap of the form's size.
    ''' </summary>
    Public Function Paint(ByVal frm As Form) As Bitmap
        Dim bmp As New Bitmap(frm.Width, frm.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {New PaintEventArgs(g, New Rectangle(Point.Empty, bmp.Size))})
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Real X input: a click at a point of a control, or a key.
    ''' </summary>
    Public Sub Click(ByVal ctl As Control, ByVal ptAt As Point)
        Dim ptScreen As Point = ctl.PointToScreen(ptAt)
        XDoTool("mousemove --sync " & ptScreen.X & " " & ptScreen.Y & " click 1")
    End Sub

    Public Sub XDoTool(ByVal cArgs As String)
        Process.Start("xdotool", cArgs).WaitForExit()
        Pump(300)
    End Sub

    ''' <summary>
    ''' Closes every window of the program, as its user would before the next test.
    ''' </summary>
    Public Sub CloseAll()
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList
            If frmOpen IsNot m_ctlInvoker Then frmOpen.Close()
        Next
        Pump()
        If m_tmrAnswer IsNot Nothing Then m_tmrAnswer.Stop()
    End Sub

End Module
