Imports System.Globalization
Imports System.IO
Imports System.Web.UI

Namespace Cylaza.Sysatro.CAS.Core
    Public Class GenFunction
        ''' <summary>Sends a visitor with no signed-in user to the sign-in page, which brings them back.</summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserId") Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function

        ''' <summary>Runs the script after full and partial postbacks alike, each call its own block.</summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String)
            ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub

        ''' <summary>Appends one line to App_Data/Error.log.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal detail1 As String, ByVal detail2 As String)
            Dim line As String = String.Join(vbTab, Now.ToString("yyyy-MM-dd HH:mm:ss"), message, ex.GetType().FullName & ": " & ex.Message, detail1, detail2)
            File.AppendAllText(Path.Combine(CStr(AppDomain.CurrentDomain.GetData("DataDirectory")), "Error.log"), line.Replace(vbCr, " ").Replace(vbLf, " ") & Environment.NewLine)
        End Sub
    End Class
End Namespace
