Namespace Cylaza.Sysatro.CAS.Domain
    Public Class BloodBankBLL
        ''' <summary>The admission number of the patient's current admission (ipNo, when given, only), or "N".</summary>
        Public Function ConfirmWhetherAdmitted(ByVal patientNo As String, ByVal ipNo As String) As String
            Dim dt As DataTable = GetTable("SELECT IpNo FROM Admission WHERE PtNo = @p0 AND DischargeDate IS NULL AND (@p1 = '' OR IpNo = @p1) ORDER BY AdmitDate DESC", patientNo, ipNo)
            Return If(dt.Rows.Count > 0, dt.Rows(0)("IpNo").ToString(), "N")
        End Function
    End Class
End Namespace
