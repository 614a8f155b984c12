''' <summary>
''' Code-behind of admin/login.aspx: checks the user name and password against the config file and
''' signs the user in.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' InitAdmin(False) skips the session check but still loads the stored user name and password.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        InitAdmin(False)
        If sAction = "LOGIN" Then
            Dim s_Username, s_Password
            s_Username = Trim(Request.Form("usr"))
            s_Password = Trim(Request.Form("pwd"))
            If s_Username = "" Or s_Password = "" Then GoError("请输入用户名和密码！")
            If Not IsSafeStr(s_Username) Or Not IsSafeStr(s_Password) Then GoError("用户名或密码中含有非法字符！")
            ' On a match the user is stored under the session key that InitAdmin(True) checks, and
            ' Response.Redirect ends the request, so GoError runs only on a mismatch.
            If s_Username = sUsername And s_Password = sPassword Then
                Session("eWebEditor_User") = s_Username
                Response.Redirect("config.aspx")
            End If
            GoError("用户名或密码错误！")
        End If
        ' Reached only when no login action was posted.
        mPublic.Header()
        Response.Write("<form action='login.aspx?action=login' method=post><table border=0 cellpadding=4 cellspacing=0 align=center>")
        Response.Write("<tr><td>用户名：</td><td><input type=text name=usr size=20></td></tr>")
        Response.Write("<tr><td>密　码：</td><td><input type=password name=pwd size=20></td></tr>")
        Response.Write("<tr><td colspan=2 align=center><input type=submit value='登录'></td></tr></table></form>")
        Footer()
    End Sub
End Class
