Partial Public Class ScheduleMonthsWindow

    '''<summary>
    '''monthsCheckboxGroup control.
    '''</summary>
    '''<remarks>
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents monthsCheckboxGroup As Global.Coolite.Ext.Web.CheckboxGroup

    '''<summary>
    '''monthsFieldSet control.
    '''</summary>
    '''<remarks>
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents monthsFieldSet As Global.Coolite.Ext.Web.FieldSet

    '''<summary>
    '''okButton control.
    '''</summary>
    '''<remarks>
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents okButton As Global.Coolite.Ext.Web.Button

    '''<summary>
    '''dialog control.
    '''</summary>
    '''<remarks>
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dialog As Global.Coolite.Ext.Web.Window
End Class
