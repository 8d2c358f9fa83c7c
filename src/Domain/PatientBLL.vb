Imports System.Globalization

Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PatientBLL
        ''' <summary>A serial typed alone ("12") becomes the stored form P000012; anything else is trimmed and upper-cased.</summary>
        Public Function PatientNumberConvert(ByVal text As String) As String
            Dim serial As Long
            text = text.Trim()
            If Long.TryParse(text, NumberStyles.None, CultureInfo.InvariantCulture, serial) Then Return "P" & serial.ToString("000000")
            Return text.ToUpper()
        End Function
    End Class
End Namespace
