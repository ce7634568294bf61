''' <summary>
''' One test a job, through the program's own start, menus, buttons and handlers.
''' </summary>
<Collection("App")>
Public Class JobTests

    <Fact>
    Public Sub StartWritesTheTrialAndNoGivesTheMainScreen()
        Ui.Run(Sub()
                   Dim lstSeen As List(Of String) = Ui.Answer(DialogResult.No)
                   Dim frm As New frmMain
                   frm.Show()
                   Assert.StartsWith("You have 7 days remaining", lstSeen.Single)
                   Assert.Equal(CalcJD(Date.Today), GetID())
                   Assert.True(frm.mnuCalcs.Enabled)
                   Assert.False(frm.txtProdKey.Visible)
                   Ui.CloseAll()
               End Sub)
    End Sub

End Class
