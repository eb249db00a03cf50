' Stand-in for the outside report engine's preview control (namespace DataReports): draws the
' filled pages of a SectionReport, one page at a time, scaled to the control's width. See README.md.
Imports System.IO
Imports System.Windows.Forms

Namespace DataReports

    Public Class ReportViewer
        Inherits Panel

        Private _report As SectionReport = Nothing
        Private _pageIdx As Integer = 0

        Public Sub New()
            Me.DoubleBuffered = True
            Me.BackColor = Color.Gray
        End Sub

        ''' <summary>The report shown; it is filled (Run) when it has no pages yet.</summary>
        Public Property Document As SectionReport
            Get
                Return _report
            End Get
            Set(ByVal value As SectionReport)
                _report = value
                If _report IsNot Nothing AndAlso _report.Pages.Count = 0 Then _report.Run()
                _pageIdx = 0
                Invalidate()
            End Set
        End Property

        Public Property PageIndex As Integer
            Get
                Return _pageIdx
            End Get
            Set(ByVal value As Integer)
                If _report Is Nothing Then Exit Property
                _pageIdx = Math.Max(0, Math.Min(value, _report.Pages.Count - 1))
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _report Is Nothing OrElse _report.Pages.Count = 0 Then Exit Sub
            Dim g As Graphics = e.Graphics
            ' The page fits the control: points scale to pixels, with a 10 pixel gray border.
            Dim scale As Single = Math.Min((Width - 20) / _report.PageWidth, (Height - 20) / _report.PageHeight)
            If scale <= 0 Then Exit Sub
            g.TranslateTransform(CSng((Width - _report.PageWidth * scale) / 2), 10)
            g.FillRectangle(Brushes.White, 0, 0, _report.PageWidth * scale, _report.PageHeight * scale)
            Using brush As New SolidBrush(_report.FontColor)
                For Each it As ReportItem In _report.Pages(_pageIdx).Items
                    If it.IsLine Then
                        g.DrawLine(Pens.Gray, it.X * scale, it.Y * scale, (it.X + it.Width) * scale, it.Y * scale)
                    ElseIf it.Image IsNot Nothing Then
                        Using ms As New MemoryStream(it.Image), img As Image = Image.FromStream(ms)
                            g.DrawImage(img, it.X * scale, it.Y * scale, it.Width * scale, it.Height * scale)
                        End Using
                    ElseIf it.Text.Length > 0 Then
                        Using f As New Font(_report.FontName, Math.Max(1, it.Size * scale), If(it.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel)
                            g.DrawString(it.Text, f, If(it.Bold, brush, Brushes.Black), it.X * scale, it.Y * scale)
                        End Using
                    End If
                Next
            End Using
        End Sub

    End Class

End Namespace
