''' <summary>
''' Base of the program's dialogs: dark back colour, closing and loaded flags, and opening a
''' table's page from a dialog.
''' </summary>
Friend Class baseDlg
    Inherits System.Windows.Forms.Form

    Friend _backcolorDark As Color = SystemColors.Control
    Friend _isClosing As Boolean = False
    Friend _isLoaded As Boolean = False

    ''' <summary>Opens a table's page; the same page OpenTablePage opens.</summary>
    Friend Sub OpenNextPage(ByVal tableName As String, ByVal keyID As String, ByVal showModal As Boolean, ByVal filter As String)
        gBase.OpenTablePageByName(tableName, keyID, showModal, filter)
    End Sub

End Class
