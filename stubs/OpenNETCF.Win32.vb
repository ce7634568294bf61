' Stand-in for OpenNETCF.Win32, the Smart Device Framework's registry (Windows CE only, served by
' no registry): each call is handed on to the framework's Microsoft.Win32 registry, which Mono
' keeps under ~/.mono/registry.
Namespace OpenNETCF.Win32

    Public NotInheritable Class Registry

        Public Shared ReadOnly CurrentUser As New RegistryKey(Global.Microsoft.Win32.Registry.CurrentUser)

    End Class

    Public NotInheritable Class RegistryKey

#Region " Data Members "

        Private m_oKey As Global.Microsoft.Win32.RegistryKey

#End Region

#Region " Routines "

        Friend Sub New(ByVal oKey As Global.Microsoft.Win32.RegistryKey)
            m_oKey = oKey
        End Sub

        ''' <summary>
        ''' Nothing where the key is missing.
        ''' </summary>
        Public Function OpenSubKey(ByVal cName As String, ByVal bWritable As Boolean) As RegistryKey
            Dim oKey As Global.Microsoft.Win32.RegistryKey = m_oKey.OpenSubKey(cName, bWritable)
            If oKey Is Nothing Then Return Nothing
            Return New RegistryKey(oKey)
        End Function

        Public Function CreateSubKey(ByVal cName As String) As RegistryKey
            Return New RegistryKey(m_oKey.CreateSubKey(cName))
        End Function

        Public Function GetValue(ByVal cName As String, ByVal oDefault As Object) As Object
            Return m_oKey.GetValue(cName, oDefault)
        End Function

        Public Sub SetValue(ByVal cName As String, ByVal oValue As Object)
            m_oKey.SetValue(cName, oValue)
        End Sub

        Public Sub Close()
            m_oKey.Close()
        End Sub

#End Region

    End Class

End Namespace
