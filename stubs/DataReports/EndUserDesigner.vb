' Stand-in for the outside report engine's end-user designer control (see README.md).
Namespace DataReports.Design.UserDesigner

    Public Class EndUserDesigner
        Inherits System.Windows.Forms.UserControl

        Public Property Report As DataReports.SectionReport = New DataReports.SectionReport

        Public Sub LoadLayout(ByVal path As String)
            Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
        End Sub

    End Class

End Namespace
