Imports Cylaza.Sysatro.CAS.Core

Namespace Cylaza.Sysatro.CAS.Domain
    Public Class RadiologyBLL
        ''' <summary>In-patients, one row per admission, filtered by the criteria.</summary>
        Public Function SearchIPPatient(ByVal criteria As Criteria) As DataTable
            Dim values As New List(Of Object)
            ' ToSql appends each value to values in order, so its @p0, @p1... names line up with
            ' GetTable's positional binding; no criteria gives "" and the query drops WHERE.
            Dim where As String = criteria.ToSql(values)
            Return GetTable("SELECT * FROM (SELECT p.*, a.IpNo, a.AdmitDate FROM Patient p JOIN Admission a ON a.PtNo = p.PtNo)" &
                            If(where = "", "", " WHERE " & where) & " ORDER BY PtNo, AdmitDate", values.ToArray())
        End Function
    End Class
End Namespace
