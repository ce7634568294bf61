' Stand-in for HelpEx, the device's help hook and viewer (a host). Run hooks the program's help
' request (F1 in any of its windows), SetHelp keeps the current target, and on F1 the target is
' shown through System.Windows.Forms.Help.ShowHelp (under Mono, in the program that
' MONO_HELP_VIEWER names). Exit removes the hook.
Public NotInheritable Class HelpEx
    Implements IMessageFilter

#Region " Data Members "

    Private Const m_iWM_KEYDOWN As Int32 = &H100
    Private Const m_iVK_F1 As Int32 = &H70

    Private Shared m_oFilter As HelpEx
    Private Shared m_frmOwner As Form
    Private Shared m_cHelpTarget As String = ""

#End Region

#Region " Routines "

    Public Shared Sub Run(ByVal frmOwner As Form)
        m_frmOwner = frmOwner
        If m_oFilter Is Nothing Then
            m_oFilter = New HelpEx
            Application.AddMessageFilter(m_oFilter)
        End If
    End Sub

    Public Shared Sub SetHelp(ByVal cTarget As String)
        m_cHelpTarget = cTarget
    End Sub

    Public Shared Sub [Exit]()
        If m_oFilter IsNot Nothing Then Application.RemoveMessageFilter(m_oFilter)
        m_oFilter = Nothing
    End Sub

    ''' <summary>
    ''' F1 shows the current target, its backslashes turned into the platform's separator.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg <> m_iWM_KEYDOWN OrElse m.WParam.ToInt32 <> m_iVK_F1 OrElse m_cHelpTarget = "" Then Return False
        Help.ShowHelp(m_frmOwner, m_cHelpTarget.Replace("\"c, IO.Path.DirectorySeparatorChar))
        Return True
    End Function

#End Region

End Class
