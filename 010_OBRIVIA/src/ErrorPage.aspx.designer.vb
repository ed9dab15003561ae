Partial Public Class ErrorPage

    '''<summary>
    '''DetailedErrorPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DetailedErrorPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''InnerMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents InnerMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ErrorDetailedMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ErrorDetailedMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ErrorHandler control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ErrorHandler As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''InnerTrace control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents InnerTrace As Global.System.Web.UI.WebControls.Label
End Class
