Partial Public Class Insurance_DLInvoiceDetails

    '''<summary>
    '''ScriptManager2 control.
    '''</summary>
    Protected WithEvents ScriptManager2 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''divErrorMsg control.
    '''</summary>
    Protected WithEvents divErrorMsg As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''updateProgress1 control.
    '''</summary>
    Protected WithEvents updateProgress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''spnCeil control.
    '''</summary>
    Protected WithEvents spnCeil As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblCeil control.
    '''</summary>
    Protected WithEvents lblCeil As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hdnDecimal control.
    '''</summary>
    Protected WithEvents hdnDecimal As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''divItemSelection control.
    '''</summary>
    Protected WithEvents divItemSelection As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''UpdatePanelDiagno control.
    '''</summary>
    Protected WithEvents UpdatePanelDiagno As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Gets a strongly typed reference to the Profile object.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Gets a strongly typed reference to the global.asax object.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
