' Manages report definitions stored in a System_Reports table: each row holds a data source, a SQL
' query with optional calculated and grouping parts, display options, a security list and a layout
' template kept as bytes. InitializeDesign copies the pipe-delimited field metadata into the base
' table fields, and FillLists, RunToolsOption and ValidateDataRow drive the edit form. To run a
' report, ReadDesignParameters writes the template to a temp XML file through WriteOutLayoutFile
' and fetches rows through ReadDataByReportFilter, and PrintPreviewReport then previews, prints or
' exports them to PDF. BatchPrintReport repeats that fetch-and-export for each row of a driving
' query and keeps a history text file so reruns skip documents already made. The last region fills
' per-table email subject and file name patterns from user preferences.
Imports System.ComponentModel
Imports System.IO
Imports DataReports.Design.UserDesigner
Imports Ionic.Zip
Imports DataReports

''' <summary>
''' The fields ending in Ex hold this table's metadata and are copied into the base fields by
''' InitializeDesign. Edit the Ex values, not the base fields, when changing the screen.
''' </summary>
Class objSysReports
	Inherits objTbl

	' SYSTEM donotmodify 1.0
	Private _tableNameEx As String = "System_Reports"
	''' <summary>
	''' Field metadata is kept as parallel pipe-delimited lists. The Nth entry of the labels, types,
	''' lengths, formats, required, visible, calcs, controls, buttons, widths, groups and sections
	''' lists describes the Nth name here, so adding or moving a field means changing every list at
	''' the same position. KeyID is entry 0, which ValidateDataRow uses as the fallback key field.
	''' </summary>
	Private _fldNamesEx As String = "KeyID|IsActive|IsDeleted|IsEdited|Editor|EditDate|Item_No|Report_Category|Report_Title|Report_Description|Use_Current_Connection|Data_Source_Type|Data_Source_Name|Data_Source_Connection|Data_Query|Data_Query_Calc|Data_Query_Group|Default_Font|Default_Color|Menu_Table|Is_SingleReport|Is_Reporter_Report|Security_List|Report_Template|Data_Key_Field|Display_Value|System_Reports_ID"
	Private _fldLabelsEx As String = "System Key|Record Is Active|Marked For Deletion|Is Edited|Last Editor|Last Edited On|Ref No. / Category||Report Title|Description|Use Current Connection|Data Source Type|Connection Name|Connection String|Data Query|Calculated Query|Group Query|Font Name|Contrast Text Color|Show Report on This Page|Print SINGLE Record Only|Include on Main Menu Reports List|Report Can Be Viewed By:|Report Template|Key Field|Display Value|System Reports ID"
	Private _fldTypesEx As String = "VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|NUMERIC|VARCHAR|VARCHAR|VARCHAR|TEXT|VARCHAR|VARCHAR|VARCHAR|TEXT|TEXT|TEXT|TEXT|VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|TEXT|IMAGE|VARCHAR|VARCHAR|VARCHAR"
	''' <summary>
	''' The zero lengths line up with the NUMERIC, TEXT and IMAGE columns: EditDate, the
	''' description, the connection string, the three query parts, Security_List and
	''' Report_Template.
	''' </summary>
	Private _fldLengthsEx As String = "100|4|4|4|50|0|4|50|100|0|4|50|255|0|0|0|0|30|30|30|4|4|0|0|30|255|255"
	Private _fldFormatsEx As String = "sys|sys|sys|sys|sys|sys||||||||||||||||||attach|||"
	''' <summary>
	''' Required by default are Item_No, Report_Category, Report_Title, Data_Query, Default_Font,
	''' Default_Color and Menu_Table. ValidateDataRow also requires Data_Source_Name and
	''' Data_Source_Type, but only when Use_Current_Connection is "No".
	''' </summary>
	Private _fldRequiredEx As String = "||||||x|x|x||||||x|||x|x|x|||||||"
	''' <summary>
	''' InitializeDesign may blank the flags for Is_Reporter_Report and Security_List before this
	''' list is copied to the base.
	''' </summary>
	Private _fldVisibleEx As String = "|x|x||||x|x|x|x|x|x|x||x|x|x|x|x|x|x|x|x||||"
	''' <summary>
	''' Display_Value and System_Reports_ID are built from other fields. For example, Menu_Table
	''' "Customers", Report_Title "Invoice" and Item_No "3" give Display_Value "Invoice (3)" and
	''' System_Reports_ID "Customers - Invoice (3)". Default_Color holds the color as signed ARGB
	''' integer text, the same form the color button writes with ToArgb.
	''' </summary>
	Private _fldCalcsEx As String = "|@DEFAULT(Yes)|@DEFAULT(No)|@DEFAULT(Yes)|@EDITOR|@EDITDATENUM|||||@DEFAULT(Yes)|||||||@DEFAULT(Arial)|@DEFAULT(-16776961)|||@DEFAULT(No)||||[Report_Title] ([Item_No])|[Menu_Table] - [Report_Title] ([Item_No])"
	''' <summary>
	''' FillLists checks for a "txt" prefix before it checks field names. Because of that, txt-btn
	''' fields such as Default_Color and Data_Source_Name get type-ahead lists, while the cbo fields
	''' are filled by name.
	''' </summary>
	Private _fldControlsEx As String = "txt|chktxt|chktxt|txt|txt|txt|cbo-add|cbo-add|txt|txt-m|chktxt|cbo|txt-btn-ro|txt|txt-script-5|txt-script-4|txt-script-2|cbo|txt-btn|cbo|chktxt|chktxt|lst-8|txt|txt|txt|txt"
	''' <summary>
	''' Data_Query has an Edit button, and Security_List has Add and Delete buttons. Their captions
	''' reach RunToolsOption as buttonText.
	''' </summary>
	Private _fldButtonsEx As String = "||||||||||||||Edit||||||||Add;Delete||||"
	Private _fldWidthsEx As String = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1"
	Private _fldGroupsEx As String = "|1+|||||1+||||||||||||||||||||"
	''' <summary>
	''' Three sections start here. "Choose the Data Source" starts at Use_Current_Connection,
	''' "Format &amp; Display Options" at Default_Font, and "Report Security Options" at
	''' Security_List.
	''' </summary>
	Private _fldSectionsEx As String = "||||||||||Choose the Data Source-@byg|||||||Format & Display Options-@byg|||||Report Security Options-@byg||||"
	''' <summary>
	''' The form's second column starts at Default_Font. Its width is _defaultColumnWidthEx2, and
	''' the first column uses _defaultColumnWidthEx.
	''' </summary>
	Private _column2FieldEx As String = "Default_Font"
	Private _restartColumn1FieldEx As String = ""
	Private _defaultColumnWidthEx As Integer = 320
	Private _defaultColumnWidthEx2 As Integer = 230
	''' <summary>
	''' Both the navigator and the duplicate check point at the composite System_Reports_ID that is
	''' computed in the calcs list.
	''' </summary>
	Private _navigatorFldEx As String = "System_Reports_ID"
	Private _dupCheckFldEx As String = "System_Reports_ID"
	Private _copyFieldEx As String = "Report_Title"
	Private _colorFldEx As String = "Report_Category"
	Private _colorFieldsEx As String = "IsActive|Report_Category|Menu_Table|Is_Reporter_Report|Is_SingleReport"
	Private _autoNumFieldEx As String = "Item_No"
	Private _autoNumStartEx As Integer = 0
	Private _crossLinkFldEx As String = ""
	Private _condFmtValueFieldEX As String = ""
	Private _storageFolderSettingEx As String = ""
	Private _storageFieldEx As String = ""
	''' <summary>
	''' This sort is passed to every ReadTableData call in this class, so report lists come out
	''' grouped by page, then number, then title.
	''' </summary>
	Private _defSortEx As String = "Menu_Table ASC, Item_No ASC, Report_Title ASC"
	Private _filterFieldsEx As String = "IsActive|Report_Category|Menu_Table|Is_Reporter_Report|Is_SingleReport"
	Private _formTitleEx As String = "System Reports"
	Private _typeAheadFieldsEx As String = ""

	''The following variables are used with the provided Designer form
	Friend _usingCustomOptions As Boolean = False
	Private _autoNumIncrementOnCopyEx As Boolean = True
	Private _allowEnterToTabDownEx As Boolean = False
	Private _enableSectionAddButtonEX As Boolean = True

	Private _parentTableEx As String = ""
	Private _parentKeyFldEx As String = ""
	Private _parentNavFldEx As String = ""
	Private _childTablesEx As String = ""

	''' <summary>
	''' The captions match the Case labels in RunToolsOption, such as "Open Layout Designer" and
	''' "Set Key Field". Renaming one here needs the same change there.
	''' </summary>
	Private _optionBtnsEx As String = "Open Layout Designer/|Preview Report//|-|Batch Print Report+|-|Report Designer Options//|Set Key Field/|Designer Utilities+"
	Private _optionSheetBtnsEx As String = _optionBtnsEx
	Private _newItemOptionsEx As String = ""
	''' <summary>
	''' A Menu_Table value that marks a report as a chart report. FillLists adds it to the
	''' Menu_Table choices, ActiveReports uses it when chartRptsOnly is set, and RunChartReport
	''' filters on it.
	''' </summary>
	Private _useToPrintChartOption As String = "<Use to Print Charts>"
	''' <summary>
	''' PrintPreviewReport sets this to the folder of the last PDF it wrote, or to empty, and
	''' LastExportFolder returns it.
	''' </summary>
	Private _lastExportFolder As String = ""
	''' <summary>
	''' Evaluated once when the object is created. FillLists calls gBase.AppAllTables again when it
	''' fills Menu_Table.
	''' </summary>
	Private _allAppTables As String = gBase.AppAllTables(True) 'this lists all tables/views in the current database

	Friend ReportPromptText As String = ""
	Friend ReportUserResponse As String = ""
	''' <summary>
	''' Choices shown by ShowReportUtilities. Each text must match one of its Case labels, or
	''' picking it does nothing.
	''' </summary>
	Private _utilItems As String = "Import Design|Export Design|Clear Design|Clear Script|Read Field Names|Restore Default Reports"
	''' <summary>
	''' Preference keys under which the email subject and document name patterns are stored for each
	''' table name.
	''' </summary>
	Private _sectionKeyEmailTemplate As String = "EmailSubjectTemplate"
	Private _sectionKeyDocumentTemplate As String = "FileTemplate"
	Private SystemOps

	''' <summary>
	''' The field lists are adjusted first and the base fields are set after that, so the base
	''' receives the trimmed visible, color and filter lists.
	''' </summary>
	Friend Overrides Sub InitializeDesign()
		Dim hideFields As New List(Of String)
		Dim fldIdx As Integer = 0
		Try

			If gApp.AppHasMainMenuReports = False Then
				' Removing "|Is_Reporter_Report" leaves an empty slot rather than closing the gap.
				' For example,
				' "IsActive|Report_Category|Menu_Table|Is_Reporter_Report|Is_SingleReport" becomes
				' "IsActive|Report_Category|Menu_Table||Is_SingleReport".
				If _colorFieldsEx.Contains("|Is_Reporter_Report") Then
					_colorFieldsEx = _colorFieldsEx.Replace("|Is_Reporter_Report", "|")
					_filterFieldsEx = _filterFieldsEx.Replace("|Is_Reporter_Report", "|")
					hideFields.Add("Is_Reporter_Report")
				End If
			End If
			If gBase.SecurityEnabled = False Then
				hideFields.Add("Security_List")
			End If

			If hideFields.Count > 0 Then
				' A field is hidden by blanking its visible flag at the same index as its name,
				' which depends on the two lists having the same length and order.
				Dim aryFields() As String = _fldNamesEx.Split("|")
				Dim aryVisible() As String = _fldVisibleEx.Split("|")
				For fldIdx = 0 To aryFields.GetUpperBound(0)
					If hideFields.Contains(aryFields(fldIdx)) Then aryVisible(fldIdx) = ""
				Next
				_fldVisibleEx = String.Join("|", aryVisible)
				aryFields = Nothing
				aryVisible = Nothing
			End If
			hideFields = Nothing

			_tableName = _tableNameEx
			_fldNames = _fldNamesEx
			_fldLabels = _fldLabelsEx
			_fldTypes = _fldTypesEx
			_fldLengths = _fldLengthsEx
			_fldFormats = _fldFormatsEx
			_fldRequired = _fldRequiredEx
			_fldVisible = _fldVisibleEx
			_fldCalcs = _fldCalcsEx
			_fldControls = _fldControlsEx
			_fldButtons = _fldButtonsEx
			_fldWidths = _fldWidthsEx
			_fldGroups = _fldGroupsEx
			_fldSections = _fldSectionsEx
			_navigatorFld = _navigatorFldEx
			_copyField = _copyFieldEx
			_dupCheckFld = _dupCheckFldEx
			_colorFld = _colorFldEx
			_colorFields = _colorFieldsEx
			_autoNumField = _autoNumFieldEx
			_autoNumStart = _autoNumStartEx

			_column2Field = _column2FieldEx
			_defSort = _defSortEx
			_formTitle = _formTitleEx
			_defaultColumnWidth = _defaultColumnWidthEx
			_defaultColumnWidth2 = _defaultColumnWidthEx2
			_filterFields = _filterFieldsEx
			_crossLinkFld = _crossLinkFldEx

			_parentTable = _parentTableEx
			_parentKeyFld = _parentKeyFldEx
			_parentNavFld = _parentNavFldEx
			_childTables = _childTablesEx
			_optionBtns = _optionBtnsEx
			_optionSheetBtns = _optionSheetBtnsEx
			_newItemOptions = _newItemOptionsEx

			'METADATA IF cannot read metadata from a db table you must create a DataTable object here in InitializeDesign and populate it with column names and datatypes
			If _newTbl Is Nothing Then
				' A blank DataTable is built from the names and types only when the base has none
				' yet, so repeated initialisation keeps an existing table.
				_newTbl = mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName)
			End If

		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
	End Sub

	Friend Overrides Function ActiveConnection() As String
		Return mData.CurrentConnectionString
	End Function

	Friend Overrides Sub CloseTableObject()
		On Error Resume Next
	End Sub

	''' <summary>
	''' Walks the fields by index, fills the lists that need data, and collects the handled field
	''' names in cbos. FillListBoxes receives those names at the end.
	''' </summary>
	Friend Overrides Sub FillLists(ByRef cFlds As ctrlFlds)
		Dim sLists As New ArrayList
		Dim cbos As New ArrayList

		Dim arFldNames() As String = _fldNames.Split("|")
		Dim arFldControls() As String = _fldControls.Split("|")

		Try

			Dim fltr As String = mData.FILTER_ACTIVE
			Dim fldName As String = ""
			Dim fldEnabled As Boolean = True
			Dim fldVisible As Boolean = True
			Dim idx As Integer = 0

			For idx = 0 To arFldControls.GetUpperBound(0)
				fldName = arFldNames(idx)
				fldEnabled = True
				fldVisible = True
				If arFldControls(idx) = "cbo-refresh" Or arFldControls(idx) = "cbo-refresh-" Then
					Me.RunToolsOption(fldName, "", "", CtrlActions.COMBO_REFRESH, "")

				ElseIf arFldControls(idx) = "txt" Or arFldControls(idx).StartsWith("txt") = True Then
					Me.TypeAheadFillList(fldName)

				ElseIf fldName = "Data_Source_Type" Then

					' The data source type choices come from mData.ImportTypesAll, split on pipes.
					Dim ary() As String = mData.ImportTypesAll.Split("|")
					cFlds.FillComboListBox(ary, fldName, fldEnabled, fldVisible)
					ary = Nothing

				ElseIf fldName = "Menu_Table" Then
					Dim ftext As String = gBase.AppAllTables(True)
					' The chart marker is appended after the real table names, so a report can be
					' tied to chart printing instead of a table page.
					ftext = ftext & "|" & _useToPrintChartOption
					Dim ary() As String = ftext.Split("|")
					cFlds.FillComboListBox(ary, fldName, fldEnabled, fldVisible)
					ary = Nothing

				ElseIf fldName = "Default_Font" Then
					sLists = gText.ReadFontNames

				ElseIf fldName = "Item_No" Then
					' Item_No gets the choices 1 through 300.
					sLists = gText.GenerateItemNoList(1, 300)

				Else
					' Blanking the name keeps fields without a list out of cbos.
					fldName = ""
				End If
				If fldName.Length > 0 Then
					cbos.Add(fldName)
					' sLists is cleared after use. A later field that does not replace it
					' therefore finds it empty and skips this fill.
					If sLists IsNot Nothing Then
						If sLists.Count > 0 Then
							cFlds.FillComboListBox(sLists, fldName, fldEnabled, fldVisible)
							sLists.Clear()
						End If
					End If
				End If
			Next

			Me.FillListBoxes(cFlds, cbos)

		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			If sLists IsNot Nothing Then
				sLists.Clear()
				sLists = Nothing
			End If
			If cbos IsNot Nothing Then
				cbos.Clear()
				cbos = Nothing
			End If
			arFldNames = Nothing
			arFldControls = Nothing
		End Try
	End Sub

	''' <summary>
	''' First dispatches on the button caption from the option menu or a field button. For anything
	''' else it dispatches on ctrlAction, where the field name picks the handler.
	''' </summary>
	Friend Overrides Function RunToolsOption(ByVal fieldName As String, Optional ByVal buttonText As String = "", Optional ByVal fieldValue As String = "", Optional ByVal ctrlAction As Integer = 0, Optional ByVal currentKeyID As String = "") As Boolean
		Dim retVal As Boolean = False
		Try
			Select Case buttonText
				Case "Set Key Field"
					Dim currKeyField As String = _cFlds.GetFieldValue("Data_Key_Field")
					' The prompt starts with the current key field. Cancel or an empty answer
					' returns an empty string, and the stored value is then left unchanged.
					Dim nwKeyFld As String = InputBox("Is this correct? If not enter correct field name (KeyID or GuidID).", "Update Key Field", currKeyField)
					If nwKeyFld.Length > 0 Then _cFlds.SetFieldValue(nwKeyFld, "Data_Key_Field")
				Case "Open Layout Designer"
					Dim dRow As DataRow = Nothing
					' The form is copied into a row, the designer writes the new template bytes
					' into that row, and the row is copied back so the form shows the new
					' template. Nothing is saved here.
					If Me.ReadRowFromForm(_cFlds, dRow) Then
						If Me.OpenDesigner(dRow) Then
							Me.ShowRowOnForm(_cFlds, dRow)
						End If
					End If
					dRow = Nothing
				Case "Preview Report"
					Me.PreviewReportFromDesigner()
				Case "Batch Print Report"
					' Batch printing runs against the report currently on the form, identified by
					' its key.
					Dim keyID As String = _cFlds.GetFieldValue(_keyFld)
					Me.BatchPrintReport(keyID)
				Case "Designer Utilities"
					Dim dRow As DataRow = Nothing
					If Me.ReadRowFromForm(_cFlds, dRow) Then
						If Me.ShowReportUtilities(dRow, _userFilter) Then
							Me.ShowRowOnForm(_cFlds, dRow)
						End If
					End If
					dRow = Nothing

				Case "Report Designer Options"
					Me.ShowCustomReportSettings()
				Case "Edit"
					' The query builder gets the three query parts, the source type, the key field
					' and a connection. With Use_Current_Connection "Yes" or no stored connection,
					' the application's current connection is used instead.
					Dim tmpQry As String = _cFlds.GetFieldValue("Data_Query")
					Dim tmpCalc As String = _cFlds.GetFieldValue("Data_Query_Calc")
					Dim tmpGroup As String = _cFlds.GetFieldValue("Data_Query_Group")
					Dim tmpDBType As String = _cFlds.GetFieldValue("Data_Source_Type")
					Dim tmpDBName As String = _cFlds.GetFieldValue("Data_Source_Connection")
					Dim tmpCurrent As String = _cFlds.GetFieldValue("Use_Current_Connection")
					Dim tmpKeyFld As String = _cFlds.GetFieldValue("Data_Key_Field")
					If tmpCurrent = "Yes" Or tmpDBName.Length = 0 Then tmpDBName = mData.CurrentConnectionString()
					If mData.ShowQueryBuilder(tmpQry, tmpCalc, tmpGroup, tmpDBType, tmpKeyFld, tmpDBName) Then
						_cFlds.SetFieldValue(tmpQry, "Data_Query")
						_cFlds.SetFieldValue(tmpCalc, "Data_Query_Calc")
						_cFlds.SetFieldValue(tmpGroup, "Data_Query_Group")
						_cFlds.SetFieldValue(tmpKeyFld, "Data_Key_Field")
					End If
				Case Else
					' Each empty Case arm matches its action and does nothing, because Visual
					' Basic Case arms do not fall through. Only AUTONUM reaches the field-button
					' handlers.
					Select Case ctrlAction
						Case CtrlActions.PARENT_USER
						Case CtrlActions.PARENT_CHECK
						Case CtrlActions.COMBO_REFRESH
						Case CtrlActions.ADD_LOOKUP_VALUE
						Case CtrlActions.AUTONUM_RESEED
						Case CtrlActions.AUTONUM
							' A field's button was clicked: the field name picks the handler.
							Select Case fieldName
								Case "Security_List"
									Dim selIdx As Integer = 0
									Dim curList As ArrayList = _cFlds.GetListBoxValues(selIdx, fieldName)
									If buttonText.ToLower = "add" Then
										' Only active user names from the security table are
										' offered.
										Dim userList As ArrayList = gBase.ReadFieldList(gBase._tblSysSecurity, "User_Name", mData.FILTER_ACTIVE, "", False, False)
										If userList.Count > 0 Then
											Dim chosenList As ArrayList = gDialogs.ShowCheckListBox(userList, curList, "Choose Who Can Run This Report", False, False, False)
											If chosenList IsNot Nothing Then
												' The chosen names are joined with "; ". For
												' example, [UserA, UserB] gives "UserA; UserB; ",
												' which Trim makes "UserA; UserB;" and TrimEnd makes
												' "UserA; UserB". ActiveReports splits that same
												' format back into names.
												Dim secText As String = ""
												For Each usrName As String In chosenList
													secText = secText & usrName & "; "
												Next
												secText = secText.Trim
												secText = secText.TrimEnd(";")
												_cFlds.SetFieldValue(secText, fieldName)
											End If
											chosenList = Nothing
										Else
											MessageBox.Show("There are no Users entered or active in Security.", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
										End If
										userList = Nothing
									ElseIf buttonText.ToLower = "delete" Then
										' Delete removes the entry at the selected index and
										' refills the list from what is left.
										curList.RemoveAt(selIdx)
										_cFlds.FillComboListBox(curList, fieldName, True, False)
									End If
									curList = Nothing
								Case "Data_Source_Name"
									Me.ChooseDataSource()
								Case "Default_Color"
									Dim colorText As String = _cFlds.GetFieldValue("Default_Color")
									' An empty color starts the dialog at black. The chosen color
									' is stored as ARGB integer text and also shown as the field's
									' text color.
									If colorText.Length = 0 Then
										colorText = Color.Black.ToArgb.ToString
									End If
									Dim newColor As Color = gDialogs.ShowColorDialog(Color.FromArgb(CInt(colorText)), True)
									_cFlds.SetFieldValue(newColor.ToArgb.ToString, "Default_Color")
									_cFlds.SetFieldTextColor(newColor, "Default_Color", False)
							End Select
						Case CtrlActions.GET_COPY_SOURCE
						Case CtrlActions.POPUP_COLOR_CHOOSER
						Case CtrlActions.POPUP_TEXT_EDITOR
						Case CtrlActions.OPEN_FILE_LOCATION
							' Changing Use_Current_Connection to "Yes" clears every data source
							' field and makes the name and type optional. Any other value makes
							' them required again.
							Dim isRequired As Boolean = True
							If fieldName = "Use_Current_Connection" Then
								If fieldValue = "Yes" Then
									isRequired = False
									_cFlds.SetFieldValue("", "Data_Source_Name")
									_cFlds.SetFieldValue("", "Data_Source_Type")
									_cFlds.SetFieldValue("", "Data_Source_Login")
									_cFlds.SetFieldValue("", "Data_Source_Pwd")
									_cFlds.SetFieldValue("", "Data_Source_Connection")
								End If
								_cFlds.UpdateRequiredFieldStatus(isRequired, "Data_Source_Name", False)
								_cFlds.UpdateRequiredFieldStatus(isRequired, "Data_Source_Type", False)
							ElseIf fieldName = "Is_SingleReport" Then
								' The Is_SingleReport value turns the Attachment_Field control on
								' ("Yes") or off.
								_cFlds.EnableControl("Attachment_Field", mData.FLDTYPE_VARCHAR, fieldValue = "Yes", True, False)
							End If
						Case Else
							'no action
					End Select
			End Select

		Catch ex As Exception
			gLogs.WriteToLog(ex)
			retVal = False
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Adjusts a few values in the row, then hands the row to gBase.ValidateInput with this table's
	''' metadata lists.
	''' </summary>
	Friend Overrides Function ValidateDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean, ByVal promptUser As Boolean) As Boolean
		Dim success As Boolean = False
		Dim fldRequired As String = _fldRequired
		Try


			Dim fldNames() As String = _fldNames.Split("|")
			' The extra requirements go into a local copy of the required list, so _fldRequired
			' itself never changes between saves.
			If dRow("Use_Current_Connection").ToString = "No" Then
				Dim fldReqList() As String = _fldRequired.Split("|")
				Dim idx As Integer = 0
				For idx = 0 To fldNames.GetUpperBound(0)
					Dim fld As String = fldNames(idx)
					Select Case fld
						Case "Data_Source_Name", "Data_Source_Type"
							fldReqList(idx) = "x"
					End Select
				Next
				fldRequired = String.Join("|", fldReqList)
				fldReqList = Nothing
			End If
			' A report with no key field falls back to the first field name, KeyID.
			If dRow("Data_Key_Field").ToString.Length = 0 Then dRow("Data_Key_Field") = fldNames(0)
			fldNames = Nothing
			' With security off, any stored user list is cleared so it cannot hide the report in
			' ActiveReports.
			If gBase.SecurityEnabled = False Then dRow("Security_List") = ""
			success = gBase.ValidateInput(dRow, _fldNames, _fldTypes, _fldLabels, _fldFormats, _fldLengths, fldRequired, _fldCalcs, _fldControls, isNewRecord, promptUser)
		Catch ex As Exception
			gLogs.WriteToLog(ex)
			success = False
		End Try
		Return success
	End Function

	Friend Function LastExportFolder() As String
		Return _lastExportFolder
	End Function

	''' <summary>
	''' Asks for a database of the chosen type. The user must pick Data_Source_Type first, because
	''' the selection dialog works by type.
	''' </summary>
	Private Sub ChooseDataSource()
		Dim curType As String = _cFlds.GetFieldValue("Data_Source_Type")
		Try

			If curType.Length > 0 Then
				Dim curConnectionName As String = _cFlds.GetFieldValue("Data_Source_Name")
				Dim csName As String = ""
				Dim sourceName As String = mData.SelectDatabaseByType(csName, curType, False, False, True, True)
				If sourceName.Length > 0 Then
					'run the create sub again to update the connection string with user/pwd if not a trusted connection.
					csName = mData.CreateConnectionString(sourceName, "", "", False, False, False, True, False)
				End If
				'MESSAGE
				If csName.Length > 0 And sourceName.Length > 0 Then
					' Both the source name and the connection string must be non-empty, so a
					' cancelled selection leaves the form unchanged.
					_cFlds.SetFieldValue(sourceName, "Data_Source_Name")
					_cFlds.SetFieldValue(csName, "Data_Source_Connection")
				End If
			Else
				'MESSAGE
				MessageBox.Show("Please choose the Type of Data Source.", "No Data Source Type Selected", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If

		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
	End Sub

	''' <summary>
	''' Fills two lists of report titles the current user may run: single-record reports go to
	''' sngList and the rest to rptList. Returns True when at least one title was added.
	''' </summary>
	Friend Function ActiveReports(ByRef sngList As ArrayList, ByRef rptList As ArrayList, ByVal tableName As String, Optional ByVal chartRptsOnly As Boolean = False) As Boolean
		Dim retVal As Boolean = False
		Dim rptFilter As String = ""
		Dim dTbl As DataTable = Nothing
		Dim userName As String = gBase.UserName

		Try
			'If the current user/application can use this report add to list; otherwise, ignore it.
			sngList = New ArrayList
			rptList = New ArrayList
			' In chart mode the table name is replaced by the chart marker, and every chart report
			' goes to rptList.
			If chartRptsOnly = True Then tableName = _useToPrintChartOption
			If tableName.Length > 0 Then
				' Single quotes in the table name are doubled before it is put into the filter.
				rptFilter = "Menu_Table = '" & tableName.Replace("'", "''") & "' AND " & mData.FILTER_ACTIVE
			Else
				rptFilter = mData.FILTER_ACTIVE
			End If
			dTbl = Me.ReadTableData(False, 0, rptFilter, _defSort)
			If dTbl Is Nothing = False Then
				If dTbl.Rows.Count > 0 Then
					For Each rw As DataRow In dTbl.Rows
						Dim canView As Boolean = True
						' An empty Security_List means anyone may run the report. Otherwise the
						' user name must exactly match one name in the list. For example, "UserA;
						' UserB" becomes "UserA;UserB" and splits into two names.
						If rw("Security_List").ToString.Length > 0 Then
							Dim secText As String = rw("Security_List").ToString
							secText = secText.Replace("; ", ";")
							Dim arySec() As String = secText.Split(";")
							If arySec.Contains(userName) = False Then canView = False
							arySec = Nothing
						End If
						If canView = True Then
							If chartRptsOnly = True Then
								rptList.Add(rw("Report_Title").ToString)
							Else
								If rw("Is_SingleReport").ToString = "Yes" Then
									sngList.Add(rw("Report_Title").ToString)
								Else
									rptList.Add(rw("Report_Title").ToString)
								End If
							End If
							retVal = True
						End If
					Next
				End If
			End If
		Catch ex As Exception
			retVal = False
			gLogs.WriteToLog(ex, False)
		Finally
			dTbl = Nothing
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Opens the report settings dialog. The same flag is passed as the message flag when an error
	''' is logged.
	''' </summary>
	Friend Sub ShowCustomReportSettings()
		Dim frmSet As New dlgRptInfo
		Dim showMenuOption As Boolean = True
		Try
			frmSet.UpdateReportInfo(showMenuOption)
		Catch ex As Exception
			gLogs.WriteToLog(ex, showMenuOption)
		Finally
			frmSet = Nothing
		End Try
	End Sub

#Region "ReportFunctions"

	''' <summary>
	''' The CompanyUseDate system setting, read and saved as text. Callers compare it with "1".
	''' </summary>
	Friend Function CompanyUseDate() As String
		Dim retVal As String = ""
		Try
			retVal = gBase.ReadSystemSetting("CompanyUseDate")
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function
	Friend Function CompanyUseDateSave(ByVal setting As String) As Boolean
		Dim retVal As Boolean = False
		Try
			retVal = gBase.SaveSystemSetting("CompanyUseDate", setting,, "")
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function

	Friend Function CompanyInfoByIndex(ByVal itemIdx As Integer) As String
		Dim retVal As String = ""
		Dim infoKey As String = ""
		Try
			' The index is padded to two digits to form the setting key. For example, index 3
			' reads "CompanyInfo03" and index 12 reads "CompanyInfo12".
			infoKey = itemIdx.ToString.PadLeft(2, "0")
			retVal = gBase.ReadSystemSetting("CompanyInfo" & infoKey)
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function
	Friend Function CompanyInfoByIndexSave(ByVal itemIdx As Integer, ByVal infoText As String) As Boolean
		Dim retVal As Boolean = False
		Dim infoKey As String = ""
		Try
			infoKey = itemIdx.ToString.PadLeft(2, "0")
			retVal = gBase.SaveSystemSetting("CompanyInfo" & infoKey, infoText)
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Logos use the same two-digit keys with the "CompanyLogo" prefix and are stored by gBase as
	''' images.
	''' </summary>
	Friend Function CompanyLogoByIndex(ByVal itemIdx As Integer) As String
		Dim retVal As String = ""
		Dim infoKey As String = ""
		Try
			infoKey = itemIdx.ToString.PadLeft(2, "0")
			retVal = gBase.ReadImageByKey("CompanyLogo" & infoKey)
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function
	Friend Function CompanyLogoByIndexSave(ByVal itemIdx As Integer, ByVal filePath As String) As Boolean
		' Reports True unless saving the image throws.
		Dim retVal As Boolean = True
		Dim infoKey As String = ""
		Try
			infoKey = itemIdx.ToString.PadLeft(2, "0")
			gBase.SaveImageByKey("CompanyLogo" & infoKey, filePath)
		Catch ex As Exception
			retVal = False
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function


	''' <summary>
	''' Writes the row's template to a temp file, loads sample data, and opens the designer on that
	''' file. The saved file is then read back into Report_Template. Returns True when new bytes
	''' were placed in the row, and the row is not saved.
	''' </summary>
	Friend Function OpenDesigner(ByRef reportRow As DataRow) As Boolean
		Dim success As Boolean = False
		Dim dTbl As DataTable = Nothing 'temp data for design
		Dim cTemplate() As Byte = Nothing
		Dim layoutFile As String = ""
		Dim frmDes As New dlgRptLayout
		Try
			If reportRow Is Nothing = False Then

				' The designer reads one row, with messages shown and designer mode on. In
				' designer mode a failed query prompt still loads the table structure. Only the
				' layout path is checked after this call, so the designer opens even when no rows
				' came back.
				Me.ReadDesignParameters(reportRow, dTbl, layoutFile, 1, "", True, True)
				If layoutFile.Length > 0 Then
					frmDes.ShowReportDesigner(dTbl, layoutFile, True)

					If layoutFile.Length > 0 Then
						' The designer edits the temp file in place, so its contents after the
						' dialog closes are taken as the new template.
						cTemplate = File.ReadAllBytes(layoutFile)
						reportRow("Report_Template") = cTemplate
						success = True
					End If
				End If

			End If
		Catch ex As Exception
			success = False
			gLogs.WriteToLog(ex)
		Finally
			dTbl = Nothing
			cTemplate = Nothing
		End Try
		Return success
	End Function

	''' <summary>
	''' reads the query info and prepares all params for report
	''' </summary>
	''' <param name="reportRow"></param>
	''' <param name="dtTbl"></param>
	''' <param name="rowsToRead">use 1 for single record</param>
	''' <returns></returns>
	Private Function ReadDesignParameters(ByRef reportRow As DataRow, ByRef dtTbl As DataTable, ByRef layoutFile As String, ByVal rowsToRead As Integer, ByVal singleRecordKeyID As String, Optional ByVal showMessages As Boolean = False, Optional ByVal isShowingDesigner As Boolean = False, Optional ByVal additionalFilter As String = "") As Boolean
		Dim retVal As Boolean = False
		Dim hasData As Boolean = False
		Try
			If reportRow Is Nothing = False Then
				' The title is cleaned before it is used to name the temp layout file.
				Dim reportTitle As String = gText.CleanupFileName(reportRow("Report_Title").ToString)
				layoutFile = Me.WriteOutLayoutFile(reportRow, reportTitle)
				If layoutFile.Length > 0 Then
					dtTbl = Me.ReadDataByReportFilter(reportRow, rowsToRead, singleRecordKeyID, additionalFilter, showMessages, isShowingDesigner)
				End If
			End If
			If dtTbl Is Nothing = False Then
				hasData = (dtTbl.Rows.Count > 0)
			End If
			retVal = hasData And layoutFile.Length > 0
		Catch ex As Exception
			retVal = False
			gLogs.WriteToLog(ex, showMessages)
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Builds the report's final SQL from the stored parts, any extra filter, the record key and
	''' the user's security filter, then reads it. Returns Nothing when the connection, the query or
	''' the read fails.
	''' </summary>
	Private Function ReadDataByReportFilter(ByRef reportRow As DataRow, ByVal rowsToRead As Integer, ByVal singleRecordKeyID As String, Optional ByVal additionalFilter As String = "", Optional ByVal showMessages As Boolean = False, Optional ByVal isShowingDesigner As Boolean = False) As DataTable
		Dim dtTbl As DataTable = Nothing
		Dim query As String = ""
		Dim queryCalc As String = ""
		Dim queryGroup As String = ""
		' The table's own key field is the default. The report's Data_Key_Field replaces it when
		' set.
		Dim tblKeyFld As String = _keyFld
		Dim connstr As String = ""
		Dim useCurrConn As String = ""
		Try
			If reportRow Is Nothing = False Then

				' The report's own connection is used only when Use_Current_Connection is not
				' "Yes". An empty connection returns Nothing without any message.
				useCurrConn = reportRow("Use_Current_Connection").ToString
				If useCurrConn = "Yes" Then
					connstr = mData.CurrentConnectionString
				Else
					connstr = reportRow("Data_Source_Connection").ToString
				End If

				If connstr.Length > 0 Then
					If mData.ValidateConnectionString(connstr, showMessages) Then
						'need query = Data_query (queryCalc, queryGrouping if using calcs with SUM/COUNT/GROUP/ETC)
						query = reportRow("Data_Query").ToString
						If query.Length > 0 Then
							queryCalc = reportRow("Data_Query_Calc").ToString
							queryGroup = reportRow("Data_Query_Group").ToString
							If reportRow("Data_Key_Field").ToString.Length > 0 Then tblKeyFld = reportRow("Data_Key_Field").ToString
							' The extra filter, calculated fields and GROUP BY text are added in
							' this order, before the table name is read. The single-record key and
							' the security filter come after that.
							If additionalFilter.Length > 0 Then
								query = mData.InsertAdditionalQry(query, additionalFilter)
							End If
							'fix the calcs
							If queryCalc.Length > 0 Then
								query = mData.InsertCalculatedFields(query, queryCalc)
							End If
							If queryGroup.Length > 0 Then
								query = mData.InsertGroupByText(query, queryGroup)
							End If
							Dim tblName As String = mData.ReadTableNameFromQuery(query)

							If singleRecordKeyID.Length > 0 Then
								'no need to update the query if the keyfield is included in the where clause
								Dim compKey As String = "[" + tblName + "]." + tblKeyFld
								' The key filter is skipped when the query already compares the
								' key. For example, table Orders, key KeyID and record "AB'1" add
								' [Orders].KeyID = 'AB''1' unless " [Orders].KeyID = '" is already
								' in the query.
								If query.Contains(" " & compKey & " = '") = False Then
									Dim addQry As String = compKey & " = '" & singleRecordKeyID.Replace("'", "''") & "'"
									query = mData.InsertAdditionalQry(query, addQry)
								End If
							End If

							'add the security query to the WHERE logic
							Dim secQry As String = gBase.SecurityFilterByUserKey(tblName)
							If secQry.Length > 0 Then
								query = mData.InsertAdditionalQry(query, secQry)
							End If

							If mData.ShowQueryPrompt(query, connstr, singleRecordKeyID) Then
								' When reading one row without a key, or when showing the
								' designer, the newest edited record is wanted first. For example,
								' "... ORDER BY Name" becomes "... ORDER BY [Orders].EditDate
								' DESC, Name". A query that already sorts on EditDate is left
								' alone.
								If (rowsToRead = 1 And singleRecordKeyID.Length = 0) Or isShowingDesigner = True Then
									If query.Contains("EditDate DESC") = False And query.Contains("EditDate ASC") = False Then
										Dim orderByFld As String = "[" + tblName + "].EditDate DESC"
										If query.Contains(" ORDER BY ") Then
											query = query.Replace("ORDER BY", "ORDER BY " & orderByFld & ", ")
										Else
											query = query & " ORDER BY " & orderByFld
										End If
									End If
								End If

								dtTbl = gData.ReadDataTable(connstr, query, "", tblName, "", "", "", "", "", rowsToRead, showMessages)
								If dtTbl Is Nothing = False Then
									'no data check
									If dtTbl.Rows.Count = 0 Then
										If showMessages Then MessageBox.Show("The query is valid, but no data was found based on the 'WHERE' logic.", "No Data Found", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
									End If
								Else
									If showMessages = True Then
										MessageBox.Show("The data table is 'Nothing', meaning the query has failed.", "Invalid Query", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
									End If
								End If
							Else
								' If the prompt step fails while the designer is open, the stored
								' query is run without its WHERE part to get the columns, plus any
								' calculated fields. The designer needs a table to open.
								If isShowingDesigner Then
									'read any data just to get the structure; or things fail big time.
									Dim simpleQry As String = reportRow("Data_Query").ToString
									If queryCalc.Length > 0 Then
										simpleQry = mData.InsertCalculatedFields(simpleQry, queryCalc)
									End If
									If simpleQry.Contains(" WHERE ") Then simpleQry = simpleQry.Substring(0, simpleQry.IndexOf(" WHERE ")).Trim
									dtTbl = gData.ReadDataTable(connstr, simpleQry, "", tblName, "", "", "", "", "", rowsToRead, showMessages)
								Else
									' A query text of "CANCELLED" after the prompt means the user
									' backed out, so no error message is shown.
									If query <> "CANCELLED" Then
										If showMessages = True Then
											MessageBox.Show("Unable to process this query; please review the Data Source and query for this report and try again.", "Invalid Query", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
										End If
									End If
								End If
							End If
						Else
							If showMessages = True Then
								MessageBox.Show("Please define the Query.", "No SELECT Statement", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
							End If
						End If
					Else
						If showMessages = True Then
							MessageBox.Show("The selected Connection String Is Not valid; please re-select the Data Source for this query.", "Cannot Connect", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
						End If
					End If
				End If

			End If
		Catch ex As Exception
			dtTbl = Nothing
			gLogs.WriteToLog(ex, showMessages)
		End Try
		Return dtTbl
	End Function

	''' <summary>
	''' Returns the path of a temp XML file holding the layout, or an empty string when there is
	''' none. The stored template bytes are used if present. Otherwise the user picks one of the
	''' sample templates.
	''' </summary>
	Private Function WriteOutLayoutFile(ByRef rptRow As DataRow, ByVal reportTitle As String) As String
		Dim retVal As String = ""
		Dim bTemplate() As Byte = Nothing
		Dim fldName As String = "Report_Template"
		Dim tmpFileName As String = gText.CleanupTableName(reportTitle)
		Dim getTemplate As Boolean = True

		Try
			' The temp file name comes from the cleaned report title.
			retVal = gFiles.CreateTempDirTempFile(".xml", tmpFileName)
			If rptRow(fldName) Is Nothing = False Then
				If rptRow(fldName) Is DBNull.Value = False Then
					bTemplate = rptRow(fldName)
					File.WriteAllBytes(retVal, bTemplate)
					getTemplate = False
				End If
			End If
			If getTemplate Then
				Dim defaultPath As String = Me.ChooseReportTemplate
				If defaultPath.Length > 0 Then
					File.Copy(defaultPath, retVal)
				Else
					' An empty path tells callers there is no layout. ReadDesignParameters and
					' BatchPrintReport stop on it.
					retVal = ""
					Return retVal
				End If
			End If
		Catch ex As Exception
			retVal = ""
			gLogs.WriteToLog(ex)
		Finally
			bTemplate = Nothing
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Lists the sample templates and writes the chosen one's bytes to a temp XML file. Returns
	''' that path on success, or an empty string when nothing was chosen or an error occurred.
	''' </summary>
	Friend Function ChooseReportTemplate() As String
		Dim retVal As String = ""
		' Sample templates are the System_Settings reports whose titles start with "Sample - " and
		' that are not marked deleted.
		Dim filtr As String = "Menu_Table = 'System_Settings' AND Report_Title LIKE 'Sample - %' AND IsDeleted = 'No'"
		Dim dTbl As DataTable = Nothing
		Dim bTemplate() As Byte = Nothing
		Dim fldName As String = "Report_Template"
		Dim colIdx As Integer = 0
		'declared but not assigned warnings below are fine
		Dim dispIdx As Integer
		Dim tmpFldName As String
		Dim rTitle As String
		Dim filePath As String
		Try

			dTbl = Me.ReadTableData(False, 0, filtr, _defSort)
			If dTbl Is Nothing = False Then
				' The list dialog shows the Display_Value column and returns the chosen display
				' text.
				dispIdx = dTbl.Columns("Display_Value").Ordinal
				retVal = gDialogs.ShowListBox(dTbl, retVal, "Please choose a report template.", dispIdx)

				If retVal.Length > 0 Then
					'rename the file in the temp directory
					rTitle = gText.CleanupTableName(retVal)
					filePath = gFiles.CreateTempDirTempFile(".xml", rTitle)
					'load the data
					For Each rw As DataRow In dTbl.Rows
						'set the template based on the ChosenVal
						If rw("Display_Value").ToString = retVal Then
							' Only the first row whose Display_Value equals the choice is used,
							' because the loop exits after it.
							If rw(fldName) Is Nothing = False Then
								If rw(fldName) Is DBNull.Value = False Then
									bTemplate = rw(fldName)
									File.WriteAllBytes(filePath, bTemplate)
									If File.Exists(filePath) = False Then
										retVal = ""
									Else
										retVal = filePath
									End If
								End If
							End If
							Exit For
						End If
					Next
				End If
			End If
		Catch ex As Exception
			retVal = ""
			gLogs.WriteToLog(ex)
		Finally
			bTemplate = Nothing
			dTbl = Nothing
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Used for Invoices ...sets dtTbl from the CHART; sets report print parameters and returns
	''' </summary>
	''' <param name="dtTbl"></param>
	''' <param name="reportName"></param>
	''' <param name="reportTitle"></param>
	''' <param name="previewReport"></param>
	''' <remarks></remarks>
	Friend Sub RunChartReport(ByRef dtTbl As DataTable, ByVal reportName As String, ByVal reportTitle As String, ByVal previewReport As Boolean, Optional ByVal showMessages As Boolean = True)
		Dim layoutFile As String = ""
		Dim repData As System.Data.DataTable = Nothing
		Try
			If reportName.Length > 0 Then
				Dim fltr As String = "Report_Title = '" & reportName.Replace("'", "''") & "' AND Menu_Table = '" & Me._useToPrintChartOption & "' AND IsDeleted = 'No'"
				Dim tbl As System.Data.DataTable = Me.ReadTableData(False, Nothing, fltr, Me._defSort)
				If tbl Is Nothing = False Then
					' The report runs only when exactly one chart report has that title. No match
					' or several matches give no output and no message.
					If tbl.Rows.Count = 1 Then
						If Me.ReadDesignParameters(tbl.Rows(0), repData, layoutFile, 0, "", showMessages) Then
							If repData.Rows.Count > 0 Then
								Dim fontColor As String = tbl.Rows(0)("Default_Color").ToString
								Dim fontName As String = tbl.Rows(0)("Default_Font").ToString
								Dim reportID As String = tbl.Rows(0)("Item_No").ToString
								Dim useTodayDate As Boolean = True
								Me.PrintPreviewReport(dtTbl, layoutFile, reportTitle, "", previewReport, False, "", False, fontColor, fontName, "", "", "", reportTitle, showMessages, useTodayDate)
							End If
						Else
							If showMessages Then
								MessageBox.Show("There is no data for the report '" & reportName & "'.", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
							End If
						End If
					End If
					tbl = Nothing
				End If
			End If
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			repData = Nothing
		End Try
	End Sub

	''' <summary>
	''' Runs the report on the form as a preview. A single-record report is limited to one record so
	''' the preview looks like the real output.
	''' </summary>
	Private Sub PreviewReportFromDesigner()
		Dim dTbl As DataTable = Nothing 'temp data
		Dim dRow As DataRow = Nothing
		Dim keyID As String = ""
		Dim layoutFile As String = ""
		Dim fldName As String = ""
		Dim recordTableName As String = ""
		Dim fontColor As String = ""
		Dim fontName As String = ""
		Dim reportID As String = ""
		Dim prtToday As Boolean = False
		Dim reportTitle As String = ""
		Dim keyFld As String = _keyFld
		Dim reportRowCount As Integer = 0

		Try

			If Me.ReadRowFromForm(_cFlds, dRow) Then
				'single integers for the rowcount
				Dim isSingleRpt As Boolean = (dRow("Is_SingleReport").ToString = "Yes")
				' Single reports read one row. Other reports pass 0 as the row count.
				If isSingleRpt = True Then reportRowCount = 1

				If Me.ReadDesignParameters(dRow, dTbl, layoutFile, reportRowCount, "", True) Then

					'set all print parameters

					fontColor = dRow("Default_Color").ToString
					fontName = dRow("Default_Font").ToString
					reportID = dRow("Item_No").ToString
					prtToday = True

					Dim tmpKeyFld As String = dRow("Data_Key_Field").ToString
					' The report's Data_Key_Field overrides the table key when picking the record
					' to show.
					If tmpKeyFld.Length > 0 Then keyFld = tmpKeyFld

					If prtToday = False Then
						Dim useTodayDate As String = gBase.CompanyUseDate
						prtToday = (useTodayDate = "1")
					End If

					If dTbl Is Nothing = False Then

						If isSingleRpt = True Then
							' The key comes from the last row read, and the table is then filtered
							' on that key. The filter text doubles single quotes, as
							' ReadDataByReportFilter does.
							keyID = dTbl.Rows(dTbl.Rows.Count - 1)(keyFld).ToString

							'need a way to filter the dTbl to get the proper record
							Dim tmpView As DataView = dTbl.DefaultView
							tmpView.RowFilter = keyFld & " = '" & keyID.Replace("'", "''") & "'"
							dTbl = tmpView.ToTable
						End If

					End If
					' Preview is forced on, and the title and record table are passed empty.
					Me.PrintPreviewReport(dTbl, layoutFile, reportTitle, reportID, True, False, False, False, fontColor, fontName, keyID, recordTableName, "", "", True, prtToday)

				End If
			End If

		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			dTbl = Nothing
			dRow = Nothing
		End Try
	End Sub

	''' <summary>
	''' Runs the named reports for one table: single-record reports first, with currentRecordKeyID,
	''' then full reports with no key. Each title runs once, for the first active report row with
	''' that title.
	''' </summary>
	Friend Sub RunReports(ByVal sngReportList As ArrayList, ByVal fullReportList As ArrayList, ByVal currentRecordKeyID As String, ByVal tableName As String, ByVal showPreview As Boolean, ByVal directExportToPDF As Boolean, ByVal exportToPDFFolder As String, ByVal sendToMailbox As Boolean, Optional ByVal showMessages As Boolean = True)
		Dim dtAll As System.Data.DataTable = Nothing
		Dim promptText As String = ""
		Dim resultsText As String = ""
		Dim i As Integer = 0
		Dim rptCount As Integer = 0
		Dim dRow As DataRow
		Dim rTitle As String
		' Nothing lists are replaced by empty ones so the count checks below work.
		If sngReportList Is Nothing Then sngReportList = New ArrayList
		If fullReportList Is Nothing Then fullReportList = New ArrayList
		Try

			If sngReportList.Count > 0 Or fullReportList.Count > 0 Then

				' A Nothing table name is treated as empty. Quotes are doubled before the name
				' goes into the filter.
				dtAll = ReadTableData(False, 0, "Menu_Table = '" & If(tableName, "").Replace("'", "''") & "' AND " & mData.FILTER_ACTIVE, _defSort)
				If dtAll IsNot Nothing Then
					'run the single reports first
					If sngReportList.Count > 0 Then
						For i = 0 To sngReportList.Count - 1

							rTitle = sngReportList.Item(i).ToString
							If rTitle.Length > 0 Then
								For Each dRow In dtAll.Rows
									If dRow("Report_Title").ToString = rTitle Then
										Dim dTbl As System.Data.DataTable = Nothing
										Dim layoutFile As String = ""
										' Single reports pass the current record key, so
										' ReadDataByReportFilter limits the query to that record.
										If Me.ReadDesignParameters(dRow, dTbl, layoutFile, 0, currentRecordKeyID) Then
											If dTbl.Rows.Count > 0 Then
												Dim fontColor As String = dRow("Default_Color").ToString
												Dim fontName As String = dRow("Default_Font").ToString
												Dim reportID As String = dRow("Item_No").ToString
												Dim prtToday As Boolean = True
												If prtToday = False Then
													Dim useTodayDate As String = gBase.CompanyUseDate
													prtToday = (useTodayDate = "1")
												End If

												' The output options are passed through unchanged,
												' and PrintPreviewReport decides between preview,
												' print, PDF and mailbox.
												Me.PrintPreviewReport(dTbl, layoutFile, rTitle, reportID, showPreview, directExportToPDF, exportToPDFFolder, sendToMailbox, fontColor, _
													   fontName, currentRecordKeyID, tableName, promptText, resultsText, showMessages, prtToday)
											End If
										Else
											If showMessages = True Then
												MessageBox.Show("There is no data for the report '" & rTitle & "'.", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
											End If
										End If
										dTbl = Nothing
										layoutFile = ""
										Exit For
									End If
								Next
							End If
						Next
					End If

					If fullReportList.Count > 0 Then
						For i = 0 To fullReportList.Count - 1
							rTitle = fullReportList.Item(i).ToString
							If rTitle.Length > 0 Then
								For Each dRow In dtAll.Rows
									If dRow("Report_Title").ToString = rTitle Then
										Dim dTbl As System.Data.DataTable = Nothing
										Dim layoutFile As String = ""
										' Full reports read every row with no record key. When no
										' data is found, only the message flag passed in controls
										' the feedback.
										If Me.ReadDesignParameters(dRow, dTbl, layoutFile, 0, "", showMessages) Then
											If dTbl.Rows.Count > 0 Then
												Dim fontColor As String = dRow("Default_Color").ToString
												Dim fontName As String = dRow("Default_Font").ToString
												Dim reportID As String = dRow("Item_No").ToString
												Dim prtToday As Boolean = True
												If prtToday = False Then
													Dim useTodayDate As String = gBase.CompanyUseDate
													prtToday = (useTodayDate = "1")
												End If
												Me.PrintPreviewReport(dTbl, layoutFile, rTitle, reportID, showPreview, directExportToPDF, exportToPDFFolder, sendToMailbox, fontColor, fontName, currentRecordKeyID, tableName, promptText, resultsText, showMessages, prtToday)
											End If
										End If
										dTbl = Nothing
										layoutFile = ""
										Exit For
									End If
								Next
							End If
						Next
					End If
				End If
			End If
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			dtAll = Nothing
		End Try
	End Sub

	''' <summary>
	''' Exports all the given reports to one PDF path in the temp folder named from the document
	''' title. Returns that path if the file exists afterwards, and an empty string otherwise.
	''' </summary>
	Friend Function WriteMultipleReportsToPDF(ByVal sngList As ArrayList, ByVal rptList As ArrayList, ByVal currentRecordKeyID As String, ByVal documentTitle As String, ByVal tableName As String, Optional ByVal showMessages As Boolean = True) As String
		Dim retVal As String = ""
		Dim filePath As String = ""
		Dim tmpDir As String = gFiles.GetTempDirectory()
		Try
			If sngList.Count > 0 Or rptList.Count > 0 Then
				If tmpDir.Length > 0 Then
					If Directory.Exists(tmpDir) = False Then Directory.CreateDirectory(tmpDir)
					If Directory.Exists(tmpDir) = True Then
						Dim tmpTitle As String = gText.CleanupFileName(documentTitle)
						filePath = tmpDir & tmpTitle & ".pdf"
						' Any earlier file with the same name is deleted first, so the existence
						' check below reflects only this run.
						If File.Exists(filePath) = True Then File.Delete(filePath)
						' The full .pdf path is passed as the export folder. PrintPreviewReport
						' treats a value ending in ".pdf" that contains a backslash as the exact
						' output file.
						Me.RunReports(sngList, rptList, currentRecordKeyID, tableName, False, True, filePath, False, False)
					End If
				End If
				If filePath.Length > 0 Then
					If File.Exists(filePath) = False Then filePath = ""
				End If
				retVal = filePath
			End If
		Catch ex As Exception
			retVal = ""
			gLogs.WriteToLog(ex, showMessages)
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Decides the PDF path, fills the email subject and file name patterns from the first data
	''' row, then hands off to the preview dialog to export, preview or print.
	''' </summary>
	Friend Sub PrintPreviewReport(ByRef dtTbl As DataTable, ByVal layoutFile As String, ByVal reportTitle As String, ByVal reportID As String, ByVal showPreview As Boolean, ByVal directExportToPDF As Boolean, ByVal exportToPDFFolder As String,
		 ByVal sendToMailbox As Boolean, ByVal fontColor As String, ByVal fontName As String, ByVal recordKeyID As String, ByVal recordTableName As String,
		 Optional ByVal queryPromptText As String = "", Optional ByVal queryResultsText As String = "", Optional ByVal showMessages As Boolean = True, Optional ByVal useTodayDate As Boolean = False)
		Dim pdfFilename As String = ""
		Dim frmPrev As New dlgRptPreview
		Try

			' Sending to the mailbox needs a file, so it forces PDF export and turns off the
			' preview.
			If sendToMailbox = True Then
				directExportToPDF = True
				showPreview = False
			End If
			If directExportToPDF = True Then
				pdfFilename = gText.CleanupFileName(reportTitle)
				If pdfFilename.Length > 0 Then
					If exportToPDFFolder.Length > 0 Then
						' There are three path cases. "C:\Reports\All.pdf" is used as is. A folder
						' such as "C:\Reports" is created if missing and gives
						' "C:\Reports\Title.pdf". No folder gives a new temp subfolder named from
						' the first 8 characters of a unique ID, holding Title.pdf.
						If exportToPDFFolder.ToLower.EndsWith(".pdf") And exportToPDFFolder.Contains("\") = True Then
							pdfFilename = exportToPDFFolder
						Else
							If Directory.Exists(exportToPDFFolder) = False Then
								Directory.CreateDirectory(exportToPDFFolder)
							End If
							If exportToPDFFolder.EndsWith("\") = False Then exportToPDFFolder = exportToPDFFolder & "\"
							pdfFilename = exportToPDFFolder & pdfFilename & ".pdf"
						End If
					Else
						Dim fName As String = Path.GetFileNameWithoutExtension(pdfFilename)
						Dim tmpDir As String = mData.CreateUniqueID()
						tmpDir = gFiles.GetTempDirectory() & tmpDir.Substring(0, 8) & "\"
						If Directory.Exists(tmpDir) = False Then Directory.CreateDirectory(tmpDir)
						pdfFilename = tmpDir & fName & ".pdf"
					End If
				End If
			End If

			'try to set title of message
			Dim emailSubject As String = ""
			Dim emailFilename As String = ""
			If dtTbl Is Nothing = False Then
				If dtTbl.Rows.Count > 0 Then
					'get subject and File pdfName templates
					' With @TITLE filled; without a row the [Field] values are left to the loop below.
					Me.ReportSubjectFilenameTemplates(Nothing, emailSubject, emailFilename, recordTableName, recordKeyID, reportTitle)

					If emailSubject.Length > 0 Or emailFilename.Length > 0 Then
						' Every column of the first row is tried against the patterns, so
						' "[CustomerName]" is replaced by that column's value, formatted by type.
						For colIdx As Integer = 0 To dtTbl.Columns.Count - 1
							Dim fldName As String = dtTbl.Columns(colIdx).ColumnName
							Dim fldType As String = dtTbl.Columns(colIdx).DataType.ToString
							Dim fldValue As String = dtTbl.Rows(0)(fldName).ToString
							If fldValue.Length > 0 Then
								'transform value
								Select Case fldType.ToLower
									' Dates become short date text. Doubles and decimals get two
									' decimals with grouping, for example 1234.5 becomes
									' "1,234.50" in a US culture. Integer types become grouped
									' whole numbers, for example 1234 becomes "1,234".
									Case "system.datetime"

										If IsDate(fldValue) Then
											fldValue = CDate(fldValue).ToShortDateString
										End If

									Case "system.double", "system.decimal", "system.float"

										If IsNumeric(fldValue) Then
											fldValue = FormatNumber(CDbl(fldValue), 2)
										End If

									Case "system.int", "system.int64", "system.int32", "system.bigint"

										If IsNumeric(fldValue) Then
											fldValue = FormatNumber(CLng(fldValue), 0)
										End If

									Case Else
										'no change
								End Select
							End If

							emailSubject = emailSubject.Replace("[" & fldName & "]", fldValue)
							emailFilename = emailFilename.Replace("[" & fldName & "]", fldValue)
						Next
					End If
				End If
			End If

			' The preview dialog receives the filled patterns for its email and save features.
			frmPrev.EMailSubjectTemplate = emailSubject
			frmPrev.EmailFileNameTemplate = emailFilename
			' The folder is reset on every call, so it reflects only the latest export.
			_lastExportFolder = ""
			If pdfFilename.Length > 0 Then _lastExportFolder = Path.GetDirectoryName(pdfFilename)
			If directExportToPDF Then
				gWait.ShowProgressBar("Please wait...creating " & reportTitle)
				frmPrev.SaveReportAsPDFFile(dtTbl, layoutFile, fontColor, fontName, pdfFilename, sendToMailbox, reportID, queryPromptText, queryResultsText)
			Else
				'not preview, print
				If showPreview Then
					frmPrev.ShowReportPrintPreview(dtTbl, layoutFile, fontColor, fontName, True, reportTitle, reportID, recordKeyID, recordTableName, queryPromptText, queryResultsText, False, useTodayDate)
				Else
					frmPrev.PrintReport(dtTbl, layoutFile, fontColor, fontName, reportID, queryPromptText, queryResultsText)
				End If
			End If
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			' The progress bar is cleared in Finally, so it closes even when export fails.
			gWait.ShowProgressBar("")
		End Try
	End Sub


#End Region

#Region "Utilities"

	''' <summary>
	''' imports/exports/deletes a template/design.xml
	''' </summary>
	''' <param name="curRow"></param>
	Friend Function ShowReportUtilities(ByRef curRow As DataRow, ByVal curFilter As String) As Boolean
		Dim retVal As Boolean = False
		Dim chosenOpt As String = ""
		Try
			' The menu is shown before the row is checked, so with no row the choice is ignored.
			chosenOpt = gDialogs.ShowListBox(_utilItems, "", "Select A Report Utility")

			If curRow Is Nothing = False Then
				Select Case chosenOpt
					Case "Import Design"
						Dim bAry() As Byte = Nothing
						' Existing bytes are passed in so ImportReportTemplate can ask before
						' replacing them.
						If curRow("Report_Template") Is DBNull.Value = False Then
							bAry = curRow("Report_Template")
						End If
						'pass in the OLD Bary and check if it has data and ask before replacing existing
						If Me.ImportReportTemplate(bAry) Then
							curRow.BeginEdit()
							curRow("Report_Template") = bAry
							curRow.EndEdit()
							' SaveDataRow returns a record number. A value above zero counts as
							' success.
							Dim newRecNo As Integer = Me.SaveDataRow(curRow, False, False, True)
							retVal = newRecNo > 0
						End If
					Case "Export Design"
						If curRow("Report_Template") Is DBNull.Value = False Then
							Dim tmpTitle As String = curRow("Report_Title").ToString()
							Dim bAry() As Byte = curRow("Report_Template")
							Me.ExportReportTemplate(bAry, tmpTitle)
							bAry = Nothing
						Else
							MessageBox.Show("There is no design template for this report.", "No Template", MessageBoxButtons.OK, MessageBoxIcon.Information)
						End If
					Case "Read Field Names"
						If curRow("Report_Template") Is DBNull.Value = False Then
							Dim tmpTitle As String = curRow("Report_Title").ToString()
							Dim bAry() As Byte = curRow("Report_Template")
							Me.ReadFieldsFromTemplate(bAry, tmpTitle)
							bAry = Nothing
						Else
							MessageBox.Show("There is no design template for this report.", "No Template", MessageBoxButtons.OK, MessageBoxIcon.Information)
						End If
					Case "Clear Design"
						If MessageBox.Show("Are you sure you want to delete the current design?", "Clear Design?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
							curRow.BeginEdit()
							curRow("Report_Template") = Nothing
							curRow.EndEdit()
							Dim newRecNo As Integer = Me.SaveDataRow(curRow, False, False, True)
							retVal = newRecNo > 0
						End If
					Case "Clear Script"
						retVal = Me.ClearScriptFromXML(curRow)
					Case "Restore Default Reports"
						If MessageBox.Show("This utility will restore the original reports, updating any that may have been modified, and preserving any new reports you've created.  Do you want to continue?", "Restore Default Reports?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
							' Restores the table's default rows. The navigator is reloaded when
							' any record was saved.
							Dim recsSaved As Integer = gResource.RestoreTableData(_tableName)
							If recsSaved > 0 Then Me.LoadNavigator(True, True)
							retVal = False
						End If
					Case Else
						'to nothing
				End Select

			End If
		Catch ex As Exception
			retVal = False
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Lets the user pick an XML file and reads its bytes into bAry. Declining the replace prompt
	''' returns False and leaves bAry unchanged.
	''' </summary>
	Private Function ImportReportTemplate(ByRef bAry() As Byte) As Boolean
		Dim retVal As Boolean = False
		Dim fName As String = gDialogs.ShowOpenDialog("Select Report Template", "*.xml")
		Dim appName As String = "CRT Report Designer"
		Try
			If fName.Length > 0 Then

				'pass in the OLD Bary and check if it has data and ask before replacing existing
				If bAry Is Nothing = False Then
					If MessageBox.Show("Do you want to replace the current template?", "Replace Template?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Function
				End If
				bAry = File.ReadAllBytes(fName)
				retVal = (bAry Is Nothing = False)

			End If
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		End Try
		Return retVal
	End Function

	''' <summary>
	''' Saves the template bytes to a user-chosen .xml file, with the report title as the suggested
	''' name. A cancelled dialog returns an empty name and nothing is written.
	''' </summary>
	Friend Sub ExportReportTemplate(ByRef bAry() As Byte, ByVal reportTitle As String)
		If bAry Is Nothing = False Then
			Try
				Dim saveFile = gDialogs.ShowSaveDialog("Save Report Template", ".xml", , reportTitle)
				If saveFile.Length > 0 Then
					File.WriteAllBytes(saveFile, bAry)
					MessageBox.Show("The file has been successfully exported.", "Template Saved", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			Catch ex As Exception
				gLogs.WriteToLog(ex)
			End Try
		End If
	End Sub

	''' <summary>
	''' Lists the data fields a template uses, both layout fields and fields named in its script.
	''' The sorted list is written to a temp text file and opened.
	''' </summary>
	Friend Sub ReadFieldsFromTemplate(ByRef bAry() As Byte, ByVal reportTitle As String)
		Dim designer As DataReports.Design.UserDesigner.EndUserDesigner = Nothing
		Dim sFields As String = ""
		Dim sScriptFields As String = ""
		Dim idx As Integer = 0
		If bAry Is Nothing = False Then
			Try

				Dim tmpPath As String = gFiles.CreateTempDirTempFile(".xml")
				If tmpPath.Length > 0 Then
					File.WriteAllBytes(tmpPath, bAry)
					If File.Exists(tmpPath) Then

						'read all fields <Field DataField="KeyID" FieldType="Currency" Value="" FieldsOffset="0,0,1,1,Right"/>
						Dim xmlText As String = File.ReadAllText(tmpPath)
						If xmlText.Length > 0 Then
							' Layout fields are found by splitting the XML on spaces. For example,
							' the token DataField="KeyID" yields KeyID.
							Dim fArray() As String = xmlText.Split(" ")
							For Each fld As String In fArray
								If fld.StartsWith("DataField=") Then
									Dim tmpFld As String = fld.Replace("DataField=", "")
									tmpFld = tmpFld.Replace("""", "")
									tmpFld = tmpFld.Trim
									If tmpFld.Length > 0 Then sFields = sFields & tmpFld & "|"
								End If
							Next
							fArray = Nothing

							'read all fields from script

							'this is the report designer control itself
							designer = New DataReports.Design.UserDesigner.EndUserDesigner
							' The script is not in plain attributes, so the template is loaded
							' into a designer control and its report's Script property is read.
							designer.LoadLayout(tmpPath)

							xmlText = CType(designer.Report, dbATReport).Script
							If xmlText.Length > 0 Then
								' Line breaks and tabs become spaces so that each
								' "_Report.Fields(" call starts a token.
								xmlText = xmlText.Replace(vbCrLf, " ")
								xmlText = xmlText.Replace(vbTab, " ")
								Dim sArray() As String = xmlText.Split(" ")
								Dim inChar As String = ""
								For Each scpt As String In sArray
									If scpt.Length > 0 Then
										' The field name is the text between the first two double
										' quotes in the token. For example,
										' _Report.Fields("Amount").Value yields Amount. The prefix
										' match ignores case.
										If scpt.ToUpper.StartsWith("_REPORT.FIELDS(") Then
											Dim scriptFld As String = ""
											Dim quoteLoop As Boolean = False
											For idx = 0 To scpt.Length - 1
												inChar = scpt.Substring(idx, 1)
												If inChar = """" Then
													If quoteLoop = True Then
														Exit For
													Else
														quoteLoop = True
													End If
												Else
													If quoteLoop = True Then
														scriptFld = scriptFld & inChar
													End If
												End If
											Next
											scriptFld = scriptFld.Trim()
											' Placeholder names from the sample scripts are
											' skipped.
											If scriptFld = "MyDateFld" OrElse scriptFld = "MyTextFld" OrElse scriptFld = "field_name" Then Continue For
											If scriptFld.Length > 0 Then sScriptFields = sScriptFields & scriptFld & "|"
										End If
									End If
								Next
								sArray = Nothing
							End If

							' Stray pipes are trimmed and doubled pipes collapsed, then the names
							' are sorted and a header and dashed line are added in front.
							If sFields.Length > 0 Then
								sFields = sFields.TrimStart("|")
								sFields = sFields.TrimEnd("|")
								sFields = sFields.Replace("||", "|")
								sFields = sFields.Replace("||", "|")
								fArray = sFields.Split("|")
								Array.Sort(fArray)
								sFields = String.Join("|", fArray)
								sFields = "Layout Fields|---------------|" & sFields
								fArray = Nothing
							End If

							If sScriptFields.Length > 0 Then
								sScriptFields = sScriptFields.TrimStart("|")
								sScriptFields = sScriptFields.TrimEnd("|")
								sScriptFields = sScriptFields.Replace("||", "|")
								sScriptFields = sScriptFields.Replace("||", "|")
								fArray = sScriptFields.Split("|")
								'sort the array
								Array.Sort(fArray)
								sScriptFields = String.Join("|", fArray)
								sScriptFields = "Script Fields|---------------|" & sScriptFields
								fArray = Nothing
							End If

							If sFields.Length > 0 Or sScriptFields.Length > 0 Then
								' The "||" join leaves a blank line between the layout section and
								' the script section once the text is split into lines.
								sFields = sFields & "||" & sScriptFields
								fArray = sFields.Split("|")
								tmpPath = gFiles.CreateTempDirTempFile(".txt")
								File.WriteAllLines(tmpPath, fArray)
								If File.Exists(tmpPath) Then gFiles.LaunchFile(tmpPath)
								fArray = Nothing
							End If

						End If
					End If

				End If
			Catch ex As Exception
				gLogs.WriteToLog(ex)
			Finally
				' The designer control is disposed in Finally, whether or not reading failed.
				If designer IsNot Nothing Then
					designer.Dispose()
					designer = Nothing
				End If
			End Try
		End If
	End Sub

	''' <summary>
	''' Removes the script from a template by emptying the last Script attribute in the XML. The new
	''' bytes are put into the row but not saved.
	''' </summary>
	Friend Function ClearScriptFromXML(ByRef curRow As DataRow) As Boolean
		Dim retVal As Boolean = False
		Dim tmpFileName As String = gFiles.CreateTempDirTempFile(".xml")
		Dim tmpText As String = ""
		Dim tmpTemplate() As Byte = Nothing
		Dim scrptTxt As String = ""
		Dim substTxt As String = ""
		Try
			If curRow("Report_Template") Is Nothing = False Then
				If curRow("Report_Template") Is DBNull.Value = False Then
					If MessageBox.Show("Do you want to clear all scripts from this Design?  NOTE: You should only do so if you are not able to open it in the Designer.", "Clear Scripts?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
						tmpTemplate = curRow("Report_Template")
						File.WriteAllBytes(tmpFileName, tmpTemplate)
						tmpText = File.ReadAllText(tmpFileName)
						If tmpText.Contains("Script=") Then

							' The text before the last " Script=" is kept, and from the following
							' "/>" onward. For example, <Report A="1" Script="x"/> becomes <Report
							' A="1" Script=""/>. Any other attributes between Script and "/>" are
							' dropped with it.
							scrptTxt = tmpText.Substring(0, tmpText.LastIndexOf(" Script="))
							substTxt = tmpText.Replace(scrptTxt, "")
							scrptTxt = scrptTxt & " Script="
							substTxt = substTxt.Substring(substTxt.IndexOf("/>"))
							tmpText = scrptTxt & """""" & substTxt
							' The edited text goes to a new temp file and is read back as bytes
							' for the row.
							tmpFileName = gFiles.CreateTempDirTempFile(".xml")
							File.WriteAllText(tmpFileName, tmpText)
							If File.Exists(tmpFileName) Then
								tmpTemplate = File.ReadAllBytes(tmpFileName)
								curRow.BeginEdit()
								curRow("Report_Template") = tmpTemplate
								curRow.EndEdit()
								MessageBox.Show("The Scripts have been cleared from the Design.", "Update Complete")
								retVal = True
							End If
						End If
					End If
				End If
			End If
		Catch ex As Exception
			retVal = False
			gLogs.WriteToLog(ex)
		Finally
			If tmpTemplate Is Nothing = False Then tmpTemplate = Nothing
		End Try
		Return retVal
	End Function

#End Region

#Region "Batch Reporting"
	''' <summary>
	''' Makes one PDF per row of a driving query chosen in the batch dialog, filtering the report's
	''' query by that row's values. New files are copied or merged into the output folder. A history
	''' file lists the rows already done so later runs skip them.
	''' </summary>
	Friend Sub BatchPrintReport(ByVal reportKeyID As String, Optional ByVal showMessages As Boolean = True)
		Dim dbCnnStr As String = mData.CurrentConnectionString
		Dim dbType As String = ""
		Dim dtTbl As DataTable = Nothing
		Dim appendDateEnabled As Boolean = False
		Dim prependDateEnabled As Boolean = False
		Dim dupFolder As String = ""
		Dim aryExisting() As String = Nothing
		Dim dupCheckEnabled As Boolean = False
		Dim prtLayout As String = ""
		Dim outputFolder As String = ""
		Dim outputTemp As String = ""
		Dim outputFldr As String = ""
		Dim defaultFontColor As String = ""
		Dim defaultFont As String = ""
		Dim reportTitle As String = ""
		Dim expFileNameFld As String = ""
		Dim expFileNameDupCheckQuery As String = ""
		Dim expFileNameDupCheckFile As String = ""
		Dim query As String = ""
		Dim expFileNameDupCheckTableName As String = ""
		Dim fldList As String = ""
		Dim ignoreList As New List(Of String)
		Dim ignoreFile As String = ""
		Dim ignoreFilePath As String = ""
		Dim datePrefix As String = ""
		Dim tempFilesCreated As Integer = 0
		Dim start As DateTime = Nothing
		Dim row As Integer = 0
		Dim col As Integer = 0

		Try
			Dim dRow As DataRow = Me.ReadDataRow(reportKeyID)
			If dRow Is Nothing = False Then
				Dim useCnn As String = dRow("Use_Current_Connection").ToString
				' A report with its own connection uses it, otherwise the current one is used. An
				' empty connection ends the batch silently.
				If useCnn = "No" Then dbCnnStr = dRow("Data_Source_Connection").ToString
				If dbCnnStr.Length = 0 Then Exit Sub
				dbType = mData.DatabaseTypeFromConnectionString(dbCnnStr)

				Select Case dbType
					' Only Access, SQL Server, SQL Express and SQLite sources are accepted. An
					' unknown type ends the batch.
					Case mData.FileTypeAccess, mData.FileTypeSQL, mData.FileTypeSQLEXP, mData.FileTypeSQLite

					Case ""
						Exit Sub
					Case Else
						If showMessages = True Then
							Dim tmpPrompt As String = "The data source type, " & dbType & ", is not compatible for this utility."
							If gApp.IsMultiSourceApplication Then
								tmpPrompt = tmpPrompt & " Use Designer To import the data into a temporary table in an Access or SQL database, then redirect the report query to that data table."
							Else
								tmpPrompt = tmpPrompt & " Please contact support for assistance."
							End If
							MessageBox.Show(tmpPrompt, "Incompatible Data Source", MessageBoxButtons.OK, MessageBoxIcon.Information)
							Exit Sub
						End If
				End Select

				reportTitle = dRow("Report_Title").ToString
				Dim mainQry As String = dRow("Data_Query").ToString
				Dim calcQry As String = dRow("Data_Query_Calc").ToString
				Dim aryFldNames() As String = Nothing
				If mainQry.Length > 0 Then
					If calcQry.Length > 0 Then mainQry = mData.InsertCalculatedFields(mainQry, calcQry)
					' The dialog is offered field names from the full query, including the
					' calculated fields.
					aryFldNames = mData.ReadFieldNamesFromQuery(mainQry)
				End If
				Dim dlg As New dlgReportBatch
				' The dialog fills in the output folder, the file name pattern, the date options,
				' the driving query, the duplicate folder and the history file. An empty folder
				' means the user cancelled.
				If dlg.SelectBatchPDFOptions(outputFolder, expFileNameFld, appendDateEnabled, prependDateEnabled, expFileNameDupCheckQuery, dupFolder, expFileNameDupCheckFile, reportTitle, aryFldNames, reportKeyID) = False Then outputFolder = ""
				aryFldNames = Nothing
				dlg = Nothing
				If outputFolder.Length = 0 Then Exit Sub

				' PDFs are first written to a temp subfolder of the output folder, which is
				' emptied in Finally.
				outputTemp = outputFolder & "temp\"
				If Directory.Exists(outputTemp) = False Then Directory.CreateDirectory(outputTemp)
				' Without a history file, a new one named from the current time is made in the
				' output folder. An existing file's lines, except the "***" status lines, are
				' loaded as already-done rows.
				If expFileNameDupCheckFile.Length = 0 Then
					Dim historyName As String = gText.CleanupFileName("ReportList_" & Date.Now.ToString)
					expFileNameDupCheckFile = outputFolder & historyName & ".txt"
				Else
					If File.Exists(expFileNameDupCheckFile) Then
						Dim aryTmp() As String = File.ReadAllLines(expFileNameDupCheckFile)
						If aryTmp Is Nothing = False Then
							For row = 0 To aryTmp.GetUpperBound(0)
								If aryTmp(row).Length > 0 Then
									If aryTmp(row).StartsWith("***") = False Then
										ignoreList.Add(aryTmp(row))
									End If
								End If
							Next
							aryTmp = Nothing
						End If
					End If
				End If

				If dRow Is Nothing = False Then

					defaultFontColor = dRow("Default_Color").ToString
					defaultFont = dRow("Default_Font").ToString

					'get the printing layout
					prtLayout = Me.WriteOutLayoutFile(dRow, reportTitle)
					' Without a layout there is nothing to print, so the batch stops before any
					' query runs.
					If prtLayout.Length = 0 Then
						If showMessages = True Then
							MessageBox.Show("Cannot export the Layout file for " & reportTitle & ".", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
						End If
						Exit Sub
					End If

					'read duplicate file list
					If dupFolder.Length > 0 Then
						' Duplicate checking is on only when the duplicate folder holds at least
						' one PDF.
						aryExisting = Directory.GetFiles(dupFolder, "*.pdf")
						dupCheckEnabled = (aryExisting Is Nothing = False)
						If dupCheckEnabled Then dupCheckEnabled = (aryExisting.Length > 0)
						If dupCheckEnabled Then Array.Sort(aryExisting)
					End If

					gWait.ShowProgressBar("Loading Duplicate Checking List...")
					' The driving query returns one row per document. Its column values become
					' both the history entry and the filter.
					Dim dTempTbl As DataTable = gData.ReadDataTable(dbCnnStr, expFileNameDupCheckQuery)
					If dTempTbl Is Nothing = False Then
						If dTempTbl.Rows.Count > 0 Then

							If showMessages = True Then
								gWait.ShowProgressBar("")
								If MessageBox.Show("There are " & dTempTbl.Rows.Count.ToString & " reports available. Do you want you continue?", "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
									Exit Sub
								End If
							End If

							gWait.ShowProgressBar("Creating Metadata...")
							' The driving query's table name is passed later as the record table
							' for the file name patterns.
							expFileNameDupCheckTableName = mData.ReadTableNameFromQuery(expFileNameDupCheckQuery)
							ignoreFile = ""

							'create metadata = (fldName,fldType,fldValue, fldText)
							Dim fNames() As String = Nothing
							Dim fTypes() As String = Nothing
							ReDim fNames(dTempTbl.Columns.Count - 1)
							ReDim fTypes(dTempTbl.Columns.Count - 1)
							' ignoreFile becomes a pattern of every column in brackets, such as
							' "[CustID][InvDate]". Filling it per row gives the text stored in the
							' history file.
							For col = 0 To dTempTbl.Columns.Count - 1
								fNames(col) = dTempTbl.Columns(col).ColumnName
								Dim dType As String = dTempTbl.Columns(col).DataType.ToString
								fTypes(col) = mData.TranslateSystemTypeToCustom(dType, True)
								ignoreFile = ignoreFile & "[" & fNames(col) & "]"
							Next

							start = Date.Now
							' A start marker line goes into the history file. The start time is
							' also used for the total run time.
							File.AppendAllText(expFileNameDupCheckFile, vbCrLf & "***Batch File Started: " & start.ToString & vbCrLf & "***" & StrDup(60, "-") & vbCrLf)

							If appendDateEnabled = True Or prependDateEnabled = True Then
								Dim tmpDate As Date = Date.Today
								' datePrefix is today's date as yyyy_MM_dd. With appendDateEnabled it
								' becomes a suffix ("Name_yyyy_MM_dd.pdf"), and with prependDateEnabled a
								' prefix ("yyyy_MM_dd_Name.pdf"). appendDateEnabled wins when both are
								' set.
								datePrefix = tmpDate.Year.ToString & "_" & tmpDate.Month.ToString.PadLeft(2, "0") & "_" & tmpDate.Day.ToString.PadLeft(2, "0")
								If appendDateEnabled = True Then
									datePrefix = "_" & datePrefix
								Else
									datePrefix = datePrefix & "_"
								End If
							End If

							For row = 0 To dTempTbl.Rows.Count - 1
								Dim qryHistName As String = gCalcs.ReplaceFieldNamesWithValues(dTempTbl.Rows(row), fNames, fTypes, ignoreFile)

								' Rows whose history text is already known are skipped and logged
								' as DUPLICATE. The text is added at once, so repeated rows in the
								' same run are skipped too.
								If ignoreList.Contains(qryHistName) = False Then

									'save this record row name to the HISTORY FILE
									gWait.ShowProgressBar("Processing " & qryHistName & "...")
									ignoreList.Add(qryHistName)
									File.AppendAllText(expFileNameDupCheckFile, qryHistName & vbCrLf)

									'read the where clause by row
									query = ""
									' Each column becomes "Name = value" joined with AND. Dates
									' are quoted with # for Access and single quotes otherwise,
									' and an empty type code gives quoted text with doubled
									' quotes. For example, "CustID = 'C1' AND InvDate = #...#".
									For fldIdx = 0 To fNames.GetUpperBound(0)
										Dim fldVal As String = dTempTbl.Rows(row)(fNames(fldIdx)).ToString
										Select Case fTypes(fldIdx)
											Case "d", "dt"
												fldVal = gText.FormatDisplayText(fldVal, fTypes(fldIdx))
												If fldVal.Length > 0 Then
													If dbType = mData.FileTypeAccess Then
														fldVal = "#" & fldVal & "#"
													Else
														fldVal = "'" & fldVal & "'"
													End If
												End If
											Case ""
												fldVal = "'" & fldVal.Replace("'", "''") & "'"
											Case Else
												fldVal = gText.FormatDisplayText(fldVal, fTypes(fldIdx))
										End Select
										query = query & fNames(fldIdx) & " = " & fldVal & " AND "
									Next
									query = query.Trim
									' The trailing "AND" is cut off after trimming.
									If query.EndsWith("AND") Then query = query.Substring(0, query.Length - 3)
									query = query.Trim

									gWait.ShowProgressBar("Reading Data for " & qryHistName)
									' The row filter is passed as the extra filter, so the
									' report's own WHERE logic, calculated fields and security
									' still apply.
									dtTbl = ReadDataByReportFilter(dRow, 0, "", query, False, False)
									If dtTbl Is Nothing = False Then
										If dtTbl.Rows.Count > 0 Then


											' The temp PDF name is the first 12 characters of a
											' unique ID, so rows never collide in the temp folder.
											Dim exportFileName As String = mData.CreateUniqueID()
											exportFileName = exportFileName.Substring(0, 12)
											exportFileName = (outputTemp & exportFileName & ".pdf")

											gWait.ShowProgressBar("Printing " & qryHistName)
											PrintPreviewReport(dtTbl, prtLayout, reportTitle, "", False, True, exportFileName, False, defaultFontColor, defaultFont, "", expFileNameDupCheckTableName, "", "", False)
											' The pause after printing gives the exported file
											' time to appear before its existence is checked.
											gUtils.WaitASec(5)

											'CREATE A COPY OF THE PDF TO THE MAIN USER DIRECTORY
											If File.Exists(exportFileName) Then

												Dim appendList As Boolean = False
												outputFldr = ""
												Dim tmpTitle As String = expFileNameFld
												' A name pattern with brackets is filled from the
												' row. Plain text is used as the name for every row.
												If tmpTitle.Contains("[") Then
													appendList = True
													tmpTitle = gCalcs.ReplaceFieldNamesWithValues(dTempTbl.Rows(row), fNames, fTypes, expFileNameFld)
												End If
												tmpTitle = gText.CleanupFileName(tmpTitle)
												If appendDateEnabled Then

													outputFldr = outputFolder & tmpTitle & datePrefix & ".pdf"

												ElseIf prependDateEnabled Then

													outputFldr = outputFolder & datePrefix & tmpTitle & ".pdf"

												Else

													If appendList = True Then
														outputFldr = outputFolder & tmpTitle & ".pdf"
													Else
														' Without a pattern or date, a taken name gets a
														' number. For example, if Report.pdf exists the next
														' one is Report_1000001.pdf, then
														' Report_1000002.pdf.
														Dim dupIdx As Integer = 1000000
														Dim dupAppend As String = ""
														outputFldr = outputFolder & tmpTitle & dupAppend & ".pdf"
														Do Until File.Exists(outputFldr) = False
															dupIdx = dupIdx + 1
															dupAppend = "_" & dupIdx.ToString
															outputFldr = outputFolder & tmpTitle & dupAppend & ".pdf"
														Loop
													End If

												End If

												'If report already exists, then add to list and pass to combiner
												If dupCheckEnabled Then
													' The new PDF goes first, followed by any PDF of
													' the same file name in the duplicate folder, and
													' they are combined into outputFldr.
													Dim aryList As New ArrayList
													' The new PDF is listed first, followed by any PDF
													' in the duplicate folder with the same file name,
													' compared without regard to case. They are combined
													' into outputFldr.
													aryList.Add(exportFileName)
													For fIdx = 0 To aryExisting.GetUpperBound(0)
														If String.Compare(Path.GetFileName(aryExisting(fIdx)), Path.GetFileName(outputFldr), True) = 0 Then aryList.Add(aryExisting(fIdx))
													Next

													If gPDFUtils.CombineFiles(aryList, outputFldr) Then

													End If

													aryList = Nothing

												Else
													'bypass and create a new file
													File.Copy(exportFileName, outputFldr, True)

													' Only direct copies are counted in the summary
													' total.
													If File.Exists(outputFldr) Then
														tempFilesCreated = tempFilesCreated + 1
													End If

												End If

											End If
											gWait.ShowProgressBar("System Pause...")
											gUtils.WaitASec(5)
										End If
									End If
								Else
									File.AppendAllText(expFileNameDupCheckFile, "***DUPLICATE: " & qryHistName & vbCrLf)
								End If
							Next

							fNames = Nothing
							fTypes = Nothing
						End If
						dTempTbl = Nothing
					End If
				End If
				dRow = Nothing
			End If
			gWait.ShowProgressBar("")
			Dim EndTime As DateTime = Date.Now
			' The summary gives the copy count, the end time and the minutes since start. It is
			' appended to the history file and written to the log.
			Dim msgSum As String = "***" & FormatNumber(tempFilesCreated, 0) & " Reports saved to " & outputFolder & "." & vbCrLf & vbCrLf
			msgSum = msgSum & "***" & StrDup(60, "-") & vbCrLf & "***Batch File Processing Ended: " & EndTime.ToString & vbCrLf & "***Processing Time: " & CStr(DateDiff(DateInterval.Minute, start, EndTime)) & " Minutes" & vbCrLf & "***" & StrDup(60, "-")
			If expFileNameDupCheckFile.Length > 0 Then
				File.AppendAllText(expFileNameDupCheckFile, msgSum)
			End If
			gLogs.WriteErrorLog(msgSum,, showMessages)
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			gWait.ShowProgressBar("")
			' The temp PDFs are removed even when the batch fails part way.
			If outputTemp.Length > 0 Then
				If Directory.Exists(outputTemp) Then gFiles.DeleteDirectoryContents(outputTemp)
			End If


			If dtTbl Is Nothing = False Then
				dtTbl = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' Returns filePath with a date added to the file name before the extension. Without a format
	''' the date is yyyy_MM_dd, for example Inv.pdf becomes Inv_yyyy_MM_dd.pdf when appending or
	''' yyyy_MM_dd_Inv.pdf when prepending. Text that is not a date leaves the path unchanged.
	''' </summary>
	Private Function FileAppendPrependDate(ByVal dateText As String, ByVal filePath As String, ByVal appendDate As Boolean, Optional ByVal dateFormat As String = "") As String
		Dim retVal As String = filePath
		Dim fileExtension As String = Path.GetExtension(filePath)
		Dim fPath As String = Path.GetDirectoryName(filePath)
		Dim fName As String = Path.GetFileNameWithoutExtension(filePath)
		Try
			If IsDate(dateText) Then
				Dim tmpDate As Date = CDate(dateText)
				If dateFormat.Length = 0 Then
					dateText = tmpDate.Year.ToString & "_" & tmpDate.Month.ToString.PadLeft(2, "0") & "_" & tmpDate.Day.ToString.PadLeft(2, "0")
				Else
					dateText = Format(tmpDate, dateFormat)
				End If
				filePath = ""
				If fPath.EndsWith("\") = False Then fPath = fPath & "\"
				If appendDate = True Then
					filePath = fName & "_" & dateText
				Else
					filePath = dateText & "_" & fName
				End If
				retVal = fPath & filePath & fileExtension
			End If
		Catch ex As Exception
			gLogs.WriteToLog(ex, False)
		End Try
		Return retVal
	End Function

#End Region

#Region "EmailSubject & FileName Template"

	''' <summary>
	''' The email subject pattern saved in the user preferences for this table. On error an empty
	''' string is returned.
	''' </summary>
	Friend Function EmailSubjectTemplate(ByVal tableName As String) As String
		Dim tmpText As String = ""
		Try
			tmpText = gPrefs.UserPrefRead(tableName, _sectionKeyEmailTemplate)
		Catch ex As Exception
			tmpText = ""
			gLogs.WriteToLog(ex, False)
		End Try
		Return tmpText
	End Function
	''' <summary>
	''' The document file name pattern saved in the user preferences for this table.
	''' </summary>
	Friend Function ReportFilenameTemplate(ByVal tableName As String) As String
		Dim tmpText As String = ""
		Try
			tmpText = gPrefs.UserPrefRead(tableName, _sectionKeyDocumentTemplate)
		Catch ex As Exception
			tmpText = ""
			gLogs.WriteToLog(ex, False)
		End Try
		Return tmpText
	End Function
	''' <summary>
	''' Opens the text builder on the subject preference key. The builder is given the row, field
	''' names and types to build the pattern.
	''' </summary>
	Friend Sub EditEmailSubjectTemplate(ByRef curRow As DataRow, ByVal tableName As String, ByVal fieldNames As String, ByVal fieldTypes As String)
		Dim frmTemplate As New dlgTextBuilder
		Try
			frmTemplate.ShowTextBuilder(curRow, fieldNames, fieldTypes, tableName, _sectionKeyEmailTemplate, "Edit Email Subject Template")
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			frmTemplate = Nothing
		End Try
	End Sub
	''' <summary>
	''' Same as the subject editor, but stores under the document name key.
	''' </summary>
	Friend Sub EditEmailFileNameTemplate(ByRef curRow As DataRow, ByVal tableName As String, ByVal fieldNames As String, ByVal fieldTypes As String)
		Dim frmTemplate As New dlgTextBuilder
		Try
			frmTemplate.ShowTextBuilder(curRow, fieldNames, fieldTypes, tableName, _sectionKeyDocumentTemplate, "Edit Email Document Name Template")
		Catch ex As Exception
			gLogs.WriteToLog(ex)
		Finally
			frmTemplate = Nothing
		End Try
	End Sub
	Friend Sub ReportSubjectFilenameTemplates(ByRef curRow As DataRow, ByRef emailSubjectTemplate As String, ByRef filenameTemplate As String, ByVal tableName As String, ByVal currentKeyID As String, ByVal reportTitle As String)
		Dim idx As Integer = 0
		Try

			'email subject
			Dim tmpText As String = gPrefs.UserPrefRead(tableName, _sectionKeyEmailTemplate)
			If tmpText.Length > 0 Then
				' Field replacement needs both brackets and a row. With a Nothing row the brackets
				' are left for the caller to fill, as PrintPreviewReport does.
				If tmpText.Contains("[") And tmpText.Contains("]") Then
					If curRow Is Nothing = False Then
						Dim fldNames(curRow.Table.Columns.Count - 1) As String
						For idx = 0 To curRow.Table.Columns.Count - 1
							fldNames(idx) = curRow.Table.Columns(idx).ColumnName
						Next
						tmpText = gCalcs.ReplaceFieldNamesWithValues(curRow, fldNames, Nothing, tmpText)
						fldNames = Nothing
					End If
				End If
			End If
			If tmpText.Contains("@TITLE") Then tmpText = tmpText.Replace("@TITLE", reportTitle)
			emailSubjectTemplate = tmpText

			'filename
			tmpText = gPrefs.UserPrefRead(tableName, _sectionKeyDocumentTemplate)
			If tmpText.Length > 0 Then
				If tmpText.Contains("[") And tmpText.Contains("]") Then
					If curRow Is Nothing = False Then
						Dim fldNames(curRow.Table.Columns.Count - 1) As String
						For idx = 0 To curRow.Table.Columns.Count - 1
							fldNames(idx) = curRow.Table.Columns(idx).ColumnName
						Next
						tmpText = gCalcs.ReplaceFieldNamesWithValues(curRow, fldNames, Nothing, tmpText)
						fldNames = Nothing
					End If
				End If
			End If
			If tmpText.Contains("@TITLE") Then
				'remove KeyFld text if present 
				If reportTitle.Contains("(") Then
					' For the file name, the title's last bracketed suffix is removed. For
					' example, "Invoice (12)" has "(" at 8, Substring(0, 7) gives "Invoice", and
					' the file name gets "Invoice".
					Dim tmpIdx As Integer = reportTitle.LastIndexOf("(")
					reportTitle = reportTitle.Substring(0, tmpIdx - 1).Trim
				End If
				tmpText = tmpText.Replace("@TITLE", reportTitle)
			End If
			filenameTemplate = tmpText

		Catch ex As Exception
			emailSubjectTemplate = ""
			filenameTemplate = ""
			gLogs.WriteToLog(ex)
		End Try
	End Sub

#End Region

End Class
