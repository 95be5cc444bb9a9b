''' <summary>
''' Fills a form's Edit menu with Cut, Copy and Paste, which act on the form's focused text box.
''' </summary>
Public Class EditMenu

    ''' <summary>Each form's main menu holds its empty Edit item first.</summary>
    Public Const DFLT_EDIT_MENU_POSITION As Integer = 0

    Public Shared Sub CreateMenu(ByVal frm As Form, ByVal mnuMain As MainMenu, ByVal intPosition As Integer)
        With mnuMain.MenuItems(intPosition).MenuItems
            .Add("Cut", Sub() FocusedTextBox(frm)?.Cut())
            .Add("Copy", Sub() FocusedTextBox(frm)?.Copy())
            .Add("Paste", Sub() FocusedTextBox(frm)?.Paste())
        End With
    End Sub

    Private Shared Function FocusedTextBox(ByVal frm As Form) As TextBox
        Return TryCast(frm.ActiveControl, TextBox)
    End Function

End Class
