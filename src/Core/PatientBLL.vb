Namespace Cylaza.Sysatro.CAS.Core
    Public Class PatientBLL

        ''' <summary>
        ''' Turns a typed number into the stored form of patient numbers, "PT" and eight digits:
        ''' "123" gives "PT00000123". Any other text is only put in upper case.
        ''' </summary>
        Public Function PatientNumberConvert(ByVal patientNumber As String) As String
            If patientNumber.Length <= 8 AndAlso patientNumber.All(AddressOf Char.IsDigit) Then
                Return "PT" & patientNumber.PadLeft(8, "0"c)
            End If
            Return patientNumber.ToUpper
        End Function
    End Class
End Namespace
