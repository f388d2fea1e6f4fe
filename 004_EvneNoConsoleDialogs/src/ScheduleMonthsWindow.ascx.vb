Partial Public Class ScheduleMonthsWindow
	Inherits System.Web.UI.UserControl
End Class
