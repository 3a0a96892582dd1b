Partial Public Class BloodBank_BulkWholeBloodBag

    '''<summary>
    '''divPatientTitle control.
    '''</summary>
    Protected WithEvents divPatientTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''imgPhoto control.
    '''</summary>
    Protected WithEvents imgPhoto As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''UpdPanel2 control.
    '''</summary>
    Protected WithEvents UpdPanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''rptBloodBagStock control.
    '''</summary>
    Protected WithEvents rptBloodBagStock As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''LBLnodataApproved control.
    '''</summary>
    Protected WithEvents LBLnodataApproved As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PRLeftDiv control.
    '''</summary>
    Protected WithEvents PRLeftDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtProcessCodeSearch control.
    '''</summary>
    Protected WithEvents txtProcessCodeSearch As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtBleedCodeSearch control.
    '''</summary>
    Protected WithEvents txtBleedCodeSearch As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtBloodGroupSearch control.
    '''</summary>
    Protected WithEvents txtBloodGroupSearch As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtWholeBloodBagNoSearch control.
    '''</summary>
    Protected WithEvents txtWholeBloodBagNoSearch As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtComponentSearch control.
    '''</summary>
    Protected WithEvents txtComponentSearch As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtComponentBloodBagNoSearch control.
    '''</summary>
    Protected WithEvents txtComponentBloodBagNoSearch As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtProcessedBySearch control.
    '''</summary>
    Protected WithEvents txtProcessedBySearch As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''btnSearch control.
    '''</summary>
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClose control.
    '''</summary>
    Protected WithEvents btnClose As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TxtInit control.
    '''</summary>
    Protected WithEvents TxtInit As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''grdCampDetails control.
    '''</summary>
    Protected WithEvents grdCampDetails As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''LBLgridNodataError control.
    '''</summary>
    Protected WithEvents LBLgridNodataError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PNLinfo control.
    '''</summary>
    Protected WithEvents PNLinfo As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnRegistration control.
    '''</summary>
    Protected WithEvents btnRegistration As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnViewSeparated control.
    '''</summary>
    Protected WithEvents btnViewSeparated As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnAddNew control.
    '''</summary>
    Protected WithEvents btnAddNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnRegClose control.
    '''</summary>
    Protected WithEvents btnRegClose As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''UPDpanel control.
    '''</summary>
    Protected WithEvents UPDpanel As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''btnCloseImgUpload control.
    '''</summary>
    Protected WithEvents btnCloseImgUpload As Global.System.Web.UI.HtmlControls.HtmlInputSubmit

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
