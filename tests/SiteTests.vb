<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Opening, search, paging, Select, Cancel and Clear through the site that "site.sh test" has started, with the sample rows of CAS.sql.</summary>
Public Class SiteTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts with an empty cookie jar and
    ''' signs in itself.
    ''' </summary>
    Private ReadOnly _browser As New Browser()

    <Fact>
    Public Sub OpeningThePageAsksForSignInThenShowsTheSearch()
        ' Before sign-in, the visit is redirected to the form with the UserId input.
        Assert.Contains("name=""UserId""", _browser.Open("IPBillingSearch.aspx"))
        Dim page As String = _browser.SignIn()
        Assert.Contains("id=""PatientSelect""", page)
        Assert.DoesNotContain("AppHistoryDiv", page)
    End Sub

    <Fact>
    Public Sub SearchConvertsThePatientNumberAndListsItsAdmissions()
        _browser.SignIn()
        ' The typed 1 comes back as P000001 in the page script, and that patient's two admissions
        ' are listed.
        Assert.Contains("$('#txtSearchPatientID').val('P000001')", _browser.Post("btnSearch", "", "txtSearchPatientID=1"))
        Assert.Equal({"IP000001", "IP000003"}, _browser.IpNumbers())
    End Sub

    <Fact>
    Public Sub SearchWarnsOfNoCriteriaAnUnreadableDateNoResultAndAFailure()
        _browser.SignIn()
        Assert.Contains("ShowError('Warning','Give atleast one criteria');", _browser.Post("btnSearch", ""))
        ' 31 February fails to parse, and the test expects the date warning together with the
        ' no-criteria warning.
        Dim page As String = _browser.Post("btnSearch", "", "txtSearchDOB=31/02/1980")
        Assert.Contains("ShowError('Warning','Invalid Date Format');", page)
        Assert.Contains("Give atleast one criteria", page)
        ' Each post carries over the fields in Html, so the bad date is emptied here; IP00000
        ' matches no admission.
        Assert.Contains("ShowError('Warning','No patient found in given criteria');", _browser.Post("btnSearch", "", "txtSearchDOB=", "txtIpNumber=IP00000"))
        Dim db As String = Path.Combine(PageTests.DataDirectory, "CAS.db")
        ' With CAS.db moved away the search fails; tests run one at a time, so no other test meets
        ' the missing file. Finally deletes any file the failed open left at that path and puts
        ' the database back, even if the post throws.
        File.Move(db, db & ".bak")
        Try
            page = _browser.Post("btnSearch", "", "txtIpNumber=IP000001")
        Finally
            File.Delete(db)
            File.Move(db & ".bak", db)
        End Try
        Assert.Contains("ShowError('Error','Search failed');", page)
        ' The failure is logged with the name of the method that caught it.
        Assert.Contains("Method : SearchPatient", File.ReadAllText(Path.Combine(PageTests.DataDirectory, "Error.log")))
    End Sub

    <Fact>
    Public Sub SearchCombinesFieldsWithAndMatchesLikeAnywhereAndReadsTheBirthDate()
        _browser.SignIn()
        ' Name and gender are combined with AND; the upper-case ALI still matches, since the name
        ' is matched anywhere.
        _browser.Post("btnSearch", "", "txtSearchFullName=ALI", "txtSearchGender=f")
        Assert.Equal({"IP000002"}, _browser.IpNumbers())
        ' The earlier fields are emptied so that only the birth date, written dd/MM/yyyy, filters.
        _browser.Post("btnSearch", "", "txtSearchFullName=", "txtSearchGender=", "txtSearchDOB=30/07/2001")
        Assert.Equal({"IP000004"}, _browser.IpNumbers())
    End Sub

    <Fact>
    Public Sub PagingRerunsTheSearchOnTheNextPage()
        _browser.SignIn()
        ' With hidHeight=2 the test expects pages of two rows.
        _browser.Post("btnSearch", "", "txtSearchFullName=ali", "hidHeight=2")
        Assert.Equal({"IP000001", "IP000003"}, _browser.IpNumbers())
        ' Page$2 is the grid's paging argument; the search runs again with the fields still held
        ' in Html.
        _browser.Post("grdPatients", "Page$2")
        Assert.Equal({"IP000002", "IP000004"}, _browser.IpNumbers())
    End Sub

    <Fact>
    Public Sub SelectSwitchesToTheCurrentAdmission()
        _browser.SignIn()
        _browser.Post("btnSearch", "", "txtSearchPatientID=P000001")
        ' ctl02 is the grid's first data row; the expected call carries the current admission
        ' IP000003, its URL-encoded date and D030.
        Assert.Contains("SwitchtoRequestEntryPage('P000001','IP000003','10%2f12%2f2026','D030','')", _browser.Post("grdPatients$ctl02$btnSelect", ""))
    End Sub

    <Fact>
    Public Sub CancelSwitchesForThePatientInPatIdWithNoAdmissionOnceDischarged()
        _browser.SignIn()
        ' PatId is posted directly; for P000002, with no current admission, every admission
        ' argument is empty.
        Assert.Contains("SwitchtoRequestEntryPage('P000004','IP000004','12%2f12%2f2026','D010','')", _browser.Post("BtnCancel", "", "PatId=P000004"))
        Assert.Contains("SwitchtoRequestEntryPage('P000002','','','','')", _browser.Post("BtnCancel", "", "PatId=P000002"))
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheFieldsAndHidesTheList()
        _browser.SignIn()
        _browser.Post("btnSearch", "", "txtSearchFullName=ali")
        ' Clear is expected to hide the result list and empty the typed name.
        Dim page As String = _browser.Post("btnClear", "")
        Assert.DoesNotContain("SearchListDiv", page)
        Assert.DoesNotContain("value=""ali""", page)
    End Sub
End Class
