''' <summary>
''' Checks the bundled Russian text through xr.Localize.Text. Keys from every page must resolve, the
''' main window must show no unresolved key, and an unknown key must come back unchanged.
''' </summary>
Public Class LocalizationTests
    Public Sub New()
        Program.Start()
    End Sub

    <Fact>
    Public Sub BundledText_ResolvesAKeyOfEveryPage()
        Assert.Equal("Чтение индексных файлов...", xr.Localize.Text("[1,11]"))
        Assert.Equal("Комплекс: ", xr.Localize.Text("[2,10]: "))
        ' Spaces inside the brackets are allowed, and text after a key, such as ": " above, is
        ' kept.
        Assert.Equal("Новый комплекс", xr.Localize.Text("[ 3 , 10 ]"))
        Assert.Equal("Карта: %%1", xr.Localize.Text("[4,10]"))
        Assert.Equal("Баланс системы", xr.Localize.Text("[5,10]"))
        Assert.Equal("%%1 ч", xr.Localize.Text("[6,10]"))
        Assert.Equal("Название комплекса", xr.Localize.Text("[7,10]"))
        Assert.Equal("Параметры печати", xr.Localize.Text("[8,10]"))
        Assert.Equal("Кр", xr.Localize.Text("[99,10]"))
        Assert.Equal("Сохранённые игры %%1Все файлы %%2", xr.Localize.Text("[1001,1]"))
        ' Line breaks inside a text come back as vbCrLf.
        Assert.Contains("работают." & vbCrLf & "Отметьте", xr.Localize.Text("[1001,104]"))
    End Sub

    <Fact>
    Public Sub MainWindow_ShowsNoUnresolvedKey()
        Dim unresolved As New List(Of String)
        Dim walk As Action(Of Control) = Sub(c)
                                             For Each text As String In {c.Text, Main.ToolTip1.GetToolTip(c)}
                                                 ' Any text or tooltip still matching [n,n] is a key
                                                 ' that was not replaced. The walk checks every
                                                 ' control down through all its children.
                                                 If text IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(text, "\[\d+,\d+\]") Then unresolved.Add(c.Name & ": " & text)
                                             Next
                                             For Each child As Control In c.Controls
                                                 walk(child)
                                             Next
                                         End Sub
        walk(Main)
        Assert.Empty(unresolved)
    End Sub

    <Fact>
    Public Sub MissingKey_ComesBackAsTheKey()
        ' An unknown key is returned as given, suffix included.
        Assert.Equal("[2,999]: ", xr.Localize.Text("[2,999]: "))
        Assert.Equal("[12345,1]", xr.Localize.Text("[12345,1]"))
    End Sub
End Class
