' Defines two picker formats, Long (0) and Short (1).
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms

Namespace DateTimePickerControl

    Public Enum DateTimePickerFormat

        [Long] = &H0

        [Short] = &H1

    End Enum

End Namespace
