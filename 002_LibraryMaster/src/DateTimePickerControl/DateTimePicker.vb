Namespace DateTimePickerControl

    ''' <summary>
    ''' The date picker that Timekeeper's EntryDetail places; the framework's picker does the work.
    ''' </summary>
    Public Class DateTimePicker
        Inherits System.Windows.Forms.DateTimePicker
    End Class

End Namespace
