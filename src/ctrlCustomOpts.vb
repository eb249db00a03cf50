''' <summary>
''' The Setup Wizard's form editor: one row per field of the chosen form with its label and
''' visibility.
''' </summary>
Friend Class ctrlCustomOpts
    Inherits System.Windows.Forms.UserControl

    Friend Event _IsChanged(ByVal hasChanges As Boolean)
    Friend Event _OptionsUpdated(ByVal settingsWereUpdated As Boolean, ByVal tableName As String, ByVal sectionTag As String,
                                 ByVal fldNames As String, ByVal customLabels As String, ByVal customVisible As String)

    Friend WithEvents btnSave As New Button With {.Text = "Save", .Size = New Size(80, 26), .Location = New Point(8, 5), .Enabled = False}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .Size = New Size(80, 26), .Location = New Point(94, 5), .Enabled = False}
    Private lblTitle As New Label With {.AutoSize = True, .Location = New Point(186, 10), .Font = New Font("Arial", 9.0!, FontStyle.Bold)}
    Private pnlTop As New Panel With {.Dock = DockStyle.Top, .Height = 36}
    Private pnlFields As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}

    Private _tableName As String = ""
    Private _sectionTag As String = ""
    Private _fldNames() As String = {}
    ''' <summary>The labels and visibility last loaded or saved; Cancel returns the rows to these.</summary>
    Private _labels() As String = {}
    Private _visible() As String = {}
    ''' <summary>Index into _fldNames of each row shown, with its text box and check box.</summary>
    Private _rowIndex As New List(Of Integer)
    Private _rowLabel As New List(Of TextBox)
    Private _rowVisible As New List(Of CheckBox)
    Private _loading As Boolean = False

    Public Sub New()
        pnlTop.Controls.AddRange(New Control() {btnSave, btnCancel, lblTitle})
        ' The fill panel is added first so the top strip docks above it.
        Me.Controls.Add(pnlFields)
        Me.Controls.Add(pnlTop)
    End Sub

    ''' <summary>
    ''' Lists every field the design shows (fldVisibleDef "x") with a text box for its label and a
    ''' check box for its visibility. A required field (marker "x", with or without "nh") must stay on
    ''' the form, as the page still asks for its value, so its check box is locked on.
    ''' </summary>
    Friend Sub LoadFormEditorControls(ByVal fldNames As String, ByVal fldLabelsDef As String, ByVal fldVisibleDef As String,
                                      ByVal fldGroups As String, ByVal fldRequired As String, ByVal fldLabels As String,
                                      ByVal fldVisible As String, ByVal fldRequiredXNH As String, ByVal tableName As String,
                                      ByVal sectionTag As String, ByVal formTitle As String)
        Try
            _loading = True
            _tableName = tableName
            _sectionTag = sectionTag
            _fldNames = fldNames.Split("|"c)
            _labels = PadList(fldLabels, _fldNames.Length)
            _visible = PadList(fldVisible, _fldNames.Length)
            Dim labelsDef() As String = PadList(fldLabelsDef, _fldNames.Length)
            Dim visibleDef() As String = PadList(fldVisibleDef, _fldNames.Length)
            Dim required() As String = PadList(fldRequiredXNH, _fldNames.Length)

            lblTitle.Text = formTitle & " Form:  the label and visibility of each field"
            pnlFields.SuspendLayout()
            Do While pnlFields.Controls.Count > 0
                pnlFields.Controls(0).Dispose()
            Loop
            _rowIndex.Clear()
            _rowLabel.Clear()
            _rowVisible.Clear()

            Dim hdrFont As New Font(Me.Font, FontStyle.Bold)
            pnlFields.Controls.Add(New Label With {.Text = "Field", .Font = hdrFont, .AutoSize = True, .Location = New Point(8, 6)})
            pnlFields.Controls.Add(New Label With {.Text = "Label on the form", .Font = hdrFont, .AutoSize = True, .Location = New Point(200, 6)})
            pnlFields.Controls.Add(New Label With {.Text = "Show", .Font = hdrFont, .AutoSize = True, .Location = New Point(470, 6)})
            pnlFields.Controls.Add(New Label With {.Text = "Original label", .Font = hdrFont, .AutoSize = True, .Location = New Point(540, 6)})

            Dim y As Integer = 30
            For idx As Integer = 0 To _fldNames.GetUpperBound(0)
                If visibleDef(idx) <> "x" Then Continue For
                Dim fld As String = _fldNames(idx)
                pnlFields.Controls.Add(New Label With {.Text = fld.Replace("_", " "), .AutoSize = True, .Location = New Point(8, y + 4)})
                Dim txt As New TextBox With {.Name = "txt" & fld, .Text = _labels(idx), .Width = 255, .Location = New Point(200, y)}
                Dim chk As New CheckBox With {.Name = "chk" & fld, .Checked = (_visible(idx) = "x"), .AutoSize = True, .Location = New Point(478, y + 3)}
                If required(idx).Contains("x") Then
                    ' required and not allowed to be hidden
                    chk.Checked = True
                    chk.Enabled = False
                End If
                pnlFields.Controls.Add(New Label With {.Text = labelsDef(idx), .ForeColor = Color.Gray, .AutoSize = True, .Location = New Point(540, y + 4)})
                pnlFields.Controls.Add(txt)
                pnlFields.Controls.Add(chk)
                AddHandler txt.TextChanged, AddressOf RowChanged
                AddHandler chk.CheckedChanged, AddressOf RowChanged
                _rowIndex.Add(idx)
                _rowLabel.Add(txt)
                _rowVisible.Add(chk)
                y += 28
            Next
            pnlFields.ResumeLayout()
            btnSave.Enabled = False
            btnCancel.Enabled = False

        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            _loading = False
        End Try
    End Sub

    ''' <summary>A pipe list split into exactly count entries (missing ones empty).</summary>
    Private Function PadList(ByVal values As String, ByVal count As Integer) As String()
        Dim arr() As String = If(values, "").Split("|"c)
        ReDim Preserve arr(count - 1)
        For i As Integer = 0 To count - 1
            If arr(i) Is Nothing Then arr(i) = ""
        Next
        Return arr
    End Function

    Private Sub RowChanged(sender As Object, e As EventArgs)
        If Not _loading Then SetChanged(True)
    End Sub

    Private Sub SetChanged(ByVal hasChanges As Boolean)
        btnSave.Enabled = hasChanges
        btnCancel.Enabled = hasChanges
        RaiseEvent _IsChanged(hasChanges)
    End Sub

    ''' <summary>Stores the labels and visibility of every row for this table and reports them.</summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim labels() As String = CType(_labels.Clone, String())
            Dim visible() As String = CType(_visible.Clone, String())
            For r As Integer = 0 To _rowIndex.Count - 1
                labels(_rowIndex(r)) = _rowLabel(r).Text.Replace("|", "").Trim
                visible(_rowIndex(r)) = If(_rowVisible(r).Checked, "x", "")
            Next
            Dim names As String = String.Join("|", _fldNames)
            If gBase.SaveCustomOptions(_tableName, _sectionTag, names, String.Join("|", labels), String.Join("|", visible)) Then
                _labels = labels
                _visible = visible
                RaiseEvent _OptionsUpdated(True, _tableName, _sectionTag, names, String.Join("|", labels), String.Join("|", visible))
                SetChanged(False)
            Else
                MessageBox.Show("The labels and visibility of this form were not saved.", "Form Designer", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>Puts back the labels and visibility last loaded or saved.</summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            _loading = True
            For r As Integer = 0 To _rowIndex.Count - 1
                _rowLabel(r).Text = _labels(_rowIndex(r))
                If _rowVisible(r).Enabled Then _rowVisible(r).Checked = (_visible(_rowIndex(r)) = "x")
            Next
        Catch ex As Exception
            gLogs.WriteToLog(ex, True, "")
        Finally
            _loading = False
        End Try
        SetChanged(False)
    End Sub

End Class
