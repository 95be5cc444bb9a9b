''' <summary>
''' Holds the digit limits and the last accepted text, so each masked text box needs its own
''' instance.
''' </summary>
Public Class FieldMask
    Dim gintBefore, gintAfter As Long
    Dim gstrOld As String
    ''' <summary>
    ''' Before and After are the most characters allowed before and after the decimal point. Until
    ''' this is called both are 0, and any non-empty entry is rejected.
    ''' </summary>
    Public Sub SetMask(ByVal Before As Long, ByVal After As Long)
        gintBefore = Before
        gintAfter = After
    End Sub

    ' Verify that the digit(s) entered is within range of the
    ' lenght of the mask text box specified.
    Public Sub VerifyMask(ByVal txtBox As TextBox)
        Dim str As String
        Dim intStartSel As Long
        Dim intPos As Integer
        Dim strBefore, strAfter As String
        ' Get string in the textbox.
        str = txtBox.Text
        ' Only check the string if the textbox is not empty.
        If str <> "" Then
            ' Store postion of cursor.
            intStartSel = txtBox.SelectionStart
            ' Check for decimal
            intPos = InStr(str, ".")
            If intPos > 0 Then
                ' Only one decimal point is allowed so go back to
                ' the old string if > 1 decimal point is found.
                If InStr(intPos + 1, str, ".") > intPos Then
                    GoTo ErrHandler
                End If
                ' Extract the string before and after the decimal.
                strBefore = Left(str, intPos - 1)
                ' E.g. "12.345" gives intPos 3, strBefore "12" and strAfter "345".
                strAfter = Right(str, Len(str) - intPos)
                ' Check the number of digits after the decimal
                ' point against the passed in value.
                ' Error if the number of digits is greater.
                If Len(strAfter) > gintAfter Then
                    GoTo ErrHandler
                End If
            Else
                strBefore = str
            End If
            ' Check the number of digits before the decimal
            ' point against the passed in value.
            ' Error if the number of digits is greater.
            If Len(strBefore) > gintBefore Then
                ' Len counts every character, so a leading minus sign takes one of the places
                ' before the point.
                GoTo ErrHandler
            End If
            ' Check that string is a valid double.
            On Error GoTo ErrHandler
            Dim convstr As Double
            ' Text that passes the length checks but is not a number, such as "1-2", jumps to
            ' ErrHandler through On Error.
            convstr = Double.Parse(str)
        End If
        ' String is good, store as old string.
        gstrOld = str
        Exit Sub
' Reverts to the last accepted text and steps the caret back one place. A caret at 0 is left alone
' so the position never goes negative.
ErrHandler:
        ' Set string to previously stored string.
        txtBox.Text = gstrOld
        ' Restore the cursor to previous position.
        If intStartSel <> 0 Then
            txtBox.SelectionStart = intStartSel - 1
        End If
    End Sub  ' End of Verify Mask
    ''' <summary>
    ''' Accepts plain minutes, decimal hours or h:mm and returns total minutes as text. Within the
    ''' mask limits, "90", "1.5" and "1:30" all give "90", and "-1.5" gives "-90". Invalid input
    ''' gives "0".
    ''' </summary>
    Public Function ConvertUnitsToMinutes(ByVal strTime As String) As String
        Dim intDec, intColon, intNegative As Integer
        Dim dblMin As Double
        Dim intPart, dblPart As Double
        intDec = InStr(1, strTime, ".")
        intColon = InStr(1, strTime, ":")
        intNegative = InStr(1, strTime, "-")
        Try
            ' A lone ".", ":" or "-" counts as zero.
            If ((intDec = 1) Or (intColon = 1) Or (intNegative = 1)) And (Len(strTime) = 1) Then
                ConvertUnitsToMinutes = "0"
                Exit Function
            End If
            If (intDec = Len(strTime)) Or (intColon = Len(strTime)) Then
                ' A trailing separator means zero minutes, e.g. "2:" becomes "2:00", which gives
                ' 120.
                strTime = strTime & "00"
            End If
            ' Strip the dash at the beginning of the string
            If intNegative > 0 Then
                If intNegative = 1 Then
                    ' The sign is stripped before converting, so Int below works on a positive
                    ' value; the sign is added back at the end.
                    strTime = Mid(strTime, intNegative + 1)
                ElseIf intNegative = Len(strTime) Then
                    strTime = Mid(strTime, 1, Len(strTime) - 1)
                End If
                ' A dash in the middle, or a second dash, makes the value invalid.
                Dim intSecondNegative As Integer = InStr(1, strTime, "-")
                If intSecondNegative > 0 Then
                    ' A 2nd - was found therefore the number is invalid.
                    ConvertUnitsToMinutes = "0"
                    Exit Function
                End If
                ' The separators are found again in the text without its sign.
                intDec = InStr(1, strTime, ".")
                intColon = InStr(1, strTime, ":")
            End If
            ' See if decimal
            If intDec = 0 And intColon = 0 Then
                ' Invalid # of units
                If Len(strTime) > gintBefore Then
                    ConvertUnitsToMinutes = "0"
                    Exit Function
                End If
                ' Splits minutes into whole hours and the hour fraction. E.g. 95 gives 1 and
                ' 0.58333…, and rounding the fraction times 60 recovers 35 despite floating-point
                ' error.
                intPart = Int(CDbl(strTime) / 60)
                dblMin = CDbl(strTime) / 60
                intDec = InStr(1, CStr(dblMin), ".")
                If intDec > 0 Then
                    dblPart = CDbl(Mid(dblMin, intDec))
                End If
                dblMin = Math.Round(dblPart * 60)
            ElseIf intDec > 0 Then
                ' Invalid # of units
                If Len(Mid(strTime, 1, intDec - 1)) > gintBefore Or Len(Mid(strTime, intDec + 1)) > gintAfter Then
                    ConvertUnitsToMinutes = "0"
                    Exit Function
                End If
                ' For decimal hours, e.g. "2.25" gives 2 hours plus 0.25 × 60 = 15 minutes, so
                ' 135. Fractions are rounded to whole minutes.
                intPart = Int(CDbl(strTime))
                dblMin = CDbl(strTime)
                intDec = InStr(1, CStr(dblMin), ".")
                If intDec > 0 Then
                    dblPart = CDbl(Mid(dblMin, intDec))
                End If
                dblMin = Math.Round(dblPart * 60)
            ElseIf intColon > 0 Then
                ' ":30" means no hours. The minutes part is not limited to 59, so "1:75" gives
                ' 135.
                If intColon = 1 Then
                    intPart = 0
                Else
                    ' Invalid # of units
                    If Len(Mid(strTime, 1, intColon - 1)) > gintBefore Or Len(Mid(strTime, intColon + 1)) > gintAfter Then
                        ConvertUnitsToMinutes = "0"
                        Exit Function
                    End If
                    intPart = CDbl(Mid(strTime, 1, intColon - 1))
                End If
                dblMin = CDbl(Mid(strTime, intColon + 1))
            End If
            strTime = CStr(intPart * 60 + dblMin)
            If intNegative > 0 Then
                strTime = "-" & strTime
            End If
        Catch expValue As Exception
            ' Any conversion failure yields "0" with no sign.
            strTime = "0"
        End Try
        ConvertUnitsToMinutes = strTime
    End Function
    ''' <summary>
    ''' Converts minutes to decimal hours with two places. E.g. "90" gives "1.50", "100" gives
    ''' "1.67", "-90" gives "-1.50", and unparsable text gives "0.00".
    ''' </summary>
    Public Function FormatUnitsDecimal(ByVal strTime As String) As String
        Dim aString As String = "0.00"
        Dim dblPart As String
        Dim intPart As Double
        Dim intDec, intNegative As Integer
        ' Check for negative number
        intNegative = InStr(1, strTime, "-")
        If intNegative > 0 Then
            ' Drops everything up to and including the first dash; the sign is reattached after
            ' formatting.
            strTime = Mid(strTime, intNegative + 1)
        End If
        Try
            ' Convert the minutes to units.
            FormatUnitsDecimal = CStr(System.Math.Round((CDbl(strTime) / 60), 2))
            intDec = InStr(1, FormatUnitsDecimal, ".")
            If intDec > 0 Then
                intPart = CDbl(Mid(FormatUnitsDecimal, 1, intDec - 1))
                dblPart = Mid(FormatUnitsDecimal, intDec + 1)
                ' Make sure 2 decimals are shown.
                If Len(dblPart) <> 2 Then
                    ' E.g. "1.5" becomes "1.50"; a whole result such as "1" gets ".00" below.
                    dblPart = dblPart.PadRight(2, "0"c)
                End If
                FormatUnitsDecimal = CStr(intPart) + "." + dblPart
            Else
                FormatUnitsDecimal = FormatUnitsDecimal & ".00"
            End If
            If intNegative > 0 Then
                FormatUnitsDecimal = "-" & FormatUnitsDecimal
            End If
        Catch expValue As Exception
            FormatUnitsDecimal = aString
        End Try
        Return FormatUnitsDecimal
    End Function ' User defined Format Units End Function
    ''' <summary>
    ''' Converts minutes to h:mm. E.g. "65" gives "1:05" and "-90" gives "-1:30"; a failure gives
    ''' "0:00".
    ''' </summary>
    Public Function FormatUnitsClock(ByVal strTime As String) As String
        Dim strfraction, strhours, strMinutes As String
        Dim fraction As Double
        Dim intDec, intColon, intPart, intNegative As Integer
        Dim aString As String = "0:00"
        intNegative = InStr(1, strTime, "-")
        If intNegative > 0 Then
            strTime = Mid(strTime, intNegative + 1)
        End If
        Try
            strhours = CStr(Int(CDbl(strTime) / 60))
            ' Takes the minutes left after the whole hours, rounded to a whole minute.
            fraction = CDbl(strTime) Mod 60
            fraction = Math.Round(fraction)
            intDec = InStr(1, strTime, ".")
            intColon = InStr(1, strTime, ":")
            If intDec > 0 Then
                ' Invalid # of units
                If Len(Mid(strTime, 1, intDec - 1)) > gintBefore Or Len(Mid(strTime, intDec + 1)) > gintAfter Then
                    FormatUnitsClock = aString
                    Exit Function
                End If
                ' Minutes with a fraction, e.g. "65.4": 1 hour, and the hour's fraction 0.09 times
                ' 60 gives 5 minutes.
                strhours = CStr(Int(CDbl(strTime) / 60))
                fraction = CDbl(strTime) / 60
                intDec = InStr(1, CStr(fraction), ".")
                If intDec > 0 Then
                    intPart = CDbl(Mid(CStr(fraction), intDec)) * 60
                End If
                fraction = System.Math.Round(intPart)
            End If
            If intColon > 0 Then
                ' Invalid # of units
                If Len(Mid(strTime, 1, intDec - 1)) > gintBefore Or Len(Mid(strTime, intDec + 1)) > gintAfter Then
                    FormatUnitsClock = aString
                    Exit Function
                End If
                strhours = Mid(strTime, 1, intColon - 1)
                fraction = CDbl(Mid(strTime, intColon + 1))
            End If
            ' One-digit minutes get a leading zero, e.g. 5 becomes "05".
            If Len(CStr(fraction)) <> 2 Then
                strfraction = "0" + CStr(fraction)
            Else
                strfraction = CStr(fraction).PadRight(2, "0"c)
            End If
            strMinutes = strhours + ":" + strfraction
            If intNegative > 0 Then
                strMinutes = "-" & strMinutes
            End If
        Catch expValue As Exception
            strMinutes = aString
        End Try
        FormatUnitsClock = strMinutes
    End Function ' User defined Format Units Clock End Function
End Class
