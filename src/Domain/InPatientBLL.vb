' Fetches all Admission columns for one admission number, passed to GetTable as parameter @p0.
Namespace Cylaza.Sysatro.CAS.Domain
    Public Class InPatientBLL
        Public Function GetInPatientInfo(ByVal ipNo As String) As DataTable
            Return GetTable("SELECT * FROM Admission WHERE IpNo = @p0", ipNo)
        End Function
    End Class
End Namespace
