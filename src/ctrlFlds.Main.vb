''' <summary>
''' The field panel of a record page: builds one label and control per visible field from a
''' table's design strings, and reads and writes the field values.
''' </summary>
Partial Class ctrlFlds

    Friend Event _ButtonClickBrowse As _ButtonClickBrowseEventHandler
    Friend Event _ButtonClickColor As _ButtonClickColorEventHandler
    Friend Event _ButtonClickCustom As _ButtonClickCustomEventHandler
    Friend Event _CheckBoxValueChanged As _CheckBoxValueChangedEventHandler
    Friend Event _ComboBoxValueChanged As _ComboBoxValueChangedEventHandler
    Friend Event _ListBoxDoubleClick As _ListBoxDoubleClickEventHandler
    Friend Event _RequestRefreshAddEditItem As _RequestRefreshAddEditItemEventHandler
    Friend Event _TextBoxLostFocus As _TextBoxLostFocusEventHandler

    Public Sub New()
        InitializeComponent()
        AddHandler miDefaultSet.Click, AddressOf miDefaultSet_Click
        AddHandler miDefaultClear.Click, AddressOf miDefaultClear_Click
        AddHandler miRefreshList.Click, AddressOf miRefreshList_Click
        AddHandler miSearchList.Click, AddressOf miSearchList_Click
    End Sub

    Friend Function FindMyControl(ByVal controlName As String) As Control
        Dim found() As Control = Panel1.Controls.Find(controlName, True)
        If found.Length > 0 Then Return found(0)
        Return Nothing
    End Function

    Friend Function GetFieldValue(ByVal fieldName As String) As String
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Sub SetFieldValue(ByVal value As String, ByVal fieldName As String, Optional ByVal formatCode As String = "")
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Sub FillComboListBox(ByVal list As IList, ByVal fieldName As String, ByVal b1 As Boolean, ByVal b2 As Boolean)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Function GetListBoxValues(ByRef selectedIndex As Integer, ByVal fieldName As String) As ArrayList
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Sub SetFieldTextColor(ByVal c As Color, ByVal fieldName As String, ByVal b As Boolean)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Sub UpdateRequiredFieldStatus(ByVal isRequired As Boolean, ByVal fieldName As String, ByVal b As Boolean)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Sub EnableControl(ByVal fieldName As String, ByVal fieldType As String, ByVal enabled As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Private Sub AddCustomButton(ByVal customButtons As String, ByVal fldName As String, ByVal b As Boolean, ByVal topPosition As Int32, ByVal leftPosition As Int32, ByVal btnWidth As Int32)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

End Class
