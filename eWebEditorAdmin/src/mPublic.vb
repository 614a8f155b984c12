' Supports the admin pages. InitAdmin binds the current request objects, can turn away a session
' with no user, and loads style and toolbar entries plus a username and password from a config
' page by regex. Page helpers emit the header and footer, escape text, build select and checkbox
' markup, and report errors through a script alert. WriteConfig goes the other way: it rebuilds
' that config file from the arrays, renumbering styles and ordering each style's toolbars, so the
' same regex patterns can read it back.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Module mPublic
    ''' <summary>
    ''' Untyped, so they hold Object. aStyle and aToolbar hold "|||"-separated strings with real
    ''' entries from index 1.
    ''' </summary>
    <ThreadStatic()> Public sAction, sPosition, aStyle, aToolbar, sUsername, sPassword
    ''' <summary>
    ''' These names shadow the usual page objects. Only InitAdmin sets them, so every helper that
    ''' writes output or maps a path needs it to have run first on this thread.
    ''' </summary>
    <ThreadStatic()> Private Server, Session, Application, Request, Response
    ''' <summary>
    ''' Returns True once the config is loaded. When b_Logined is set and the session has no user,
    ''' it writes a script that sends the top window to login.aspx and ends the response instead.
    ''' </summary>
    Function InitAdmin(ByVal b_Logined As Boolean)
        Server = System.Web.HttpContext.Current.Server
        Session = System.Web.HttpContext.Current.Session
        Application = System.Web.HttpContext.Current.Application
        Request = System.Web.HttpContext.Current.Request
        Response = System.Web.HttpContext.Current.Response
        If b_Logined Then
            ' A missing session key compares equal to "" here, so it is treated the same as an
            ' empty user.
            If Session("eWebEditor_User") = "" Then
                Response.Write ("<script language=javascript>top.location.href='login.aspx';</script>")
                Response.End
                InitAdmin = False
                Exit Function
            End If
        End If
        sAction = UCase(Trim(Request.QueryString("action")))
        sPosition = "当前位置："
        Dim s_Config As String
        ' Every other helper in this module reads these fields, so InitAdmin has to run first on
        ' each request. They are kept per thread, and a page runs on one thread, so requests at the
        ' same time do not see each other's.
        s_Config = ReadFile("../aspx/config.aspx")
        ' Arrays come back with index 0 unused, which matches the loops in WriteConfig that start
        ' at 1.
        aStyle = getConfigArray("Style", s_Config)
        aToolbar = getConfigArray("Toolbar", s_Config)
        sUsername = getConfigString("Username", s_Config)
        sPassword = getConfigString("Password", s_Config)
        InitAdmin = True
    End Function
    ''' <summary>
    ''' Opens html and body, and Footer closes them, so a page calls Header before its content and
    ''' Footer after.
    ''' </summary>
    Sub Header()
        Response.Write ("<html><head>")
        Response.Write ("<meta http-equiv='Content-Type' content='text/html; charset=gb2312'><title>eWebEditor在线编辑器 - 后台管理</title><link rel='stylesheet' type='text/css' href='private.css'><script language='javascript' src='private.js'></script>")
        Response.Write ("</head>")
        Response.Write ("<body>")
        Response.Write ("<a name=top></a>")
    End Sub
    Sub Footer()
        Response.Write ("<table border=0 cellpadding=0 cellspacing=0 align=center width='100%'><tr><td height=40></td></tr><tr><td><hr size=1 color=#000000 width='60%' align=center></td></tr><tr><td align=center>Copyright " & " &copy; " & " 2003-2008 " & " <b>eWebEditor<font color=#CC0000>.net</font></b> <b>belmeNia<font color=#CC0000>.com</font></b>, All Rights Reserved .</td></tr><tr><td align=center><a href='mailto:service@belmenia.com'>service@belmenia.com</a></td></tr></table>")
        Response.Write ("</body></html>")
    End Sub
    ''' <summary>
    ''' Returns False as soon as any listed character appears, otherwise True, including for an
    ''' empty string. For example "abc_1" gives True and "a b" gives False because of the space.
    ''' </summary>
    Function IsSafeStr(ByVal str)
        Dim i, s_Not, strNot
        strNot = "' " + ChrW(&H3000) + "&<>?%,;:()`~!@#$^*{}[]|+-=" + Chr(34) + Chr(9) + " "
        s_Not = Len(strNot)
        IsSafeStr = True
        For i = 1 To s_Not
            If InStr(str, Mid(strNot, i, 1)) > 0 Then
                IsSafeStr = False
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' &amp; is replaced first so the entities made by the later replacements are not escaped
    ''' twice. Newlines become &lt;br&gt; for display, so "a&lt;b" plus a line feed gives
    ''' "a&amp;lt;b&lt;br&gt;". DBNull gives "".
    ''' </summary>
    Function outHTML(ByVal str)
        Dim s : s = str
        outHTML = ""
        If Not IsDBNull(s) Then
            s = Replace(s, "&", "&amp;")
            s = Replace(s, "<", "&lt;")
            s = Replace(s, ">", "&gt;")
            s = Replace(s, Chr(34), "&quot;")
            s = Replace(s, Chr(10), "<br>")
            outHTML = s
        End If
    End Function
    ''' <summary>
    ''' Same escaping as outHTML but keeps line feeds, as used for option values in InitSelect.
    ''' </summary>
    Function inHTML(ByVal str)
        Dim s : s = str
        inHTML = ""
        If Not IsDBNull(s) Then
            s = Replace(s, "&", "&amp;")
            s = Replace(s, "<", "&lt;")
            s = Replace(s, ">", "&gt;")
            s = Replace(s, Chr(34), "&quot;")
            inHTML = s
        End If
    End Function
    Sub GoError(ByVal str)
        ' str goes straight into a single-quoted script string. The \n\n inside the literal adds a
        ' blank line in the alert, and Response.End stops the rest of the page.
        Response.Write("<script language=javascript>alert('" & str & "\n\n系统将自动返回前一页面...');history.back();</script>")
        Response.End()
    End Sub
    ''' <summary>
    ''' Counts each character, plus one more for each whose code is above 255 after a negative code
    ''' is shifted by 65536. So two ASCII letters and one Chinese character count as 4.
    ''' </summary>
    Function GetTrueLen(ByVal str)
        Dim iLen, iChar, i
        iLen = Len(str)
        GetTrueLen = iLen
        For i = 1 To iLen
            iChar = Asc(Mid(str, i, 1))
            If iChar < 0 Then iChar = iChar + 65536
            If iChar > 255 Then GetTrueLen = GetTrueLen + 1
        Next
    End Function
    Sub WriteConfig()
        Dim s_Config, s_Style, s_Toolbar, i_Style
        Dim a_Style, a_Toolbar, a_Sort, i_Toolbar, a_T, i, j, a_TValue
        s_Config = ""
        s_Config = s_Config & "<%@ Page Language=" & Chr(34) & "vb" & Chr(34) & "%>" & vbCrLf
        s_Config = s_Config & "<%" & vbCrLf
        ' Every value passes through ConfigValue so it stays on its own comment line inside the <%
        ' %> block.
        s_Config = s_Config & "'Username = " & Chr(34) & ConfigValue(sUsername) & Chr(34) & vbCrLf
        s_Config = s_Config & "'Password = " & Chr(34) & ConfigValue(sPassword) & Chr(34) & vbCrLf
        s_Config = s_Config & vbCrLf
        i_Style = 0
        s_Style = ""
        i_Toolbar = 0
        s_Toolbar = ""
        Dim s_Key, s_KeyList
        ' Styles with an empty first field are dropped. i_Style counts only the kept ones, so if
        ' style 2 is dropped, style 3 is written second and its toolbars carry 2.
        For i = 1 To UBound(aStyle)
            If aStyle(i) <> "" Then
                a_Style = Split(aStyle(i), "|||")
                If a_Style(0) <> "" Then
                    i_Style = i_Style + 1
                    s_Style = s_Style & "'Style = " & Chr(34) & ConfigValue(aStyle(i)) & Chr(34) & vbCrLf
                    s_KeyList = ""
                    s_Key = ""
                    ' Collects the index of each toolbar whose first field equals the original
                    ' style number i, with its fourth field as the sort key, both as "|"-joined
                    ' lists.
                    For j = 1 To UBound(aToolbar)
                        If aToolbar(j) <> "" Then
                            a_Toolbar = Split(aToolbar(j), "|||")
                            If a_Toolbar(0) = CStr(i) Then
                                If s_Key <> "" Then
                                    s_Key = s_Key & "|"
                                    s_KeyList = s_KeyList & "|"
                                End If
                                s_Key = s_Key & CStr(j)
                                s_KeyList = s_KeyList & a_Toolbar(3)
                            End If
                        End If
                    Next
                    If s_Key <> "" Then
                        a_Sort = Split(s_Key, "|")
                        ' Keys are converted to Long so the sort compares numbers, placing 10
                        ' after 9. A key that is not numeric makes CLng throw.
                        a_T = New ArrayList(Split(s_KeyList, "|")).ToArray()
                        For j = 0 To UBound(a_T)
                            a_T(j) = CLng(a_T(j))
                        Next
                        a_Sort = Sort(a_Sort, a_T)
                        For j = 0 To UBound(a_Sort)
                            i_Toolbar = i_Toolbar + 1
                            a_Toolbar = Split(aToolbar(a_Sort(j)), "|||")
                            ' The style number is replaced with the renumbered i_Style. Fields 1
                            ' to 3 are kept, and any field after the fourth is not written.
                            a_TValue = i_Style & "|||" & a_Toolbar(1) & "|||" & a_Toolbar(2) & "|||" & a_Toolbar(3)
                            s_Toolbar = s_Toolbar & "'Toolbar = " & Chr(34) & ConfigValue(a_TValue) & Chr(34) & vbCrLf
                        Next
                    End If
                End If
            End If
        Next
        ' Style lines come before toolbar lines, and WriteFile replaces the whole file.
        s_Config = s_Config & s_Style & vbCrLf & s_Toolbar & "%>"
        WriteFile("../aspx/config.aspx", s_Config)
    End Sub
    ''' <summary>
    ''' Removes CR, LF and the Unicode line breaks, then collapses "%&gt;" until none is left. This
    ''' keeps the value inside the script block and on one line, where the (.*) pattern can match
    ''' it.
    ''' </summary>
    Private Function ConfigValue(ByVal s_Value) As String
        Dim s As String = CStr(s_Value)
        If s Is Nothing Then Return ""
        s = s.Replace(vbCr, "").Replace(vbLf, "")
        s = s.Replace(ChrW(&H85), "").Replace(ChrW(&H2028), "").Replace(ChrW(&H2029), "")
        Do While s.IndexOf("%>") >= 0
            s = s.Replace("%>", "%")
        Loop
        Return s
    End Function
    ''' <summary>
    ''' Bubble sort, ascending on aryOrder, swapping aryValue in step and repeating passes until
    ''' none swaps. Ties are never swapped, so they keep their order. Values {5,7,9} with keys
    ''' {3,1,2} come back as {7,9,5}. Both arrays are changed in place.
    ''' </summary>
    Function Sort(aryValue, aryOrder)
        Dim bMove, k, temp
        bMove = True
        Do While bMove <> False
            bMove = False
            For k = 0 To UBound(aryOrder)
                If k = UBound(aryOrder) Then
                    Exit For
                End If
                If aryOrder(k) > aryOrder(k + 1) Then
                    temp = aryOrder(k)
                    aryOrder(k) = aryOrder(k + 1)
                    aryOrder(k + 1) = temp

                    temp = aryValue(k)
                    aryValue(k) = aryValue(k + 1)
                    aryValue(k + 1) = temp
                    bMove = True
                End If
            Next
        Loop
        Sort = aryValue
    End Function
    ''' <summary>
    ''' a_Value runs in parallel with a_Name, which sets the length. A non-empty s_AllName adds a
    ''' leading empty-value option. s_FieldName and s_Attribute go in unescaped.
    ''' </summary>
    Function InitSelect(ByVal s_FieldName, ByVal a_Name, ByVal a_Value, ByVal v_InitValue, ByVal s_AllName, ByVal s_Attribute)
        Dim i, s_Str
        s_Str = "<select name='" & s_FieldName & "' size=1 " & s_Attribute & ">"
        If s_AllName <> "" Then
            s_Str = s_Str & "<option value=''>" & s_AllName & "</option>"
        End If
        For i = 0 To UBound(a_Name)
            s_Str = s_Str & "<option value=" & Chr(34) & inHTML(a_Value(i)) & Chr(34)
            If a_Value(i) = v_InitValue Then s_Str = s_Str & " selected"
            s_Str = s_Str & ">" & outHTML(a_Name(i)) & "</option>"
        Next
        s_Str = s_Str & "</select>"
        InitSelect = s_Str
    End Function
    Function InitCheckBox(ByVal s_FieldName, ByVal s_Value, ByVal s_InitValue)
        ' Marks the box checked only when the value equals s_InitValue.
        If s_Value = s_InitValue Then
            InitCheckBox = "<input type=checkbox name='" & s_FieldName & "' value='" & s_Value & "' checked>"
        Else
            InitCheckBox = "<input type=checkbox name='" & s_FieldName & "' value='" & s_Value & "'>"
        End If
    End Function
    ''' <summary>
    ''' Matches 'Key = "..." ignoring case. The loop keeps overwriting, so the last match in the
    ''' file wins, and no match gives "". The greedy (.*) runs to the last quote on the line.
    ''' </summary>
    Function getConfigString(ByVal s_Key As String, ByVal s_Config As String) As String
        Dim mc As MatchCollection, m As Match
        Dim s_reg As String
        s_reg = "'" & s_Key & " = " & Chr(34) & "(.*)" & Chr(34)
        mc = Regex.Matches(s_Config, s_reg, RegexOptions.IgnoreCase)
        Dim s_Result As String
        s_Result = ""
        For Each m In mc
            s_Result = m.Groups(1).Value
        Next
        getConfigString = s_Result
    End Function
    ''' <summary>
    ''' Collects every match in file order from index 1. With no match s_Result is never sized, so
    ''' Nothing is returned.
    ''' </summary>
    Function getConfigArray(ByVal s_Key As String, ByVal s_Config As String)
        Dim mc As MatchCollection, m As Match
        Dim i, s_Result()
        Dim s_reg As String
        s_reg = "'" & s_Key & " = " & Chr(34) & "(.*)" & Chr(34)
        mc = Regex.Matches(s_Config, s_reg, RegexOptions.IgnoreCase)
        i = 0
        For Each m In mc
            i = i + 1
            ReDim Preserve s_Result(i)
            s_Result(i) = m.Groups(1).Value
        Next
        getConfigArray = s_Result
    End Function
    ''' <summary>
    ''' The path is mapped relative to the current request. It reads with the system default ANSI
    ''' encoding, which WriteFile also uses, so a rewrite keeps the same bytes for the same text.
    ''' </summary>
    Function ReadFile(ByVal s_FileName) As String
        Dim objStream As StreamReader, s_SaveString As String, s_Path As String
        s_Path = Server.Mappath(s_FileName)
        objStream = New StreamReader(s_Path, System.Text.Encoding.Default)
        s_SaveString = objStream.ReadToEnd()
        objStream.Close()
        objStream = Nothing
        ReadFile = s_SaveString
    End Function
    Sub WriteFile(ByVal s_FileName, ByVal s_Text)
        Dim s_Path As String, objStream As StreamWriter
        s_Path = Server.MapPath(s_FileName)
        ' False means the file is overwritten rather than appended to.
        objStream = New StreamWriter(s_Path, False, System.Text.Encoding.Default)
        objStream.Write(s_Text)
        objStream.Close()
    End Sub
End Module
