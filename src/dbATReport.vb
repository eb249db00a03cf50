''' <summary>
''' The program's report class on top of the report engine's layout.
''' </summary>
Friend Class dbATReport

    Friend Layout As DataReports.SectionReport = Nothing

    Friend ReadOnly Property Script As String
        Get
        Throw New NotImplementedException("Reports: catalogue, query builder, layout designer, preview, print, PDF export, batch print")
        End Get
    End Property

    Public Shared Narrowing Operator CType(ByVal report As DataReports.SectionReport) As dbATReport
        Return New dbATReport With {.Layout = report}
    End Operator

End Class
