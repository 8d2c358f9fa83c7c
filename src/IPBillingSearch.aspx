<%@ Page AutoEventWireup="false" CodeBehind="IPBillingSearch.aspx.vb" Inherits="Radiology_IPBillingSearch" %>
<!DOCTYPE html>
<html>
<head>
    <title>In-patient search</title>
    <script src="node_modules/jquery/dist/jquery.min.js"></script>
    <script>
        // Each warning is added below the others; a new search clears them.
        function ShowError(title, message) {
            $('#divMessage').append($('<div>').text(title + ': ' + message)).show();
        }
        // The request entry page belongs to the larger system; the server has encoded the values.
        function SwitchtoRequestEntryPage(patientNo, ipNo, admitDate, doctorCode, bedNo) {
            location.href = 'RequestEntry.aspx?PatientNo=' + patientNo + '&IpNo=' + ipNo + '&AdmitDate=' + admitDate + '&DoctorCode=' + doctorCode + '&BedNo=' + bedNo;
        }
        // The server takes the grid's page size from the rows that fit the window.
        function SetPageRows() {
            $('#hidHeight').val(Math.floor(($(window).height() - 200) / 24));
        }
    </script>
</head>
<body>
    <div id="divPatientTitle" runat="server"><h2>In-patient search</h2></div>
    <div id="divMessage" style="display: none; color: #a00"></div>
    <form id="PatientSelect" runat="server">
        <asp:ScriptManager ID="ScriptManager2" runat="server" />
        <div id="AppSearch" runat="server">
            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                    <label>Patient no <input id="txtSearchPatientID" runat="server" type="text" /></label>
                    <label>IP no <input id="txtIpNumber" runat="server" type="text" /></label>
                    <label>Mobile <input id="txtSearchMobile" runat="server" type="text" /></label>
                    <label>Full name <input id="txtSearchFullName" runat="server" type="text" /></label>
                    <label>Gender <input id="txtSearchGender" runat="server" type="text" /></label>
                    <button id="btnSearch" runat="server" type="button" onclick="SetPageRows();">Search</button>
                    <button id="btnClear" runat="server" type="button">Clear</button>
                    <br />
                    <label>Birth date (dd/MM/yyyy) <input id="txtSearchDOB" runat="server" type="text" /></label>
                    <label>E-mail <input id="txtSearchEmail" runat="server" type="text" /></label>
                    <label>Nationality <input id="txtSearchNationality" runat="server" type="text" /></label>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <asp:UpdateProgress ID="UpdateProgess1" runat="server"><ProgressTemplate>Searching...</ProgressTemplate></asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanel2" runat="server">
            <ContentTemplate>
                <input id="hidHeight" runat="server" type="hidden" />
                <input id="PatId" runat="server" type="hidden" />
                <input id="BtnCancel" runat="server" type="button" value="Cancel" />
                <div id="SearchListDiv" runat="server">
                    <asp:GridView ID="grdPatients" runat="server" AllowPaging="true" AutoGenerateColumns="false">
                        <Columns>
                            <asp:TemplateField>
                                <ItemTemplate><asp:LinkButton ID="btnSelect" runat="server" Text="Select" CommandName="SelectItem" CommandArgument='<%# Eval("PtNo") %>' /></ItemTemplate>
                            </asp:TemplateField>
                            <asp:BoundField DataField="PtNo" HeaderText="Patient no" />
                            <asp:BoundField DataField="IpNo" HeaderText="IP no" />
                            <asp:BoundField DataField="PtFullName" HeaderText="Full name" />
                            <asp:BoundField DataField="PtGender" HeaderText="Gender" />
                            <asp:BoundField DataField="PtDOB" HeaderText="Birth date" DataFormatString="{0:dd/MM/yyyy}" />
                            <asp:BoundField DataField="PtMobile" HeaderText="Mobile" />
                            <asp:BoundField DataField="PtEmail" HeaderText="E-mail" />
                            <asp:BoundField DataField="PtNationality" HeaderText="Nationality" />
                            <asp:BoundField DataField="AdmitDate" HeaderText="Admitted" DataFormatString="{0:dd/MM/yyyy HH:mm}" />
                        </Columns>
                    </asp:GridView>
                </div>
                <div id="AppHistoryDiv" runat="server"><asp:GridView ID="AppHistoryGrid" runat="server" /></div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
