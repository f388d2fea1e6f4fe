Option Strict On
Option Explicit On


Partial Public Class EditPolicySettingDialog

	'''<summary>
	'''nameLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents nameLabel As Global.Coolite.Ext.Web.Label

	'''<summary>
	'''tabPanel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents tabPanel As Global.Coolite.Ext.Web.TabPanel

	'''<summary>
	'''explanationHtmlEditor control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents explanationHtmlEditor As Global.Coolite.Ext.Web.HtmlEditor

	'''<summary>
	'''dialog control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents dialog As Global.Coolite.Ext.Web.Window

	'''<summary>
	'''okButton control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents okButton As Global.Coolite.Ext.Web.Button

	'''<summary>
	'''resetSettingButton control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents resetSettingButton As Global.Coolite.Ext.Web.Button
End Class
