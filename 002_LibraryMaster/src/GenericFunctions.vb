Imports OpenNETCF.Diagnostics

Public Class GenericFunctions

    ''' <summary>
    ''' Always returns pword.exe; anything assigned is discarded.
    ''' </summary>
    Public Shared Property POCKET_WORD() As String
        Get
            POCKET_WORD = "pword.exe"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Public Shared Sub ConvertToUppercase(ByVal txt As TextBox)
        txt.Text = txt.Text.ToUpper()
        ' Reassigning Text moves the caret, so it is put back at the end to let typing continue
        ' there.
        txt.Select(txt.TextLength, 0)
    End Sub
    Public Shared Function ConvertSingleQuote(ByVal str As String) As String
        ' Doubles each single quote, the form used inside a single-quoted SQL literal; e.g. it's
        ' becomes it''s.
        str = Replace(str, "'", "''")
        ConvertSingleQuote = str
    End Function
    Public Shared Function Translate(ByVal str As String, ByVal valToReplace As String, ByVal replaceVal As String) As String

        Dim valToReplaceIndex As Integer ' Holds the start position of the character to replace.
        ' Each pass searches again from the start, so valToReplace must be non-empty and must not
        ' occur in replaceVal, or the loop never ends. E.g. "a-b-c" with "-" and "/" gives
        ' "a/b/c".
        Do
            ' Find the start position of the character(s) to replace.
            valToReplaceIndex = InStr(1, str, valToReplace)
            ' Hold if we found a character(s) to replace.
            If valToReplaceIndex > 0 Then
                ' Yes found, replace the characters.
                str = Mid(str, 1, valToReplaceIndex - 1) & replaceVal & _
                      Mid(str, valToReplaceIndex + Len(valToReplace))
            End If
        Loop While valToReplaceIndex > 0
        Translate = str
    End Function

    ''' <summary>
    ''' Joins fields with strPackVal between them, e.g. {"a","b","c"} and "," give "a,b,c". A single
    ''' field gets no separator.
    ''' </summary>
    Public Shared Function Pack(ByRef fields() As String, ByVal strPackVal As String) As String
        Dim i As Integer
        Dim strPack As String
        strPack = ""
        For i = LBound(fields) To UBound(fields)
            If i > LBound(fields) Then
                strPack = strPack + strPackVal
            End If
            strPack = strPack + fields(i)
        Next i
        Pack = strPack
    End Function
    ''' <summary>
    ''' Sorts the caller's array in place, since only the array reference is passed by value.
    ''' </summary>
    Public Shared Sub BubbleSort(ByVal strArray() As String)
        ' Bubble sort the array.
        Dim topNdx As Integer      ' upper bound of compare.
        Dim compareNdx As Integer  ' upper compare element.
        Dim switchFlag As Boolean  ' indicates if swap was made.
        Dim strTemp As String     ' temp storage.
        For topNdx = UBound(strArray) To LBound(strArray) Step -1
            switchFlag = False
            For compareNdx = LBound(strArray) To topNdx - 1
                If strArray(compareNdx) > strArray(compareNdx + 1) Then
                    strTemp = strArray(compareNdx + 1)
                    strArray(compareNdx + 1) = strArray(compareNdx)
                    strArray(compareNdx) = strTemp
                    switchFlag = True
                End If
            Next compareNdx
            ' A pass with no swap means the rest is already ordered, so sorted input costs one
            ' pass.
            If switchFlag = False Then Exit For
        Next topNdx
    End Sub
    Public Shared Sub OpenFileInTextEditor(ByVal strTextEditor As String, ByVal strDocument As String)
        ' Starts the editor with the document path as one quoted argument and returns without
        ' waiting for it.
        Process.Start(strTextEditor, """" & strDocument & """")
    End Sub
End Class
