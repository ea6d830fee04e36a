Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL
        ''' <summary>The patient number as it is stored: trimmed, upper case.</summary>
        Public Function PatientNumberConvert(text As String) As String
            Return text.Trim().ToUpper()
        End Function
    End Class
End Namespace
