Partial Friend Class dlgSetup
    Inherits baseDlg

    ''' <summary>Removes the stored custom labels and visibility of the chosen form; True when removed.</summary>
    Private Function ClearCustomOptions() As Boolean
        Throw New NotImplementedException("Setup Wizard: every tab of dlgSetup works")
    End Function

    ''' <summary>Imports the rows of an earlier version's database into this one.</summary>
    Private Sub StartConversionImport()
        Throw New NotImplementedException("Setup Wizard: every tab of dlgSetup works")
    End Sub

End Class
