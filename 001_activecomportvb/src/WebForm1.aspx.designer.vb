Option Strict Off
Option Explicit On

Partial Public Class WebForm1

  '''<summary>
  '''Label4 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Label4 As System.Web.UI.WebControls.Label

  '''<summary>
  '''_ctlBaudrate control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents _ctlBaudrate As System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''Label2 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Label2 As System.Web.UI.WebControls.Label

  '''<summary>
  '''Label6 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Label6 As System.Web.UI.WebControls.Label

  '''<summary>
  '''Label3 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Label3 As System.Web.UI.WebControls.Label

  '''<summary>
  '''_ctlResponse control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents _ctlResponse As System.Web.UI.WebControls.TextBox

  '''<summary>
  '''Label1 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Label1 As System.Web.UI.WebControls.Label

  '''<summary>
  '''_ctlResult control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents _ctlResult As System.Web.UI.WebControls.Label

  '''<summary>
  '''_ctlDevice control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents _ctlDevice As System.Web.UI.WebControls.DropDownList

  '''<summary>
  '''_ctlSubmit control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents _ctlSubmit As System.Web.UI.WebControls.Button

  '''<summary>
  '''Label5 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Label5 As System.Web.UI.WebControls.Label

  '''<summary>
  '''_ctlCommand control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents _ctlCommand As System.Web.UI.WebControls.TextBox

End Class
