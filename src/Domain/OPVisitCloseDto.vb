Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>One close entry of a visit: one per receipt of the visit, or one when it has none.</summary>
    Public Class OPVisitCloseDto
        Public Property RPCCNT As String
        Public Property RPCCODE As String
        Public Property RPCSLNO As String
        Public Property MHCODE As String
        Public Property REMARKS As String
        Public Property DOCODE As String
        Public Property VSCSLNOUNIQ As String
        Public Property OPCSLNOCASH As String
        Public Property OPCSLNOCREDIT As String
        Public Property CLOSEDUSCODE As String
        Public Property CLOSEDDATE As String
        Public Property VISITDTLSLNO As String
        Public Property REASON As String
        Public Property PAT_id As String
        Public Property IP As String
        Public Property BillStatus As String
    End Class
End Namespace
