Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>The pharmacy's outlets.</summary>
    Public Class PharmacyBLL
        ''' <summary>The outlets that match the SQL condition the caller writes.</summary>
        Public Function GetOutletDetails(filter As String) As DataTable
            Return GetTable("SELECT OU_CODE, OUC_DESC FROM OUTLET WHERE " & filter)
        End Function
    End Class
End Namespace
