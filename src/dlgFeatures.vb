''' <summary>
''' The Utilities window: open or create a database, the report catalogue and the custom lists.
''' </summary>
Friend Class dlgFeatures
    Inherits baseDlg

    Friend Sub ShowFeatures()
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Sub

    Friend Sub EnableDisableOptions()
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Sub

End Class
