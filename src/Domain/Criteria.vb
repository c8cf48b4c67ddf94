Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>Column names and the values a query must match.</summary>
    Public Class Criteria
        Inherits Dictionary(Of String, Object)
    End Class
End Namespace
