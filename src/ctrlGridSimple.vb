' Shows a read-only copy of a DataTable in a grid built in code and passes a double-clicked row
' back to the host. InitializeSimpleGrid creates the grid once and raises _ReloadGrid.
' LoadDataTable binds a copy of a table and applies pipe-delimited headers by position. A double
' click finds the row of that copy whose KeyID matches the current grid row and raises
' _OpenDataRow with it. CloseSimpleGrid disposes the grid, and the next InitializeSimpleGrid
' builds a new one.
Partial Class ctrlGridSimple

    ''' <summary>
    ''' The row comes from the private copy _dtTbl, not from the caller's table.
    ''' </summary>
    Friend Event _OpenDataRow(ByRef dRow As DataRow)
    Friend Event _ReloadGrid()

    ''' <summary>
    ''' Private copy of the last loaded table; EditSelectedRow searches it, so a change made through
    ''' _OpenDataRow touches this copy, not the caller's table.
    ''' </summary>
    Private _dtTbl As DataTable = Nothing
    ''' <summary>
    ''' True only after LoadDataTable finishes without an exception; CloseSimpleGrid resets it.
    ''' </summary>
    Private _isLoaded As Boolean = False

    ''' <summary>
    ''' Read from preferences when the control is created; SetupDataGrid applies it to the selection
    ''' style.
    ''' </summary>
    Private _selectionBackClrDefault As Color = gPrefs.PrefGridSelectionColor
    Private _selectionBackClr As Color = _selectionBackClrDefault
    Private _selectionForeClr As Color = Color.Black


#Region "Loading Control"

    ''' <summary>
    ''' Builds the grid if needed, then asks the host to load data through _ReloadGrid. Any
    ''' exception here is logged without a message.
    ''' </summary>
    Friend Sub InitializeSimpleGrid()
        Try
            SetupDataGrid()
            RaiseEvent _ReloadGrid()
        Catch ex As Exception
            gLogs.WriteToLog(ex, False, "")
        End Try
    End Sub

    Friend Sub CloseSimpleGrid()
        On Error Resume Next
        _isLoaded = False
        _dtTbl = Nothing
        ' Setting DataGridView1 to Nothing makes SetupDataGrid build a new grid on the next
        ' InitializeSimpleGrid.
        If DataGridView1 IsNot Nothing Then
            Me.Controls.Remove(DataGridView1)
            DataGridView1.Dispose()
            DataGridView1 = Nothing
        End If
    End Sub

#End Region


#Region "Loading Data Into Grid"

    ''' <summary>
    ''' Called by external module to load a data table into this grid
    ''' </summary>
    ''' <param name="dtTbl">anticipated field names must pipe-delimit (ex. Col1Nm|Col2Nm|...) 
    ''' and be contained in datatable
    ''' </param>
    ''' <param name="columnHdrs">specific column headers to use for this object (pipe-delim)</param>
    ''' <remarks></remarks>
    Friend Sub LoadDataTable(ByRef dtTbl As DataTable, columnHdrs As String)
        ' Entries map to grid columns by position and an empty entry hides its column; e.g.
        ' "|Name|Date" hides column 0, titles columns 1 and 2, and makes column 2 fill the
        ' remaining width.
        Dim headerTexts As String() = columnHdrs.Split("|")
        Dim colIdx As Int32 = 0
        Try
            Me.Cursor = Cursors.WaitCursor
            _isLoaded = False
            _dtTbl = Nothing
            If dtTbl IsNot Nothing Then
                ' Because the grid binds to a copy, later changes to the caller's table are not
                ' shown.
                _dtTbl = dtTbl.Copy
            End If

            With DataGridView1
                .DefaultCellStyle.WrapMode = DataGridViewTriState.False
                .SuspendLayout()
                If _dtTbl IsNot Nothing Then
                    Dim dvFlds As DataView = _dtTbl.DefaultView
                    ' Columns are generated from the table only at binding, then generation is
                    ' switched off; the header settings below apply to these generated columns.
                    .AutoGenerateColumns = True
                    .DataSource = dvFlds
                    .AutoGenerateColumns = False
                    ' A table with one column or none is unbound instead of shown.
                    If .Columns.Count > 1 Then
                        ' The header string must not have more entries than the grid has columns;
                        ' an index past the last column throws, and the Catch logs it.
                        For colIdx = 0 To headerTexts.GetUpperBound(0)
                            Dim headerText As String = headerTexts(colIdx)
                            If headerText.Length = 0 Then
                                .Columns(colIdx).Visible = False
                            Else
                                .Columns(colIdx).HeaderText = headerText
                                .Columns(colIdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                            End If
                        Next
                        ' After the loop colIdx equals the number of header entries, so colIdx - 1 is
                        ' the column of the last entry, which fills the remaining width.
                        .Columns(colIdx - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    Else
                        DataGridView1.DataSource = Nothing
                    End If
                End If
                .ResumeLayout()
                .Refresh()
            End With

            ' Not reached if anything above throws, so _isLoaded stays False.
            _isLoaded = True

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            ' The cursor is restored whether or not loading succeeded.
            Me.Cursor = Cursors.Default
            Erase headerTexts
        End Try
    End Sub

#End Region

#Region "SetupDataGrid"

    Private Sub SetupDataGrid()
        Try
            ' The grid is built only once; later calls leave the existing grid and its settings
            ' alone.
            If DataGridView1 Is Nothing Then

                DataGridView1 = New DataGridView
                Me.Controls.Add(DataGridView1)

                Dim dgvType As Type = DataGridView1.[GetType]()
                ' DoubleBuffered is not public on DataGridView, so it is set through reflection.
                Dim pi As Reflection.PropertyInfo = dgvType.GetProperty("DoubleBuffered",
                                                                        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                pi.SetValue(DataGridView1, True, Nothing)

                With DataGridView1
                    .Location = New Point(3, 3)
                    ' Ten pixels smaller than the control and anchored on all sides, so it resizes
                    ' with the control.
                    .Width = Me.Width - 10
                    .Height = Me.Height - 10
                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
                    .Visible = True
                    .ReadOnly = True
                    .EnableHeadersVisualStyles = False
                    .DataBindings.DefaultDataSourceUpdateMode = DataSourceUpdateMode.Never
                    .VirtualMode = True
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToOrderColumns = False
                    .AllowUserToResizeColumns = True
                    .AllowUserToResizeRows = False
                    .AutoGenerateColumns = True
                    .CellBorderStyle = DataGridViewCellBorderStyle.Sunken
                    .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
                    .ScrollBars = ScrollBars.Both
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    ' Cells can't be edited by the user; a double click opens the row through
                    ' _OpenDataRow.
                    .EditMode = DataGridViewEditMode.EditProgrammatically
                    .MultiSelect = True
                    .Enabled = True
                    .ColumnHeadersVisible = True
                    .RowHeadersVisible = False
                    .Columns.Clear()

                    .DefaultCellStyle.WrapMode = DataGridViewTriState.False

                    .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                    .DefaultCellStyle.Font = New Font("Arial", 9, FontStyle.Regular)
                    .ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 9, FontStyle.Regular)

                    .DefaultCellStyle.ForeColor = Color.Black
                    .DefaultCellStyle.BackColor = Color.White
                    ' Selection colours come from the fields, which are set from preferences when
                    ' the control is created.
                    .DefaultCellStyle.SelectionBackColor = _selectionBackClr
                    .DefaultCellStyle.SelectionForeColor = _selectionForeClr

                    .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                    .AlternatingRowsDefaultCellStyle.ForeColor = Color.Black

                    .BackgroundColor = gPrefs.PrefFormBackColor
                    .Visible = True

                End With
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

#End Region

#Region "Grid Items"

    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        EditSelectedRow()
    End Sub

    Private Sub EditSelectedRow()
        Try
            With DataGridView1
                If .Rows.Count = 0 Then Exit Sub
                If .CurrentCell IsNot Nothing Then
                    ' Needs a KeyID column in both the grid and _dtTbl; without one an exception
                    ' is logged and nothing opens.
                    Dim keyColIdx As Int32 = .Columns("KeyID").Index
                    ' KeyID values are compared as text, and only the first matching row is
                    ' raised.
                    Dim sKeyID As String = .CurrentRow.Cells(keyColIdx).Value.ToString
                    ' A blank key opens nothing.
                    If sKeyID.Length > 0 Then
                        For Each myRow As DataRow In _dtTbl.Rows
                            If myRow("KeyID").ToString = sKeyID Then
                                RaiseEvent _OpenDataRow(myRow)
                                Exit For
                            End If
                        Next
                    End If
                End If
            End With
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

#End Region

End Class
