Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Namespace Global.__ASP
Friend Class FastObjectFactory_enterpriseconsole_web

    Private Sub New()
        MyBase.New()
    End Sub

    Private Shared Function Create_ASP_global_asax() As Object
        Return New ASP.global_asax()
    End Function 'Create_ASP_global_asax

    Private Shared Function Create_ASP_default_aspx() As Object
        Return New ASP.default_aspx()
    End Function 'Create_ASP_default_aspx

    Private Shared Function Create_ASP_dialogs_clientupdatedialog_ascx() As Object
        Return New ASP.dialogs_clientupdatedialog_ascx()
    End Function 'Create_ASP_dialogs_clientupdatedialog_ascx

    Private Shared Function Create_ASP_dialogs_matchdataexcludedialog_ascx() As Object
        Return New ASP.dialogs_matchdataexcludedialog_ascx()
    End Function 'Create_ASP_dialogs_matchdataexcludedialog_ascx

    Private Shared Function Create_ASP_dialogs_editpolicysettingdialog_ascx() As Object
        Return New ASP.dialogs_editpolicysettingdialog_ascx()
    End Function 'Create_ASP_dialogs_editpolicysettingdialog_ascx

    Private Shared Function Create_ASP_dialogs_editendpointdialog_ascx() As Object
        Return New ASP.dialogs_editendpointdialog_ascx()
    End Function 'Create_ASP_dialogs_editendpointdialog_ascx

    Private Shared Function Create_ASP_dialogs_edittagdialog_ascx() As Object
        Return New ASP.dialogs_edittagdialog_ascx()
    End Function 'Create_ASP_dialogs_edittagdialog_ascx

    Private Shared Function Create_ASP_dialogs_scheduledayswindow_ascx() As Object
        Return New ASP.dialogs_scheduledayswindow_ascx()
    End Function 'Create_ASP_dialogs_scheduledayswindow_ascx

    Private Shared Function Create_ASP_dialogs_schedulemonthswindow_ascx() As Object
        Return New ASP.dialogs_schedulemonthswindow_ascx()
    End Function 'Create_ASP_dialogs_schedulemonthswindow_ascx

    Private Shared Function Create_ASP_dialogs_schedulecontrol_ascx() As Object
        Return New ASP.dialogs_schedulecontrol_ascx()
    End Function 'Create_ASP_dialogs_schedulecontrol_ascx

    Private Shared Function Create_ASP_dialogs_editpolicydialog_ascx() As Object
        Return New ASP.dialogs_editpolicydialog_ascx()
    End Function 'Create_ASP_dialogs_editpolicydialog_ascx

    Private Shared Function Create_ASP_dialogs_exportdialog_ascx() As Object
        Return New ASP.dialogs_exportdialog_ascx()
    End Function 'Create_ASP_dialogs_exportdialog_ascx

    Private Shared Function Create_ASP_dialogs_logindialog_ascx() As Object
        Return New ASP.dialogs_logindialog_ascx()
    End Function 'Create_ASP_dialogs_logindialog_ascx

    Private Shared Function Create_ASP_dialogs_locationpropertiesdialog_ascx() As Object
        Return New ASP.dialogs_locationpropertiesdialog_ascx()
    End Function 'Create_ASP_dialogs_locationpropertiesdialog_ascx

    Private Shared Function Create_ASP_dialogs_logdataexcludedialog_ascx() As Object
        Return New ASP.dialogs_logdataexcludedialog_ascx()
    End Function 'Create_ASP_dialogs_logdataexcludedialog_ascx

    Private Shared Function Create_ASP_dialogs_tasksettings_ascx() As Object
        Return New ASP.dialogs_tasksettings_ascx()
    End Function 'Create_ASP_dialogs_tasksettings_ascx

    Private Shared Function Create_ASP_dialogs_adduserdialog_ascx() As Object
        Return New ASP.dialogs_adduserdialog_ascx()
    End Function 'Create_ASP_dialogs_adduserdialog_ascx

    Private Shared Function Create_ASP_dialogs_addroledialog_ascx() As Object
        Return New ASP.dialogs_addroledialog_ascx()
    End Function 'Create_ASP_dialogs_addroledialog_ascx

    Private Shared Function Create_ASP_dialogs_changepwddialog_ascx() As Object
        Return New ASP.dialogs_changepwddialog_ascx()
    End Function 'Create_ASP_dialogs_changepwddialog_ascx

    Private Shared Function Create_ASP_dialogs_dataselectordialog_ascx() As Object
        Return New ASP.dialogs_dataselectordialog_ascx()
    End Function 'Create_ASP_dialogs_dataselectordialog_ascx

    Private Shared Function Create_ASP_dialogs_searchnowdialog_ascx() As Object
        Return New ASP.dialogs_searchnowdialog_ascx()
    End Function 'Create_ASP_dialogs_searchnowdialog_ascx

    Private Shared Function Create_ASP_dialogs_editservicescheduledialog_ascx() As Object
        Return New ASP.dialogs_editservicescheduledialog_ascx()
    End Function 'Create_ASP_dialogs_editservicescheduledialog_ascx

    Private Shared Function Create_ASP_dialogs_exportscheduledialog_ascx() As Object
        Return New ASP.dialogs_exportscheduledialog_ascx()
    End Function 'Create_ASP_dialogs_exportscheduledialog_ascx

    Private Shared Function Create_ASP_dialogs_edittaskdialog_ascx() As Object
        Return New ASP.dialogs_edittaskdialog_ascx()
    End Function 'Create_ASP_dialogs_edittaskdialog_ascx

    Public Shared Function Create_ASP_Blue() As Object
        Dim c As Object = New ASP.Blue
        Return c
    End Function

    Public Shared Function Create_ASP__svn() As Object
        Dim c As Object = New ASP._svn
        Return c
    End Function

    Private Shared Function Create_ASP_flash_charts_export_aspx() As Object
        Return New ASP.flash_charts_export_aspx()
    End Function 'Create_ASP_flash_charts_export_aspx

    Private Shared Function Create_ASP_controls_policymanagmenttree_ascx() As Object
        Return New ASP.controls_policymanagmenttree_ascx()
    End Function 'Create_ASP_controls_policymanagmenttree_ascx

    Private Shared Function Create_ASP_controls_endpointsstatus_ascx() As Object
        Return New ASP.controls_endpointsstatus_ascx()
    End Function 'Create_ASP_controls_endpointsstatus_ascx

    Private Shared Function Create_ASP_controls_settingsroles_ascx() As Object
        Return New ASP.controls_settingsroles_ascx()
    End Function 'Create_ASP_controls_settingsroles_ascx

    Private Shared Function Create_ASP_controls_settingsservice_ascx() As Object
        Return New ASP.controls_settingsservice_ascx()
    End Function 'Create_ASP_controls_settingsservice_ascx

    Private Shared Function Create_ASP_controls_settingsresources_ascx() As Object
        Return New ASP.controls_settingsresources_ascx()
    End Function 'Create_ASP_controls_settingsresources_ascx

    Private Shared Function Create_ASP_controls_filterpanel_ascx() As Object
        Return New ASP.controls_filterpanel_ascx()
    End Function 'Create_ASP_controls_filterpanel_ascx

    Private Shared Function Create_ASP_controls_summary_ascx() As Object
        Return New ASP.controls_summary_ascx()
    End Function 'Create_ASP_controls_summary_ascx

    Private Shared Function Create_ASP_controls_settingscustom_ascx() As Object
        Return New ASP.controls_settingscustom_ascx()
    End Function 'Create_ASP_controls_settingscustom_ascx

    Private Shared Function Create_ASP_controls_treefilter_ascx() As Object
        Return New ASP.controls_treefilter_ascx()
    End Function 'Create_ASP_controls_treefilter_ascx

    Private Shared Function Create_ASP_controls_settingsad_ascx() As Object
        Return New ASP.controls_settingsad_ascx()
    End Function 'Create_ASP_controls_settingsad_ascx

    Private Shared Function Create_ASP_controls_endpointstree_ascx() As Object
        Return New ASP.controls_endpointstree_ascx()
    End Function 'Create_ASP_controls_endpointstree_ascx

    Private Shared Function Create_ASP_controls_settingsusers_ascx() As Object
        Return New ASP.controls_settingsusers_ascx()
    End Function 'Create_ASP_controls_settingsusers_ascx

    Private Shared Function Create_ASP_controls_reportstree_ascx() As Object
        Return New ASP.controls_reportstree_ascx()
    End Function 'Create_ASP_controls_reportstree_ascx

    Private Shared Function Create_ASP_controls_settingsmappings_ascx() As Object
        Return New ASP.controls_settingsmappings_ascx()
    End Function 'Create_ASP_controls_settingsmappings_ascx

    Private Shared Function Create_ASP_controls_matchdatahistory_ascx() As Object
        Return New ASP.controls_matchdatahistory_ascx()
    End Function 'Create_ASP_controls_matchdatahistory_ascx

    Private Shared Function Create_ASP_controls_policymanagementcontent_ascx() As Object
        Return New ASP.controls_policymanagementcontent_ascx()
    End Function 'Create_ASP_controls_policymanagementcontent_ascx

    Private Shared Function Create_ASP_controls_reports_ascx() As Object
        Return New ASP.controls_reports_ascx()
    End Function 'Create_ASP_controls_reports_ascx

    Private Shared Function Create_ASP_controls_logdata_ascx() As Object
        Return New ASP.controls_logdata_ascx()
    End Function 'Create_ASP_controls_logdata_ascx

    Private Shared Function Create_ASP_controls_settingsdata_ascx() As Object
        Return New ASP.controls_settingsdata_ascx()
    End Function 'Create_ASP_controls_settingsdata_ascx

    Private Shared Function Create_ASP_controls_matchdata_ascx() As Object
        Return New ASP.controls_matchdata_ascx()
    End Function 'Create_ASP_controls_matchdata_ascx

End Class 'FastObjectFactory_enterpriseconsole_web
End Namespace
