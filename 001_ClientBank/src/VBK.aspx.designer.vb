Partial Public Class VBK

    '''<summary>
    '''con1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection

    '''<summary>
    '''cmd1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand

    '''<summary>
    '''Txt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Txt As System.Web.UI.WebControls.Label

    '''<summary>
    '''ErrTxt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
End Class
