Imports System.Threading

''' <summary>
''' Every test runs in one collection, one at a time, on a fresh install: a scratch HOME for the
''' registry (tests.runsettings) and a scratch working folder that takes the trial file.
''' </summary>
<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class

Public Class AppFixture

    Public Shared ReadOnly g_cScratch As String = IO.Path.Combine(IO.Path.GetTempPath(), "SolLuna.Tests")

    Public Sub New()
        Dim cHome As String = Environment.GetEnvironmentVariable("HOME")
        If Not cHome.StartsWith(g_cScratch) Then Throw New InvalidOperationException("Run the tests with tests.runsettings (scratch HOME).")
        If IO.Directory.Exists(g_cScratch) Then IO.Directory.Delete(g_cScratch, True)
        IO.Directory.CreateDirectory(cHome)
        Dim cWork As String = IO.Path.Combine(g_cScratch, "work")
        IO.Directory.CreateDirectory(cWork)
        Environment.CurrentDirectory = cWork
    End Sub

End Class

''' <summary>
''' One thread runs the program's windows for the whole run, as its own message loop would.
''' </summary>
Public Module Ui

    Private m_ctlInvoker As Control
    Private ReadOnly m_oLock As New Object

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
                                                  End Try
                                              End Sub))
        If exThrown IsNot Nothing Then Throw New Exception(exThrown.Message, exThrown)
    End Sub

    ''' <summary>
    ''' Answers the next message box with iAnswer and keeps its text in the list it returns.
    ''' </summary>
    Public Function Answer(ByVal iAnswer As DialogResult) As List(Of String)
        Dim lstSeen As New List(Of String)
        Dim tmrAnswer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmrAnswer.Tick, Sub()
                                       For Each frmOpen As Form In Application.OpenForms
                                           If frmOpen.GetType.Name = "MessageBoxForm" Then
                                               tmrAnswer.Stop()
                                               lstSeen.Add(CStr(frmOpen.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmOpen)))
                                               frmOpen.DialogResult = iAnswer
                                               Exit For
                                           End If
                                       Next
                                   End Sub
        tmrAnswer.Start()
        Return lstSeen
    End Function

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
    ''' Starts the program as frmMain.Main does and answers its trial question.
    ''' </summary>
    Public Function StartMain(ByVal iAnswer As DialogResult, Optional ByRef lstSeen As List(Of String) = Nothing) As frmMain
        lstSeen = Answer(iAnswer)
        Dim frm As New frmMain
        frm.Show()
        Return frm
    End Function

    ''' <summary>
    ''' The open window of the given type, as a Display menu item left it.
    ''' </summary>
    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).Single
    End Function

    ''' <summary>
    ''' Closes every window of the program, as its user would before the next test.
    ''' </summary>
    Public Sub CloseAll()
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList
            frmOpen.Close()
        Next
        Pump()
    End Sub

End Module
