' Stand-in for the outside report engine: a report layout kept as XML (see README.md).
Namespace DataReports

    ''' <summary>A report layout: XML with Field elements (DataField) and a Script attribute.</summary>
    Public Class SectionReport
        Public Property LayoutXml As String = "<Report Script=""""/>"
    End Class

End Namespace
