Option Strict On
Option Explicit On


Partial Public Class TaskSettings

	'''<summary>
	'''stopTaskStore control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents stopTaskStore As Global.Coolite.Ext.Web.Store

	'''<summary>
	'''stopTaskComboBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents stopTaskComboBox As Global.Coolite.Ext.Web.ComboBox

	'''<summary>
	'''userContextCheckBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents userContextCheckBox As Global.Coolite.Ext.Web.Checkbox
End Class
