Namespace DateTimePickerControl

    ''' <summary>
    ''' The date picker that Timekeeper's EntryDetail places; the framework's picker does the work.
    ''' </summary>
    Public Class DateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        ''' <summary>Shows the date in the short form, which fits the picker's place on the form.</summary>
        Public Sub New()
            Format = System.Windows.Forms.DateTimePickerFormat.Short
        End Sub

        ''' <summary>Takes the date as any date text, and gives it in the picker's format.</summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal strDate As String)
                Me.Value = Date.Parse(strDate)
            End Set
        End Property

    End Class

End Namespace
