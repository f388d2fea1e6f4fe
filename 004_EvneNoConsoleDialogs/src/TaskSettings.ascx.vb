Partial Public Class TaskSettings
	Inherits System.Web.UI.UserControl
End Class
