<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlCharts
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlCharts))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnOK = New System.Windows.Forms.ToolStripButton()
        Me.sepClose = New System.Windows.Forms.ToolStripSeparator()
        Me.btnOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.miFilterChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.miClearFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepFilter = New System.Windows.Forms.ToolStripSeparator()
        Me.miSaveChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.miCopyChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepPrint = New System.Windows.Forms.ToolStripSeparator()
        Me.miPrintChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepFont = New System.Windows.Forms.ToolStripSeparator()
        Me.cboFontSize = New System.Windows.Forms.ToolStripComboBox()
        Me.sepBar = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBarChart = New System.Windows.Forms.ToolStripButton()
        Me.sepPie = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPieChart = New System.Windows.Forms.ToolStripButton()
        Me.sepLine = New System.Windows.Forms.ToolStripSeparator()
        Me.btnLineChart = New System.Windows.Forms.ToolStripButton()
        Me.mnuTitle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miCopyTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.ToolStrip1.SuspendLayout()
        Me.mnuTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.BackColor = System.Drawing.Color.White
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(9, 31)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(485, 21)
        Me.lblTitle.TabIndex = 8
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOK, Me.sepClose, Me.btnOptions, Me.sepFont, Me.cboFontSize, Me.sepBar, Me.btnBarChart, Me.sepPie, Me.btnPieChart, Me.sepLine, Me.btnLineChart})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(522, 25)
        Me.ToolStrip1.TabIndex = 7
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnOK
        '
        Me.btnOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(44, 22)
        Me.btnOK.Text = "Close"
        '
        'sepClose
        '
        Me.sepClose.Name = "sepClose"
        Me.sepClose.Size = New System.Drawing.Size(6, 25)
        '
        'btnOptions
        '
        Me.btnOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFilterChart, Me.miClearFilter, Me.sepFilter, Me.miSaveChart, Me.miCopyChart, Me.sepPrint, Me.miPrintChart})
        Me.btnOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(63, 22)
        Me.btnOptions.Text = "Options"
        '
        'miFilterChart
        '
        Me.miFilterChart.Name = "miFilterChart"
        Me.miFilterChart.Size = New System.Drawing.Size(205, 22)
        Me.miFilterChart.Text = "Filter Chart"
        '
        'miClearFilter
        '
        Me.miClearFilter.Name = "miClearFilter"
        Me.miClearFilter.Size = New System.Drawing.Size(205, 22)
        Me.miClearFilter.Text = "Clear Filter"
        '
        'sepFilter
        '
        Me.sepFilter.Name = "sepFilter"
        Me.sepFilter.Size = New System.Drawing.Size(202, 6)
        '
        'miSaveChart
        '
        Me.miSaveChart.Name = "miSaveChart"
        Me.miSaveChart.Size = New System.Drawing.Size(205, 22)
        Me.miSaveChart.Text = "Save Chart As Image"
        '
        'miCopyChart
        '
        Me.miCopyChart.Name = "miCopyChart"
        Me.miCopyChart.Size = New System.Drawing.Size(205, 22)
        Me.miCopyChart.Text = "Copy Chart to Clipboard"
        '
        'sepPrint
        '
        Me.sepPrint.Name = "sepPrint"
        Me.sepPrint.Size = New System.Drawing.Size(202, 6)
        '
        'miPrintChart
        '
        Me.miPrintChart.Name = "miPrintChart"
        Me.miPrintChart.Size = New System.Drawing.Size(205, 22)
        Me.miPrintChart.Text = "Print Preview"
        '
        'sepFont
        '
        Me.sepFont.Name = "sepFont"
        Me.sepFont.Size = New System.Drawing.Size(6, 25)
        '
        'cboFontSize
        '
        Me.cboFontSize.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboFontSize.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboFontSize.BackColor = System.Drawing.Color.White
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFontSize.ForeColor = System.Drawing.Color.Black
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(121, 25)
        '
        'sepBar
        '
        Me.sepBar.Name = "sepBar"
        Me.sepBar.Size = New System.Drawing.Size(6, 25)
        '
        'btnBarChart
        '
        Me.btnBarChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBarChart.Image = CType(resources.GetObject("btnBarChart.Image"), System.Drawing.Image)
        Me.btnBarChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBarChart.Name = "btnBarChart"
        Me.btnBarChart.Size = New System.Drawing.Size(23, 22)
        Me.btnBarChart.ToolTipText = "Display Bar Chart"
        '
        'sepPie
        '
        Me.sepPie.Name = "sepPie"
        Me.sepPie.Size = New System.Drawing.Size(6, 25)
        '
        'btnPieChart
        '
        Me.btnPieChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPieChart.Image = CType(resources.GetObject("btnPieChart.Image"), System.Drawing.Image)
        Me.btnPieChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPieChart.Name = "btnPieChart"
        Me.btnPieChart.Size = New System.Drawing.Size(23, 22)
        Me.btnPieChart.ToolTipText = "Display Pie Chart"
        '
        'sepLine
        '
        Me.sepLine.Name = "sepLine"
        Me.sepLine.Size = New System.Drawing.Size(6, 25)
        '
        'btnLineChart
        '
        Me.btnLineChart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLineChart.Image = CType(resources.GetObject("btnLineChart.Image"), System.Drawing.Image)
        Me.btnLineChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLineChart.Name = "btnLineChart"
        Me.btnLineChart.Size = New System.Drawing.Size(23, 22)
        Me.btnLineChart.Text = "Display Line Chart"
        '
        'mnuTitle
        '
        Me.mnuTitle.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.mnuTitle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCopyTitle})
        Me.mnuTitle.Name = "mnuTitle"
        Me.mnuTitle.ShowImageMargin = False
        Me.mnuTitle.Size = New System.Drawing.Size(104, 26)
        '
        'miCopyTitle
        '
        Me.miCopyTitle.Name = "miCopyTitle"
        Me.miCopyTitle.Size = New System.Drawing.Size(103, 22)
        Me.miCopyTitle.Text = "Copy Title"
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.BackColor = System.Drawing.Color.White
        Me.txtFilter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFilter.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilter.ForeColor = System.Drawing.Color.Red
        Me.txtFilter.Location = New System.Drawing.Point(12, 55)
        Me.txtFilter.Multiline = True
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.ReadOnly = True
        Me.txtFilter.Size = New System.Drawing.Size(495, 35)
        Me.txtFilter.TabIndex = 10
        Me.txtFilter.TabStop = False
        Me.txtFilter.Text = "Current Filter:"
        Me.txtFilter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ctrlCharts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlCharts"
        Me.Size = New System.Drawing.Size(522, 385)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.mnuTitle.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepClose As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sepFont As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cboFontSize As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents btnBarChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepBar As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sepPie As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPieChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents mnuTitle As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miCopyTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents miSaveChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miCopyChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepPrint As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miPrintChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miFilterChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miClearFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepFilter As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sepLine As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnLineChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
End Class
