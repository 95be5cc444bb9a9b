Option Explicit On 

Public Class Splash

    ''' <summary>
    ''' InitializeComponent must run here so the Loading label exists before Show.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
