' Finds the hospitals whose columns equal the given values and returns each one's decimal places.
' It builds a WHERE clause from the criteria, and DataAccess binds the values as @p0, @p1, ...
Imports Cylaza.Sysatro.CAS.Domain

Namespace Cylaza.Sysatro.CAS.Core
    Public Class HospitalBLL

        ''' <summary>The hospitals whose columns equal the criteria's values, in code order.</summary>
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim sql As String = "SELECT ho_decimal FROM hospital WHERE TRUE"
            ' Keys(i) matches @p{i} because Values.ToArray keeps the dictionary's order. With
            ' empty criteria only WHERE TRUE remains, so every hospital is returned.
            For i As Integer = 0 To criteria.Count - 1
                sql &= " AND " & criteria.Keys(i) & " = @p" & i
            Next
            Dim hospitals As New List(Of HospitalDto)
            For Each row As DataRow In DataAccess.GetTable(sql & " ORDER BY ho_code", criteria.Values.ToArray()).Rows
                hospitals.Add(New HospitalDto With {.HospitalDecimal = row("ho_decimal")})
            Next
            Return hospitals
        End Function
    End Class
End Namespace
