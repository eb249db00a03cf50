''' <summary>
''' The Setup Wizard's form editor: one row per field of the chosen form with its label and
''' visibility.
''' </summary>
Friend Class ctrlCustomOpts
    Inherits System.Windows.Forms.UserControl

    Friend Event _IsChanged(ByVal hasChanges As Boolean)
    Friend Event _OptionsUpdated(ByVal settingsWereUpdated As Boolean, ByVal tableName As String, ByVal sectionTag As String,
                                 ByVal fldNames As String, ByVal customLabels As String, ByVal customVisible As String)

    Friend Sub LoadFormEditorControls(ByVal fldNames As String, ByVal fldLabelsDef As String, ByVal fldVisibleDef As String,
                                      ByVal fldGroups As String, ByVal fldRequired As String, ByVal fldLabels As String,
                                      ByVal fldVisible As String, ByVal fldRequiredXNH As String, ByVal tableName As String,
                                      ByVal sectionTag As String, ByVal formTitle As String)
        Throw New NotImplementedException("Setup Wizard: every tab of dlgSetup works")
    End Sub

End Class
