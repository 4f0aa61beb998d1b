Partial Public Class clsTestForm

    '''<summary>
    '''cmdNewOrder control.
    '''</summary>
    Protected WithEvents cmdNewOrder As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtTimer control.
    '''</summary>
    Protected WithEvents txtTimer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalTime control.
    '''</summary>
    Protected WithEvents txtTotalTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdVerifyCard control.
    '''</summary>
    Protected WithEvents cmdVerifyCard As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtCompleted control.
    '''</summary>
    Protected WithEvents txtCompleted As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdCheckStock control.
    '''</summary>
    Protected WithEvents cmdCheckStock As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdIssueHolds control.
    '''</summary>
    Protected WithEvents cmdIssueHolds As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtItemsTotal control.
    '''</summary>
    Protected WithEvents txtItemsTotal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdShipOrder control.
    '''</summary>
    Protected WithEvents cmdShipOrder As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdBulkOrders control.
    '''</summary>
    Protected WithEvents cmdBulkOrders As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdHaltBulk control.
    '''</summary>
    Protected WithEvents cmdHaltBulk As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtExpDate control.
    '''</summary>
    Protected WithEvents txtExpDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCardName control.
    '''</summary>
    Protected WithEvents txtCardName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtZipCode control.
    '''</summary>
    Protected WithEvents txtZipCode As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtReqdShipDate control.
    '''</summary>
    Protected WithEvents txtReqdShipDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCardID control.
    '''</summary>
    Protected WithEvents txtCardID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCustID control.
    '''</summary>
    Protected WithEvents txtCustID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdInitialize control.
    '''</summary>
    Protected WithEvents cmdInitialize As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblTitle control.
    '''</summary>
    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblOrderID control.
    '''</summary>
    Protected WithEvents lblOrderID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtShipToID control.
    '''</summary>
    Protected WithEvents txtShipToID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtOrderTotal control.
    '''</summary>
    Protected WithEvents txtOrderTotal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtHoldMsg control.
    '''</summary>
    Protected WithEvents txtHoldMsg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblCardType control.
    '''</summary>
    Protected WithEvents lblCardType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkUseMiraLix control.
    '''</summary>
    Protected WithEvents chkUseMiraLix As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkUseWS control.
    '''</summary>
    Protected WithEvents chkUseWS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtVerifyStatus control.
    '''</summary>
    Protected WithEvents txtVerifyStatus As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkGetUPS control.
    '''</summary>
    Protected WithEvents chkGetUPS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtOutsourced control.
    '''</summary>
    Protected WithEvents txtOutsourced As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblOutsourced control.
    '''</summary>
    Protected WithEvents lblOutsourced As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtNoStock control.
    '''</summary>
    Protected WithEvents txtNoStock As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNoStock control.
    '''</summary>
    Protected WithEvents lblNoStock As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtInStock control.
    '''</summary>
    Protected WithEvents txtInStock As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkPartialShipmentsOK control.
    '''</summary>
    Protected WithEvents chkPartialShipmentsOK As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtCardNumber control.
    '''</summary>
    Protected WithEvents txtCardNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAction control.
    '''</summary>
    Protected WithEvents txtAction As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblCardNumber control.
    '''</summary>
    Protected WithEvents lblCardNumber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblFreight control.
    '''</summary>
    Protected WithEvents lblFreight As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHoldAmt control.
    '''</summary>
    Protected WithEvents lblHoldAmt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblAction control.
    '''</summary>
    Protected WithEvents lblAction As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtOrderID control.
    '''</summary>
    Protected WithEvents txtOrderID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtHoldAmt control.
    '''</summary>
    Protected WithEvents txtHoldAmt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCardType control.
    '''</summary>
    Protected WithEvents txtCardType As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFreight control.
    '''</summary>
    Protected WithEvents txtFreight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkSalesTax control.
    '''</summary>
    Protected WithEvents chkSalesTax As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lblOrderTotal control.
    '''</summary>
    Protected WithEvents lblOrderTotal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblInStock control.
    '''</summary>
    Protected WithEvents lblInStock As Global.System.Web.UI.WebControls.Label
End Class
