<%@ Page Language="vb"%>
<%
'Username = "admin"
'Password = "admin"

'Style = "standard"
'Style = "mini"

'Toolbar = "1|||格式|||Bold|Italic|Underline|||1"
'Toolbar = "1|||插入|||Image|Table|Link|||2"
'Toolbar = "2|||简单|||Bold|Link|||1"
%>