''' <summary>
''' The framework's shared services: system tables and settings, security, lookups, table objects
''' and record helpers.
''' </summary>
Friend Module gBase

    Friend _tblSysSecurity As String = "System_Security"
    Friend _tblSysLkups As String = "System_Lookups"
    Friend _tblSysSettings As String = "System_Settings"
    Friend _tblSysReports As String = "System_Reports"
    Friend _tblSysAttachments As String = "System_Attachments"
    Friend Const LKUP_FILLIST As String = "FILLIST"

    Friend UserName As String = Environment.UserName

    ''' <summary>A setting of the open database (System_Settings); "" when it is not set or no database is open.</summary>
    Friend Function ReadSystemSetting(ByVal key As String) As String
        Try
            Dim connStr As String = mData.CurrentConnectionString
            If connStr.Length = 0 OrElse String.IsNullOrEmpty(key) Then Return ""
            Dim prms As New Dictionary(Of String, Object) From {{"@key", key}}
            Dim tbl As DataTable = gData.ReadDataTable(connStr, "SELECT Setting_Value FROM " & _tblSysSettings & " WHERE Setting_Key = @key", "", "", "", "", "", "", "", 0, False, prms)
            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then Return ""
            Return tbl.Rows(0)(0).ToString
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, key)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Stores a setting of the open database in System_Settings (one row per key). The last three
    ''' arguments are accepted for the callers' sake and not used. False when no database is open
    ''' or the write fails.
    ''' </summary>
    Friend Function SaveSystemSetting(ByVal key As String, ByVal value As String, Optional ByVal b1 As Boolean = False, Optional ByVal s As String = "", Optional ByVal b2 As Boolean = False) As Boolean
        Try
            Dim connStr As String = mData.CurrentConnectionString
            If connStr.Length = 0 OrElse String.IsNullOrEmpty(key) Then Return False
            Dim prms As New Dictionary(Of String, Object) From {{"@key", key}, {"@value", If(value, "")}, {"@id", mData.CreateUniqueID()}}
            Dim n As Integer = gData.ExecuteUpdateQuery(connStr, "UPDATE " & _tblSysSettings & " SET Setting_Value = @value WHERE Setting_Key = @key", False, False, prms)
            If n = 0 Then
                n = gData.ExecuteUpdateQuery(connStr, "INSERT INTO " & _tblSysSettings & " (KeyID, Setting_Key, Setting_Value) VALUES (@id, @key, @value)", False, False, prms)
            End If
            Return n > 0
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, key)
            Return False
        End Try
    End Function

    ''' <summary>Pipe list of the open database's tables (and views when asked), by name; "" when none is open.</summary>
    Friend Function AppAllTables(ByVal includeViews As Boolean) As String
        Try
            Dim connStr As String = mData.CurrentConnectionString
            If connStr.Length = 0 Then Return ""
            Dim sql As String = "SELECT name FROM sqlite_master WHERE type IN ('table'" & If(includeViews, ", 'view'", "") & ") AND name NOT LIKE 'sqlite_%' ORDER BY name"
            Dim tbl As DataTable = gData.ReadDataTable(connStr, sql)
            If tbl Is Nothing Then Return ""
            Dim names As New List(Of String)
            For Each rw As DataRow In tbl.Rows
                names.Add(rw(0).ToString)
            Next
            Return String.Join("|", names)
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
            Return ""
        End Try
    End Function

    Friend Function UserIsAdmin() As Boolean
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Function

    Friend Function SecurityEnabled() As Boolean
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Function

    Friend Function SecurityWindowsLoginEnabled() As Boolean
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Function

    Friend Function UserAccessByTable(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal canView As Boolean, ByVal tableName As String, ByVal s As String) As Boolean
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Function

    Friend Function SecurityFilterByUserKey(ByVal tableName As String) As String
        Throw New NotImplementedException("Main window: login and security, preferences, sticky note, Utilities window, licence, links and window handling")
    End Function

    Friend Function SysLookupsCustomSetting(ByVal lookupType As String, ByVal tableName As String, ByVal fieldName As String) As ArrayList
        Throw New NotImplementedException("Field rules: calculations, validation, auto-numbers, duplicates, drop-down lists and custom labels")
    End Function

    Friend Function SysSaveCustomSetting(ByVal lookupType As String, ByVal tableName As String, ByVal fieldName As String, ByVal dependencyList As String, ByVal values As ArrayList) As Boolean
        Throw New NotImplementedException("Field rules: calculations, validation, auto-numbers, duplicates, drop-down lists and custom labels")
    End Function

    Friend Sub ReadCustomOptions(ByRef labels As String, ByRef visible As String, ByVal fldNames As String, ByVal tableName As String, ByVal sectionTag As String)
        Throw New NotImplementedException("Field rules: calculations, validation, auto-numbers, duplicates, drop-down lists and custom labels")
    End Sub

    Friend Function ValidateInput(ByRef dRow As DataRow, ByVal fldNames As String, ByVal fldTypes As String, ByVal fldLabels As String,
                                  ByVal fldFormats As String, ByVal fldLengths As String, ByVal fldRequired As String, ByVal fldCalcs As String,
                                  ByVal fldControls As String, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean) As Boolean
        Throw New NotImplementedException("Field rules: calculations, validation, auto-numbers, duplicates, drop-down lists and custom labels")
    End Function

    Friend Function ReferenceToTableObject(ByRef added As Boolean, ByVal tableName As String) As objTbl
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Function ReadKeyByNavigatorValue(ByVal tableName As String, ByVal navField As String, ByVal navValue As String, ByVal showMessages As Boolean) As String
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Function ReadFieldValueByKey(ByVal tableName As String, ByVal fieldName As String, ByVal keyID As String, ByVal showMessages As Boolean) As String
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Function ReadFieldList(ByVal tableName As String, ByVal fieldName As String, ByVal filter As String, ByVal sort As String, ByVal b1 As Boolean, ByVal b2 As Boolean) As ArrayList
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Function AddEditRecord(ByVal keyID As String, ByVal isNew As Boolean, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal tableName As String, ByVal s1 As String, ByVal s2 As String) As String
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Function

    Friend Sub ShowColorDialog(ByRef cFlds As ctrlFlds, ByVal fieldName As String, ByVal fieldValue As String)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Sub ShowSystemNote(ByVal page As Form, ByVal keyID As String, ByVal noteTable As String, ByVal b1 As Boolean, ByVal b2 As Boolean)
        Throw New NotImplementedException("Record pages: objTbl, the field panel (ctrlFlds) and the page window with its record grid")
    End Sub

    Friend Function ReadImageByKey(ByVal key As String) As String
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

    Friend Sub SaveImageByKey(ByVal key As String, ByVal filePath As String)
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

    Friend Function CompanyUseDate() As String
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

    Friend Function ReportsEmailSubjectTemplateRead(ByVal tableName As String) As String
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

    Friend Function ReportsEmailFileNameTemplateRead(ByVal tableName As String) As String
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

    Friend Function ActiveReports(ByRef singleReports As ArrayList, ByRef reports As ArrayList, ByVal tableName As String, Optional ByVal chartReportsOnly As Boolean = False) As Boolean
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Function

    Friend Sub ShowCustomReportSettings()
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
    End Sub

    ''' <summary>
    ''' A new object of the table's class, or Nothing for a table without one. The design is not
    ''' read yet: call InitializeDesign. ReferenceToTableObject keeps one of these per table.
    ''' </summary>
    Friend Function CreateTableObject(ByVal tableName As String) As objTbl
        Select Case tableName
            Case gApp._tblContacts
                Return New objContacts
            Case gApp._tblContactNotes
                Return New objContactNotes
            Case gApp._tblAppraisals
                Return New objAppraisal
            Case gApp._tblAppraisalItems
                Return New objAppraisalItems
            Case _tblSysReports
                Return New objSysReports
            Case _tblSysLkups
                Return New objSysLookups
            Case _tblSysSecurity
                Return New objSysSecurity
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>The tables that have a table class (CreateTableObject), application tables first.</summary>
    Friend Function AppTableNames() As List(Of String)
        Return New List(Of String) From {gApp._tblContacts, gApp._tblContactNotes, gApp._tblAppraisals, gApp._tblAppraisalItems,
                                         _tblSysReports, _tblSysLkups, _tblSysSecurity}
    End Function

End Module
