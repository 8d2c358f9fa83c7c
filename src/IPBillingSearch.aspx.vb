' Lets a user search in-patients by several optional fields and then hand a chosen patient's
' admission details to client-side script. Search filters become AND-joined conditions in a
' Criteria object, which RadiologyBLL.SearchIPPatient turns into a table that is bound to a paged
' grid. Picking a grid row, or the cancel button with the hidden PatId value, asks BloodBankBLL
' whether the patient is admitted and reads the IP number, admit date and doctor code through
' InPatientBLL. These values are then passed to the page's SwitchtoRequestEntryPage script. All
' feedback reaches the browser as registered client script blocks, not as server-rendered text.
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Class Radiology_IPBillingSearch
    Inherits System.Web.UI.Page
    Dim _genFun As New GenFunction
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFun.CheckSession()
        ' Runs on every load, postbacks included, so the history panel stays hidden unless later
        ' code in the same request shows it.
        AppHistoryDiv.Visible = False
    End Sub
    Protected Sub btnSearch_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.ServerClick
        ' An empty message clears and hides any banner left from an earlier request before the new
        ' search runs.
        ShowMessage("")
        SearchPatient()
    End Sub
    Protected Sub grdPatients_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles grdPatients.PageIndexChanging
        grdPatients.PageIndex = e.NewPageIndex
        ' The grid keeps no data source between requests, so the search is run again from the
        ' current field values; without this the new page would render empty.
        SearchPatient()
    End Sub
    Protected Sub grdPatients_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdPatients.RowCommand
        If e.CommandName = "SelectItem" Then
            Dim IPNo As String = ""
            Dim AdmitDate As String
            Dim VisitDoc As String
            Dim dt As New DataTable
            AdmitDate = ""
            VisitDoc = ""
            Dim BedNo As String = ""
            ' The code treats "N" as not admitted and any other return value as the IP number;
            ' when it is "N", every value passed to the script stays empty.
            Dim ConfirmAdmitted As String = New BloodBankBLL().ConfirmWhetherAdmitted(e.CommandArgument.ToString.Trim, "")
            If ConfirmAdmitted <> "N" Then
                IPNo = ConfirmAdmitted
                dt = New InPatientBLL().GetInPatientInfo(IPNo)
                If dt.Rows.Count > 0 Then
                    If Not IsDBNull(dt.Rows(0).Item("AdmitDate")) Then
                        AdmitDate = Format(dt.Rows(0).Item("AdmitDate"), "dd/MM/yyyy")
                        ' The date is formatted as dd/MM/yyyy, then each slash is replaced by %2f,
                        ' so both slashes arrive at the script already URL-encoded.
                        AdmitDate = Trim(AdmitDate.Replace("/", "%2f"))
                    End If
                    If Not IsDBNull(dt.Rows(0).Item("DoCode")) Then
                        VisitDoc = Trim(dt.Rows(0).Item("DoCode").ToString())
                    End If
                End If
            End If
            ' BedNo is never filled, so an empty string is always sent; each argument is
            ' JavaScript-string-encoded and the call is wrapped to run on document ready.
            RunScript("SwitchtoRequestEntryPage('" & HttpUtility.JavaScriptStringEncode(e.CommandArgument.ToString.Trim) & "','" & HttpUtility.JavaScriptStringEncode(IPNo) & "','" & HttpUtility.JavaScriptStringEncode(AdmitDate) & "','" & HttpUtility.JavaScriptStringEncode(VisitDoc) & "','" & HttpUtility.JavaScriptStringEncode(BedNo) & "')", True)
        End If
    End Sub
    Private Sub SearchPatient()
        Dim _Criteria As New Criteria
        Dim _result As New DataTable
        Dim dt As Date
        Dim _FunctionsCommon As New GenFunction
        Try
            ' Every condition below is joined with AND, so a row must match all filled-in fields.
            _Criteria.Clear()
            If txtSearchPatientID.Value.Trim.Length > 0 Then
                Dim _bill As New PatientBLL
                ' The entered number is normalised by PatientNumberConvert and written back to the
                ' field, and the same value is pushed to the browser so the visible box shows the
                ' converted form.
                txtSearchPatientID.Value = _bill.PatientNumberConvert(txtSearchPatientID.Value.Trim)
                RunScript("$('#txtSearchPatientID').val('" & HttpUtility.JavaScriptStringEncode(txtSearchPatientID.Value) & "')")
                _Criteria.Add("PtNo", "=", txtSearchPatientID.Value.Trim, "AND")
            End If
            If txtIpNumber.Value.Trim.Length > 0 Then
                _Criteria.Add("IpNo", "=", txtIpNumber.Value.Trim, "AND")
            End If
            If txtSearchMobile.Value.Trim.Length > 0 Then
                _Criteria.Add("PtMobile", "LIKE", txtSearchMobile.Value.Trim, "AND")
            End If
            If txtSearchFullName.Value.Trim.Length > 0 Then
                _Criteria.Add("PtFullName", "LIKE", txtSearchFullName.Value.Trim, "AND")
            End If
            If txtSearchGender.Value.Trim.Length > 0 Then
                _Criteria.Add("PtGender", "=", txtSearchGender.Value.Trim.ToUpper(), "AND")
            End If
            If txtSearchDOB.Value.Trim.Length > 0 Then
                ' An unparseable date only raises a warning and adds no condition, so the search
                ' still runs on the other fields; if it was the only field, the empty-criteria
                ' check below also fires.
                If _FunctionsCommon.ConvertToDate(txtSearchDOB.Value, dt, "dd/MM/yyyy") Then
                    _Criteria.Add("PtDOB", "=", dt, "AND")
                Else
                    _FunctionsCommon.RunScript(Me, "ShowError('Warning','Invalid Date Format');")
                End If
            End If
            If txtSearchEmail.Value.Trim.Length > 0 Then
                ' Only this field has its single quotes doubled before it goes into the criteria.
                _Criteria.Add("PtEmail", "LIKE", txtSearchEmail.Value.Trim.Replace("'", "''"), "AND")
            End If
            If txtSearchNationality.Value.Trim.Length > 0 Then
                _Criteria.Add("PtNationality", "LIKE", txtSearchNationality.Value.Trim, "AND")
            End If
            ' Stops before any query when nothing usable was entered, including when the only
            ' input was an invalid date.
            If _Criteria.Count = 0 Then
                SearchListDiv.Visible = True
                SearchListDiv.Style("Display") = "block"
                _FunctionsCommon.RunScript(Me, "ShowError('Warning','Give atleast one criteria');")
                txtSearchPatientID.Focus()
                Exit Sub
            End If
            ' Val reads the leading number in the hidden field, and CInt rounds it, so "12.7"
            ' gives a page size of 13; a value of 1 or less leaves the grid's page size unchanged.
            If Val(hidHeight.Value) > 1 Then
                grdPatients.PageSize = CInt(Val(hidHeight.Value))
            End If
            _result = New RadiologyBLL().SearchIPPatient(_Criteria)
            grdPatients.DataSource = _result
            grdPatients.DataBind()
            If _result.Rows.Count = 0 Then
                _FunctionsCommon.RunScript(Me, "ShowError('Warning','No patient found in given criteria');")
            End If
            SearchListDiv.Visible = True
            SearchListDiv.Style("Display") = "block"

        Catch ex As Exception
            ' On any failure the result table is released, the method name, message and request
            ' URL are logged, and the user sees a generic error instead of the grid.
            _result.Dispose()
            _FunctionsCommon.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _FunctionsCommon.RunScript(Me, "ShowError('Error','Search failed');")
        End Try
    End Sub
    ''' <summary>
    ''' With addScriptTag the script is wrapped to run on document ready.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' Blocks registered with the same type and key are emitted only once, so the key joins the
        ' current second with a random number to let several scripts in one request all run.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
    Private Sub ShowMessage(ByVal sMessage As String, Optional ByVal bAutoHide As Boolean = True)
        Dim sScript As String
        If sMessage = "" Then
            sScript = "$('#divMessage').html('').hide();"
        Else
            ' The message is placed as raw HTML inside a single-quoted script string.
            sScript = "$('#divMessage').html('" + sMessage + "');"
            sScript += "$('#divMessage').show();"
            If bAutoHide Then
                ' With auto-hide the banner fades out six seconds after it appears.
                sScript += "$('#divMessage').delay(6000).fadeOut('slow');"
            End If
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(500), sScript, True)
    End Sub
    Protected Sub btnClear_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.ServerClick
        txtSearchDOB.Value = ""
        txtSearchEmail.Value = ""
        txtSearchFullName.Value = ""
        txtSearchGender.Value = ""
        txtSearchMobile.Value = ""
        txtSearchNationality.Value = ""
        txtSearchPatientID.Value = ""
        ' Both server visibility and the inline display style are reset, matching how
        ' SearchPatient shows the list.
        SearchListDiv.Visible = False
        txtIpNumber.Value = String.Empty
        SearchListDiv.Style("Display") = "none"
    End Sub
    Function IsEmail(ByVal email As String) As Boolean
        ' Static keeps one compiled Regex for all calls; only lowercase letters, digits,
        ' underscore and hyphen are accepted, and the address must end in a dot followed by 2 to 4
        ' lowercase letters, so uppercase input does not match.
        Static emailRegex As New Regex("^[_a-z0-9-]+(\.[_a-z0-9-]+)*@[a-z0-9-]+(\.[a-z0-9-]+)*(\.[a-z]{2,4})$")
        Return emailRegex.IsMatch(email)
    End Function
    Protected Function SetRowColor(ByVal sRowType As String) As Color
        ' Rows whose type is "R" get light yellow; every other value, empty included, gives white.
        Return If(sRowType = "R", Color.LightYellow, Color.White)
    End Function
    Public Sub BindGridColor()
        Try
            For i As Integer = 0 To AppHistoryGrid.Rows.Count - 1
                ' Column 5 holds the row type flag; when it is "R" the first four cells are
                ' highlighted, and the flag column itself is hidden afterwards.
                If AppHistoryGrid.Rows(i).Cells(5).Text.Trim = "R" Then
                    AppHistoryGrid.Rows(i).Cells(0).BackColor = Color.LightGoldenrodYellow
                    AppHistoryGrid.Rows(i).Cells(1).BackColor = Color.LightGoldenrodYellow
                    AppHistoryGrid.Rows(i).Cells(2).BackColor = Color.LightGoldenrodYellow
                    AppHistoryGrid.Rows(i).Cells(3).BackColor = Color.LightGoldenrodYellow
                End If
                AppHistoryGrid.Rows(i).Cells(5).Visible = False
            Next
            ' HeaderRow is only touched when rows exist, so an empty grid does not reach a missing
            ' header.
            If AppHistoryGrid.Rows.Count > 0 Then
                AppHistoryGrid.HeaderRow.Cells(5).Visible = False
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    Protected Sub BtnCancel_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.ServerClick
        Dim IPNo As String = ""
        Dim AdmitDate As String
        Dim VisitDoc As String
        Dim dt As New DataTable
        AdmitDate = ""
        VisitDoc = ""
        Dim BedNo As String = ""
        ' Same lookup as a row selection, but the patient number comes from the PatId hidden field
        ' rather than the grid's command argument.
        Dim ConfirmAdmitted As String = New BloodBankBLL().ConfirmWhetherAdmitted(PatId.Value.Trim, "")
        If ConfirmAdmitted <> "N" Then
            IPNo = ConfirmAdmitted
            dt = New InPatientBLL().GetInPatientInfo(IPNo)
            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0).Item("AdmitDate")) Then
                    AdmitDate = Format(dt.Rows(0).Item("AdmitDate"), "dd/MM/yyyy")
                    AdmitDate = Trim(AdmitDate.Replace("/", "%2f"))
                End If
                If Not IsDBNull(dt.Rows(0).Item("DoCode")) Then
                    VisitDoc = Trim(dt.Rows(0).Item("DoCode").ToString())
                End If
            End If
        End If
        RunScript("SwitchtoRequestEntryPage('" & HttpUtility.JavaScriptStringEncode(PatId.Value.Trim) & "','" & HttpUtility.JavaScriptStringEncode(IPNo) & "','" & HttpUtility.JavaScriptStringEncode(AdmitDate) & "','" & HttpUtility.JavaScriptStringEncode(VisitDoc) & "','" & HttpUtility.JavaScriptStringEncode(BedNo) & "')", True)
    End Sub
End Class
