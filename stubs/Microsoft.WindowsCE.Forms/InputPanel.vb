' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Pocket PC's soft input panel (its
' on-screen keyboard). There is no such keyboard here: the panel keeps its Enabled state and tells
' the forms when it changes, so they lay themselves out as they would on the device.
Public Class InputPanel
    Inherits ComponentModel.Component

    Private blnEnabled As Boolean

    Public Event EnabledChanged As EventHandler

    Public Property Enabled As Boolean
        Get
            Return blnEnabled
        End Get
        Set(ByVal value As Boolean)
            If value = blnEnabled Then Exit Property
            blnEnabled = value
            RaiseEvent EnabledChanged(Me, EventArgs.Empty)
        End Set
    End Property
End Class
