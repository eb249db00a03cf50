' Stand-in for the outside report engine's end-user designer control
' (DataReports.Design.UserDesigner.EndUserDesigner): edits a layout file's title, mode, fields
' (chosen from the sample data's columns) and script. See README.md.
Imports System.Windows.Forms

Namespace DataReports.Design.UserDesigner

    Public Class EndUserDesigner
        Inherits UserControl

        Public Property Report As DataReports.SectionReport = New DataReports.SectionReport

        Private _data As DataTable = Nothing
        Private _fields As New List(Of DataReports.ReportField)
        Private _loading As Boolean = False
        Friend WithEvents txtTitle As New TextBox With {.Width = 260}
        Friend WithEvents cboMode As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 90}
        Friend WithEvents lstData As New ListBox With {.Dock = DockStyle.Fill}
        Friend WithEvents lstFields As New ListBox With {.Dock = DockStyle.Fill}
        Friend WithEvents txtCaption As New TextBox With {.Width = 120}
        Friend WithEvents txtWidth As New TextBox With {.Width = 50}
        Friend WithEvents txtScript As New TextBox With {.Multiline = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both, .Font = New Font(FontFamily.GenericMonospace, 9)}

        Public Sub New()
            cboMode.Items.AddRange(New Object() {"List", "Record"})
            Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
            top.Controls.AddRange(New Control() {New Label With {.Text = "Title", .AutoSize = True, .Margin = New Padding(3, 7, 3, 0)}, txtTitle,
                                  New Label With {.Text = "Layout", .AutoSize = True, .Margin = New Padding(9, 7, 3, 0)}, cboMode})
            Dim bottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 120}
            bottom.Controls.Add(txtScript)
            bottom.Controls.Add(New Label With {.Text = "Script", .Dock = DockStyle.Top, .Height = 18})
            Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3, .RowCount = 3}
            grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            grid.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 100))
            grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            grid.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
            grid.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            grid.RowStyles.Add(New RowStyle(SizeType.Absolute, 34))
            grid.Controls.Add(New Label With {.Text = "Sample data fields", .AutoSize = True}, 0, 0)
            grid.Controls.Add(New Label With {.Text = "Report fields", .AutoSize = True}, 2, 0)
            grid.Controls.Add(lstData, 0, 1)
            grid.Controls.Add(lstFields, 2, 1)
            Dim btns As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
            For Each caption As String In New String() {"Add >", "< Remove", "Up", "Down"}
                Dim b As New Button With {.Text = caption, .Width = 90}
                AddHandler b.Click, AddressOf FieldButton_Click
                btns.Controls.Add(b)
            Next
            grid.Controls.Add(btns, 1, 1)
            Dim props As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            props.Controls.AddRange(New Control() {New Label With {.Text = "Caption", .AutoSize = True, .Margin = New Padding(3, 7, 3, 0)}, txtCaption,
                                    New Label With {.Text = "Width", .AutoSize = True, .Margin = New Padding(3, 7, 3, 0)}, txtWidth})
            grid.Controls.Add(props, 2, 2)
            Me.Controls.Add(grid)
            Me.Controls.Add(bottom)
            Me.Controls.Add(top)
            Me.Size = New Size(640, 440)
        End Sub

        Public Sub LoadLayout(ByVal path As String)
            Report = New DataReports.SectionReport
            Report.LoadLayout(path)
            _fields = Report.Fields
            _loading = True
            txtTitle.Text = Report.Title
            cboMode.SelectedItem = If(Report.Mode.ToLower = "record", "Record", "List")
            txtScript.Text = Report.Script
            _loading = False
            ShowFields()
        End Sub

        ''' <summary>Writes the edited layout back into a file.</summary>
        Public Sub SaveLayout(ByVal path As String)
            Report.Title = txtTitle.Text
            Report.Mode = If(cboMode.SelectedItem, "List").ToString
            Report.Script = txtScript.Text
            Report.SetFields(_fields)
            Report.SaveLayout(path)
        End Sub

        ''' <summary>The sample data; its columns are the fields that can be added.</summary>
        Public Property DataSource As DataTable
            Get
                Return _data
            End Get
            Set(ByVal value As DataTable)
                _data = value
                lstData.Items.Clear()
                If _data IsNot Nothing Then
                    For Each col As DataColumn In _data.Columns
                        lstData.Items.Add(col.ColumnName)
                    Next
                End If
                Report.DataSource = _data
            End Set
        End Property

        Public Sub AddField(ByVal fieldName As String)
            If fieldName.Length = 0 OrElse _fields.Exists(Function(f) f.DataField = fieldName) Then Exit Sub
            _fields.Add(New DataReports.ReportField With {.DataField = fieldName, .Caption = fieldName.Replace("_", " ")})
            ShowFields()
        End Sub

        Public Sub RemoveField(ByVal fieldName As String)
            _fields.RemoveAll(Function(f) f.DataField = fieldName)
            ShowFields()
        End Sub

        Private Sub ShowFields(Optional ByVal selIdx As Integer = -1)
            lstFields.Items.Clear()
            For Each f As DataReports.ReportField In _fields
                lstFields.Items.Add(f.DataField)
            Next
            If selIdx >= 0 AndAlso selIdx < lstFields.Items.Count Then lstFields.SelectedIndex = selIdx
        End Sub

        Private Sub FieldButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim idx As Integer = lstFields.SelectedIndex
            Select Case CType(sender, Button).Text
                Case "Add >"
                    If lstData.SelectedItem IsNot Nothing Then AddField(lstData.SelectedItem.ToString)
                Case "< Remove"
                    If idx >= 0 Then RemoveField(_fields(idx).DataField)
                Case "Up", "Down"
                    Dim other As Integer = If(CType(sender, Button).Text = "Up", idx - 1, idx + 1)
                    If idx >= 0 AndAlso other >= 0 AndAlso other < _fields.Count Then
                        Dim f As DataReports.ReportField = _fields(idx)
                        _fields(idx) = _fields(other)
                        _fields(other) = f
                        ShowFields(other)
                    End If
            End Select
        End Sub

        Private Sub lstData_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstData.DoubleClick
            If lstData.SelectedItem IsNot Nothing Then AddField(lstData.SelectedItem.ToString)
        End Sub

        Private Sub lstFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFields.SelectedIndexChanged
            Dim idx As Integer = lstFields.SelectedIndex
            _loading = True
            txtCaption.Text = If(idx >= 0, _fields(idx).Caption, "")
            txtWidth.Text = If(idx >= 0, _fields(idx).Width.ToString, "")
            _loading = False
        End Sub

        Private Sub txtCaption_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCaption.TextChanged, txtWidth.TextChanged
            Dim idx As Integer = lstFields.SelectedIndex
            If _loading OrElse idx < 0 Then Exit Sub
            _fields(idx).Caption = txtCaption.Text
            If Val(txtWidth.Text) > 0 Then _fields(idx).Width = CSng(Val(txtWidth.Text))
        End Sub

    End Class

End Namespace
