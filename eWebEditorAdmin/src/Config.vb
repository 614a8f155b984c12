''' <summary>
''' Code-behind of admin/config.aspx: shows the account, styles and toolbars of the config file, and
''' on its save action writes them back through WriteConfig.
''' </summary>
Public Class Config
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' InitAdmin(True) ends the request for a visitor who is not signed in; otherwise it loads the
    ''' config file into the module's per-thread fields that everything below reads.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        InitAdmin(True)
        ' A config file without style or toolbar lines gives Nothing; an array holding only the
        ' unused element 0 stands for none.
        If aStyle Is Nothing Then aStyle = New Object(0) {}
        If aToolbar Is Nothing Then aToolbar = New Object(0) {}
        ' DoSave ends the request either through GoError or through Response.Redirect, so ShowForm
        ' runs only when the page is not saving.
        If sAction = "SAVE" Then DoSave()
        ShowForm()
    End Sub

    Private Sub ShowForm()
        Dim i, a_Toolbar
        ' Zero-based lists of style names and their 1-based indexes, used as the options of every
        ' toolbar's style select; with no styles both are empty.
        Dim a_Name(UBound(aStyle) - 1), a_Value(UBound(aStyle) - 1)
        For i = 1 To UBound(aStyle)
            a_Name(i - 1) = Split(aStyle(i), "|||")(0)
            a_Value(i - 1) = CStr(i)
        Next
        mPublic.Header()
        Response.Write("<p>" & outHTML(sPosition & "样式与工具栏配置") & "</p>")
        Response.Write("<form action='config.aspx?action=save' method=post><table border=1 cellpadding=3 cellspacing=0 align=center>")
        Response.Write("<tr><th colspan=5>帐号</th></tr>")
        Response.Write("<tr><td>用户名</td><td colspan=4><input type=text name=usr value=""" & inHTML(sUsername) & """></td></tr>")
        Response.Write("<tr><td>密码</td><td colspan=4><input type=password name=pwd value=""" & inHTML(sPassword) & """></td></tr>")
        Response.Write("<tr><th colspan=5>样式（名称留空即删除该样式及其工具栏）</th></tr>")
        For i = 1 To UBound(aStyle)
            Response.Write("<tr><td>" & i & "</td><td colspan=4><input type=text name=style" & i & " value=""" & inHTML(a_Name(i - 1)) & """></td></tr>")
        Next
        Response.Write("<tr><td>新增</td><td colspan=4><input type=text name=style0></td></tr>")
        Response.Write("<tr><th>样式</th><th>名称</th><th>按钮</th><th>排序</th><th>删除</th></tr>")
        For i = 1 To UBound(aToolbar)
            a_Toolbar = Split(aToolbar(i), "|||")
            ' Toolbar fields are style index, name, buttons and order; the delete box starts
            ' unticked.
            WriteToolbarRow(i, a_Name, a_Value, a_Toolbar(0), a_Toolbar(1), a_Toolbar(2), a_Toolbar(3), InitCheckBox("tdel" & i, "1", ""))
        Next
        ' Row 0 is the blank row for adding a toolbar, with "新增" in place of a delete box.
        WriteToolbarRow(0, a_Name, a_Value, "", "", "", "", "新增")
        Response.Write("</table><p align=center><input type=submit value='保存'></p></form>")
        Footer()
    End Sub

    Private Sub WriteToolbarRow(ByVal i, ByVal a_Name, ByVal a_Value, ByVal s_Style, ByVal s_Name, ByVal s_Buttons, ByVal s_Order, ByVal s_Last)
        ' Option values are style indexes, which WriteConfig matches against field 0 of each
        ' toolbar.
        Response.Write("<tr><td>" & InitSelect("tstyle" & i, a_Name, a_Value, s_Style, "", "") & "</td>")
        Response.Write("<td><input type=text name=tname" & i & " value=""" & inHTML(s_Name) & """></td>")
        Response.Write("<td><input type=text name=tbuttons" & i & " size=50 value=""" & inHTML(s_Buttons) & """></td>")
        Response.Write("<td><input type=text name=torder" & i & " size=4 value=""" & inHTML(s_Order) & """></td><td>" & s_Last & "</td></tr>")
    End Sub

    Private Sub DoSave()
        Dim i, a_Style
        sUsername = Trim(Request.Form("usr"))
        sPassword = Trim(Request.Form("pwd"))
        If sUsername = "" Or sPassword = "" Then GoError("请输入用户名和密码！")
        If Not IsSafeStr(sUsername) Or Not IsSafeStr(sPassword) Then GoError("用户名或密码中含有非法字符！")
        ' The new row (0) is kept when it has a name, the others unless their delete box is ticked.
        For i = 0 To UBound(aToolbar)
            ' Only rows that will be kept are checked, so a deleted or blank new row may hold any
            ' order; a kept non-numeric order would make WriteConfig's CLng throw.
            If IIf(i = 0, Request.Form("tname0") <> "", Request.Form("tdel" & i) = "") And Not IsNumeric(Request.Form("torder" & i)) Then
                GoError("工具栏的排序必须是数字！")
            End If
        Next
        For i = 1 To UBound(aStyle)
            a_Style = Split(aStyle(i), "|||")
            ' Only field 0, the name, is replaced, so for example "one|||x" renamed to "uno"
            ' becomes "uno|||x".
            a_Style(0) = Trim(Request.Form("style" & i))
            aStyle(i) = Join(a_Style, "|||")
        Next
        ' A new style goes at the end and so takes the next index.
        If Trim(Request.Form("style0")) <> "" Then aStyle = Append(aStyle, Trim(Request.Form("style0")))
        For i = 1 To UBound(aToolbar)
            ' A deleted toolbar becomes "", which WriteConfig skips.
            aToolbar(i) = IIf(Request.Form("tdel" & i) = "", ToolbarValue(i), "")
        Next
        If Request.Form("tname0") <> "" Then aToolbar = Append(aToolbar, ToolbarValue(0))
        WriteConfig()
        Response.Redirect("config.aspx")
    End Sub

    Private Function ToolbarValue(ByVal i) As String
        Return Request.Form("tstyle" & i) & "|||" & Request.Form("tname" & i) & "|||" & Request.Form("tbuttons" & i) & "|||" & Trim(Request.Form("torder" & i))
    End Function

    Private Function Append(ByVal a_List As Object(), ByVal s_Value As Object) As Object()
        ' With only the unused element 0 present, the value lands at index 1.
        ReDim Preserve a_List(UBound(a_List) + 1)
        a_List(UBound(a_List)) = s_Value
        Return a_List
    End Function
End Class
