Imports System.Globalization
Imports System.Threading
Imports Xunit

Public Class ModuleTests
    ''' <summary>
    ''' Two Username lines and two Style lines, so the tests can see which match wins; the first
    ''' Style value has "|||" inside it.
    ''' </summary>
    Private Const Config As String = "'Username = ""a""" & vbCrLf & "'Style = ""one|||x""" & vbCrLf & "'Username = ""b""" & vbCrLf & "'Style = ""two"""

    <Fact>
    Public Sub ConfigValues_LastMatchWinsAndArraysStartAtOne()
        ' getConfigString keeps the last match, so "b" wins over "a".
        Assert.Equal("b", getConfigString("Username", Config))
        Assert.Equal("", getConfigString("Password", Config))
        ' Element 0 is left as Nothing because the arrays are 1-based, and each Style value is
        ' returned whole, "|||" included.
        Assert.Equal(New Object() {Nothing, "one|||x", "two"}, getConfigArray("Style", Config))
        ' A key with no lines gives Nothing rather than an empty array.
        Assert.Null(getConfigArray("Toolbar", Config))
    End Sub

    <Fact>
    Public Sub IsSafeStr_RefusesEachListedCharacter()
        Assert.True(IsSafeStr("admin_1"))
        Assert.True(IsSafeStr(""))
        ' Each string adds exactly one character from IsSafeStr's list, among them the ideographic
        ' space and the tab.
        For Each s As String In New String() {"a b", "a" & ChrW(&H3000), "a" & vbTab, "a'", "a""", "a<", "a%", "a;", "a|", "a-"}
            Assert.False(IsSafeStr(s), s)
        Next
    End Sub

    <Fact>
    Public Sub OutHTML_BreaksLinesWhereInHTMLKeepsThem()
        ' "&" is replaced first, so the "&lt;" in the input becomes "&amp;lt;"; outHTML turns the
        ' line feed into "<br>" while inHTML keeps it.
        Assert.Equal("&amp;lt; &lt;b&gt; &quot;<br>x", outHTML("&lt; <b> """ & vbLf & "x"))
        Assert.Equal("&amp;lt; &lt;b&gt; &quot;" & vbLf & "x", inHTML("&lt; <b> """ & vbLf & "x"))
        Assert.Equal("", outHTML(DBNull.Value))
        Assert.Equal("", inHTML(DBNull.Value))
    End Sub

    <Fact>
    Public Sub GetTrueLen_CountsWideCharactersTwiceUnderZhCN()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' Asc depends on the thread culture's ANSI code page, so the culture is switched to zh-CN
        ' here and restored in Finally so later tests on this thread are not affected.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        Try
            Assert.Equal(4, GetTrueLen("ab中"))
            Assert.Equal(3, GetTrueLen("abc"))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub InitSelectAndInitCheckBox_MarkTheChosenValue()
        ' The "全部" option with an empty value comes first, names go through outHTML ("a&b" becomes
        ' "a&amp;b"), "2" is marked selected, and the extra attribute follows size=1.
        Assert.Equal("<select name='s' size=1 id=s><option value=''>全部</option><option value=""1"">a&amp;b</option><option value=""2"" selected>c</option></select>",
                     InitSelect("s", New Object() {"a&b", "c"}, New Object() {"1", "2"}, "2", "全部", "id=s"))
        Assert.Equal("<input type=checkbox name='c' value='1' checked>", InitCheckBox("c", "1", "1"))
        Assert.Equal("<input type=checkbox name='c' value='1'>", InitCheckBox("c", "1", ""))
    End Sub

    <Fact>
    Public Sub Sort_OrdersByTheSecondArrayAndKeepsTies()
        ' Trace with orders 2,1,2: k=0 swaps the first two, giving orders 1,2,2 and values b,a,c;
        ' at k=1, 2 > 2 is false, so "a" stays ahead of "c".
        Assert.Equal(New Object() {"b", "a", "c"}, Sort(New Object() {"a", "b", "c"}, New Object() {2L, 1L, 2L}))
    End Sub

    <Fact>
    Public Sub RequestFields_AreNotSharedBetweenConcurrentRequests()
        ' The barrier makes both threads set sUsername before either reads it back, so a shared
        ' field would make one thread read the other's value.
        Dim both As New Barrier(2)
        Dim seen(1) As Object
        Dim request As ParameterizedThreadStart = Sub(n)
                                                      sUsername = "user" & n
                                                      both.SignalAndWait()
                                                      seen(n) = sUsername
                                                  End Sub
        Dim other As New Thread(request)
        other.Start(1)
        ' Runs on the test thread with n=0 while the other thread runs with n=1.
        request(0)
        other.Join()
        Assert.Equal(New Object() {"user0", "user1"}, seen)
    End Sub
End Class
