''' <summary>
''' Design definition for the Contact_Notes table.
''' </summary>
Class objContactNotes
    Inherits objTbl

    Friend Overrides Sub InitializeDesign()
        Throw New NotImplementedException("Contacts, Contact Notes, Appraisals and Appraisal Items work end to end")
    End Sub
    Friend Overrides Function ActiveConnection() As String
        Return mData.CurrentConnectionString
    End Function
    Friend Overrides Sub CloseTableObject()
        On Error Resume Next
    End Sub
    Friend Overrides Sub FillLists(ByRef cFlds As ctrlFlds)
        Throw New NotImplementedException("Contacts, Contact Notes, Appraisals and Appraisal Items work end to end")
    End Sub
    Friend Overrides Function RunToolsOption(ByVal fieldName As String, Optional ByVal buttonText As String = "", Optional ByVal fieldValue As String = "", Optional ByVal ctrlAction As Integer = 0, Optional ByVal currentKeyID As String = "") As Boolean
        Throw New NotImplementedException("Contacts, Contact Notes, Appraisals and Appraisal Items work end to end")
    End Function
    Friend Overrides Function ValidateDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean) As Boolean
        Throw New NotImplementedException("Contacts, Contact Notes, Appraisals and Appraisal Items work end to end")
    End Function

End Class
