Imports System.Drawing
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain

''' <summary>The history grid's colouring and IsEmail on the page class itself, and the rules of the search that need no data.</summary>
Public Class PageTests
    ''' <summary>
    ''' Goes two folders up from the test binaries into the site's App_Data; SiteTests uses the same
    ''' folder for CAS.db and Error.log.
    ''' </summary>
    Friend Shared ReadOnly DataDirectory As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "src", "App_Data"))

    Shared Sub New()
        ' AddToLogFile builds its path from DataDirectory, so it is set before any test here runs,
        ' and the log lands in the folder the tests read.
        AppDomain.CurrentDomain.SetData("DataDirectory", DataDirectory)
    End Sub

    ''' <summary>
    ''' Subclasses the page so the tests can set its history grid and call its colouring and IsEmail
    ''' outside a request.
    ''' </summary>
    Private Class HistoryPage
        Inherits Radiology_IPBillingSearch

        Public Function Colour(ByVal rows As DataTable) As GridView
            AppHistoryGrid = New GridView With {.DataSource = rows}
            AppHistoryGrid.DataBind()
            BindGridColor()
            Return AppHistoryGrid
        End Function

        Public Function RowColor(ByVal rowType As String) As Color
            Return SetRowColor(rowType)
        End Function
    End Class

    <Fact>
    Public Sub HistoryGridHighlightsRRowsHidesTheTypeColumnAndLogsErrors()
        Dim rows As New DataTable, page As New HistoryPage
        ' Six columns: the test reads index 5 as the row type and index 3 as the coloured cell.
        For i As Integer = 0 To 5
            rows.Columns.Add("C" & i)
        Next
        rows.Rows.Add("a", "b", "c", "d", "e", "R")
        rows.Rows.Add("a", "b", "c", "d", "e", "O")
        Dim grid As GridView = page.Colour(rows)
        Assert.Equal(Color.LightGoldenrodYellow, grid.Rows(0).Cells(3).BackColor)
        Assert.True(grid.Rows(1).Cells(3).BackColor.IsEmpty)
        ' Or, not OrElse, reads both flags; the assert passes only when the data cell and the
        ' header cell are both hidden.
        Assert.False(grid.Rows(0).Cells(5).Visible Or grid.HeaderRow.Cells(5).Visible)
        Assert.Equal(Color.LightYellow, page.RowColor("R"))
        Assert.Equal(Color.White, page.RowColor("O"))

        Dim log As String = Path.Combine(DataDirectory, "Error.log")
        ' Deleting the log first makes the later Contains see only this run's entry.
        File.Delete(log)
        HttpContext.Current = New HttpContext(New HttpRequest("", "http://localhost/IPBillingSearch.aspx", ""), New HttpResponse(TextWriter.Null))
        ' With C5 gone the row has no type cell, and the test expects Colour not to throw but to
        ' log "Method : BindGridColor" to Error.log.
        rows.Columns.Remove("C5")
        page.Colour(rows)
        Assert.Contains("Method : BindGridColor", File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub IsEmailChecksTheAddressPattern()
        Dim page As New HistoryPage
        ' Expected: dotted names and subdomains pass, while a domain with no dot or an address
        ' with no @ fails.
        Assert.True(page.IsEmail("al@example.com"))
        Assert.True(page.IsEmail("ahmed.ali@mail.example.org"))
        Assert.False(page.IsEmail("ahmed@examplecom"))
        Assert.False(page.IsEmail("ahmed.example.com"))
    End Sub

    <Fact>
    Public Sub PatientNumberConvertPadsASerialAndUpperCasesTheRest()
        Assert.Equal("P000012", New PatientBLL().PatientNumberConvert(" 12 "))
        ' An already formed number is only trimmed and upper-cased, giving the same stored form as
        ' the bare serial.
        Assert.Equal("P000012", New PatientBLL().PatientNumberConvert("p000012 "))
    End Sub

    <Fact>
    Public Sub ConvertToDateReadsOnlyTheGivenFormat()
        Dim result As Date
        Assert.True(New GenFunction().ConvertToDate("30/07/2001", result, "dd/MM/yyyy"))
        Assert.Equal(#7/30/2001#, result)
        ' The date is parsed with the invariant culture in the given format only, so the ISO form
        ' is refused.
        Assert.False(New GenFunction().ConvertToDate("2001-07-30", result, "dd/MM/yyyy"))
    End Sub
End Class
