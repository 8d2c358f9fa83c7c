Partial Public Class Radiology_IPBillingSearch

    '''<summary>
    '''divPatientTitle control.
    '''</summary>
    Protected WithEvents divPatientTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ScriptManager2 control.
    '''</summary>
    Protected WithEvents ScriptManager2 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''txtSearchPatientID control.
    '''</summary>
    Protected WithEvents txtSearchPatientID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtIpNumber control.
    '''</summary>
    Protected WithEvents txtIpNumber As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtSearchMobile control.
    '''</summary>
    Protected WithEvents txtSearchMobile As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtSearchFullName control.
    '''</summary>
    Protected WithEvents txtSearchFullName As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtSearchGender control.
    '''</summary>
    Protected WithEvents txtSearchGender As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''btnSearch control.
    '''</summary>
    Protected WithEvents btnSearch As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''btnClear control.
    '''</summary>
    Protected WithEvents btnClear As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''txtSearchDOB control.
    '''</summary>
    Protected WithEvents txtSearchDOB As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtSearchEmail control.
    '''</summary>
    Protected WithEvents txtSearchEmail As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtSearchNationality control.
    '''</summary>
    Protected WithEvents txtSearchNationality As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''AppSearch control.
    '''</summary>
    Protected WithEvents AppSearch As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''UpdateProgess1 control.
    '''</summary>
    Protected WithEvents UpdateProgess1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''hidHeight control.
    '''</summary>
    Protected WithEvents hidHeight As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''PatId control.
    '''</summary>
    Protected WithEvents PatId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''BtnCancel control.
    '''</summary>
    Protected WithEvents BtnCancel As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''grdPatients control.
    '''</summary>
    Protected WithEvents grdPatients As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SearchListDiv control.
    '''</summary>
    Protected WithEvents SearchListDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''AppHistoryGrid control.
    '''</summary>
    Protected WithEvents AppHistoryGrid As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''AppHistoryDiv control.
    '''</summary>
    Protected WithEvents AppHistoryDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''UpdatePanel2 control.
    '''</summary>
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''PatientSelect control.
    '''</summary>
    Protected WithEvents PatientSelect As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
