' Templates and HTML5 layouts. The single field of 0033-0035 carries a user template's values joined by ",":
' user id, type, name and, for 0033 and 0034, the template itself, last, so that it may hold commas.
Partial Public Class BizDAL

    Public Function GetUploadDownloadTemplate(ByVal strUserId As String, ByVal strType As String, ByVal strName As String) As String
        Return GetRows("HTML5", "select template_type, template_name, template_data, update_time from tbl_template where user_id = @p0 and (@p1 = '' or template_type = @p1) and (@p2 = '' or template_name = @p2) order by template_type, template_name", strUserId, strType, strName)
    End Function

    Public Function AddTemplate(ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "insert ignore into tbl_template (user_id, template_type, template_name, template_data, update_time) values (@p0, @p1, @p2, @p3, now())", Split(strTemplate, ",", 4))
    End Function

    Public Function EditTemplate(ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "update tbl_template set template_data = @p3, update_time = now() where user_id = @p0 and template_type = @p1 and template_name = @p2", Split(strTemplate, ",", 4))
    End Function

    Public Function DeleteTemplate(ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "delete from tbl_template where user_id = @p0 and template_type = @p1 and template_name = @p2", Split(strTemplate, ",", 4))
    End Function

    ' A user's own (customized) template, of any type, with its start-up windows.
    Public Function DeleteCustomizeTemplate(ByVal strUserId As String, ByVal strName As String) As String
        DeleteCustomizeTemplateWindowStartUp(strUserId, strName)
        Return ExecSql("HTML5", "delete from tbl_template where user_id = @p0 and template_name = @p1", strUserId, strName)
    End Function

    ' One of a user's HTML5 settings; strColumn is a column name of this class's own choosing.
    Private Function SetHtml5User(ByVal strColumn As String, ByVal strUserId As String, ByVal strValue As String) As String
        Return ExecSql("HTML5", "insert into tbl_html5_user (user_id, " & strColumn & ") values (@p0, @p1) on duplicate key update " & strColumn & " = @p1", strUserId, strValue)
    End Function

    Private Function GetHtml5User(ByVal strColumn As String, ByVal strUserId As String) As String
        Return GetRows("HTML5", "select " & strColumn & " from tbl_html5_user where user_id = @p0", strUserId)
    End Function

    ' The user's HTML5 template, and whether the set flow is on (Y or N).
    Public Function SetTemplateHTML5(ByVal strUserId As String, ByVal strTemplate As String, ByVal strSetFlow As String) As String
        Return ExecSql("HTML5", "insert into tbl_html5_user (user_id, template, set_flow) values (@p0, @p1, @p2) on duplicate key update template = @p1, set_flow = @p2", strUserId, strTemplate, strSetFlow)
    End Function

    Public Function GetHtml5UserTemplate(ByVal strUserId As String) As String
        Return GetHtml5User("template", strUserId)
    End Function

    Public Function GetHTML5SetFlow(ByVal strUserId As String) As String
        Return GetHtml5User("set_flow", strUserId)
    End Function

    Public Function SetHtml5GeneralConfig(ByVal strUserId As String, ByVal strConfig As String) As String
        Return SetHtml5User("general_config", strUserId, strConfig)
    End Function

    Public Function GetHtml5GeneralConfig(ByVal strUserId As String) As String
        Return GetHtml5User("general_config", strUserId)
    End Function

    ' The name of the standard template the user works with.
    Public Function SetHtml5StandardTemplate(ByVal strUserId As String, ByVal strName As String) As String
        Return SetHtml5User("standard_template", strUserId, strName)
    End Function

    Public Function GetHtml5StandardTemplate(ByVal strUserId As String) As String
        Return GetHtml5User("standard_template", strUserId)
    End Function

    Public Function SetCustomizeTemplateWindowStartUp(ByVal strUserId As String, ByVal strTemplate As String, ByVal strWindowId As String, ByVal strWindowType As String, ByVal strConfig As String) As String
        Return ExecSql("HTML5", "replace into tbl_startup_window (user_id, template_name, window_id, window_type, window_config) values (@p0, @p1, @p2, @p3, @p4)", strUserId, strTemplate, strWindowId, strWindowType, strConfig)
    End Function

    Public Function GetCustomizeTemplateWindowStartUp(ByVal strUserId As String) As String
        Return GetRows("HTML5", "select template_name, window_id, window_type, window_config from tbl_startup_window where user_id = @p0 order by template_name, window_id", strUserId)
    End Function

    ' The start-up windows of one of the user's templates.
    Public Function DeleteCustomizeTemplateWindowStartUp(ByVal strUserId As String, ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "delete from tbl_startup_window where user_id = @p0 and template_name = @p1", strUserId, strTemplate)
    End Function

    ' One window, from the start-up of every template of the user.
    Public Function DeleteCustomizeTemplateWindow(ByVal strUserId As String, ByVal strWindowId As String) As String
        Return ExecSql("HTML5", "delete from tbl_startup_window where user_id = @p0 and window_id = @p1", strUserId, strWindowId)
    End Function

End Class
