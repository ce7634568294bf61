' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Pocket PC's soft keyboard (a device):
' a plain Component whose Enabled is only kept.
Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Private m_bEnabled As Boolean = False

        Public Property Enabled() As Boolean
            Get
                Return m_bEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_bEnabled = Value
            End Set
        End Property

    End Class

End Namespace
