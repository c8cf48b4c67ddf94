Namespace Cylaza.Sysatro.CAS.Core
    Public Class VisitBLL

        ''' <summary>The reason with that code, or every reason when the code is empty.</summary>
        Public Function GetClosingReason(ByVal reasonCode As String) As DataTable
            Return DataAccess.GetTable(
                "SELECT rs_code, rsc_desc FROM closing_reason WHERE @p0 = '' OR rs_code = @p0 ORDER BY rs_code", reasonCode)
        End Function
    End Class
End Namespace
