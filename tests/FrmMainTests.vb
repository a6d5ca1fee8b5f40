Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives frmMain as a user does, against the directory stand-in on data that each test writes.
Public Class FrmMainTests

    Private Shared ReadOnly DataFile As String = Path.Combine(Path.GetTempPath(), "lingle-tests.txt")

    Shared Sub New()
        DirectoryStub.DirectoryStub.Serve(DataFile, 18080, 43)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:18080")
    End Sub

    ' Categories on three levels, then the given records.
    Private Shared Sub WriteData(ByVal ParamArray records As String())
        File.WriteAllLines(DataFile, New String() {
            "category" & vbTab & "/Biz" & vbTab & "ビジネス",
            "category" & vbTab & "/Biz/Shop" & vbTab & "ショッピング",
            "category" & vbTab & "/Biz/Shop/Food" & vbTab & "食品",
            "category" & vbTab & "/Biz/Company" & vbTab & "企業",
            "category" & vbTab & "/Arts" & vbTab & "芸術",
            "category" & vbTab & "/Arts/Photo" & vbTab & "写真"}.Concat(records), Encoding.UTF8)
    End Sub

    Private Shared Function Site(ByVal category As String, ByVal title As String, ByVal url As String) As String
        ' Fields are kind, category path, title, summary, url and created date. The summary is the
        ' title plus "の案内", so "緑茶の店" gets "緑茶の店の案内", as the CSV test expects.
        Return String.Join(vbTab, "site", category, title, title & "の案内", url, "2008/01/15")
    End Function

    ' Clicks the button while a timer answers each message box with Yes and each file dialog with
    ' Save into the current directory; returns the messages shown.
    Private Shared Function Answer(ByVal button As Button) As List(Of String)
        Dim shown As New List(Of String)
        ' Tick is a Windows Forms timer event. It fires only while a message loop runs, which a
        ' modal dialog opened during PerformClick provides, so each dialog is answered while the
        ' click is still blocked.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' Only forms whose DialogResult is still None are handled, so a dialog answered on
                ' an earlier tick but not yet closed is not answered twice. ToList takes a
                ' snapshot because answering closes forms and changes OpenForms.
                For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.DialogResult = DialogResult.None).ToList()
                    If dialog.GetType().Name = "MessageBoxForm" Then
                        ' The message text is read by reflection from a private field of Mono's
                        ' message box form. Messages are kept in the order the boxes appear.
                        shown.Add(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                        ' Yes both confirms a question and dismisses a plain notice.
                        dialog.DialogResult = DialogResult.Yes
                    ElseIf dialog.GetType().Name = "DialogForm" Then
                        ' Mono's dialog opens in the folder of its last save: the full path is typed.
                        AllControls(dialog).OfType(Of ComboBox).First(Function(c) c.Text = "yahoocategory").Text = Path.GetFullPath("yahoocategory.csv")
                        AllControls(dialog).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                    End If
                Next
            End Sub
        timer.Start()
        button.PerformClick()
        ' Stopped once the click and all its dialogs have returned, so no later tick touches forms
        ' of the next step.
        timer.Stop()
        Return shown
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Recursive and depth-first, each control before its children, so controls held in
        ' containers of the dialog are found too.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Shared Function Titles(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    Private Shared Function Search(ByVal form As frmMain, ByVal keywords As String) As List(Of String)
        ' Each line of the box is a separate keyword, as the merging test relies on.
        form.txtKeyword.Text = keywords
        Return Answer(form.btnSearch)
    End Function

    Private Shared Function GridTitles(ByVal form As frmMain) As String()
        ' The grid's blank new row, present when rows may be added, has no title and is left out.
        Return form.dgvXml.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("Title").Value)).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsTopCategoriesHoldingTheirSubcategories()
        WriteData()
        Using form As New frmMain
            form.Show()
            Dim top As TreeNode = form.treCategory.Nodes(0)
            Assert.Equal("トップ", top.Text)
            Assert.Equal("トップ", form.txtSelectCategory.Text)
            Assert.Equal({"ビジネス", "芸術"}, Titles(top.Nodes))
            Assert.Equal({"ショッピング", "企業"}, Titles(top.Nodes(0).Nodes))
            Assert.Equal({"写真"}, Titles(top.Nodes(1).Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub ExpandingAgainShowsEachSubcategoryOnce()
        WriteData()
        Using form As New frmMain
            form.Show()
            Dim biz As TreeNode = form.treCategory.Nodes(0).Nodes(0)
            ' Collapsing and expanding twice must neither duplicate subcategories nor lose the
            ' grandchild 食品 loaded under ショッピング.
            For round As Integer = 1 To 2
                form.treCategory.Nodes(0).Collapse()
                form.treCategory.Nodes(0).Expand()
                biz.Collapse()
                biz.Expand()
            Next
            Assert.Equal({"ショッピング", "企業"}, Titles(biz.Nodes))
            Assert.Equal({"食品"}, Titles(biz.Nodes(0).Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub ChosenCategoryLimitsTheSearchToItAndBelow()
        WriteData(Site("/Biz/Shop", "緑茶の店", "http://www.ryokucha.com/"),
                  Site("/Biz/Shop/Food", "茶葉問屋", "http://chaba.jp/"),
                  Site("/Arts", "茶道教室", "http://sado.net/"))
        Using form As New frmMain
            form.Show()
            form.treCategory.SelectedNode = form.treCategory.Nodes(0).Nodes(0).Nodes(0)
            Assert.Equal("ショッピング", form.txtSelectCategory.Text)
            Search(form, "茶")
            Assert.Equal({"緑茶の店", "茶葉問屋"}, GridTitles(form))
        End Using
    End Sub

    <Fact>
    Public Sub SearchMergesEachKeywordLineAndShowsFourColumns()
        WriteData(Site("/Biz/Shop", "緑茶の店", "http://www.ryokucha.com/"),
                  Site("/Arts/Photo", "写真の部屋", "http://shashin.net/"),
                  Site("/Biz/Company", "電機工業", "http://denki.co.jp/"))
        Using form As New frmMain
            form.Show()
            ' The blank middle line gives no search. 緑茶の店 matches 茶 and 写真の部屋 matches 写真, in
            ' keyword order. 電機工業 matches neither. Only one completion message is shown for all
            ' lines.
            Assert.Equal({"検索を終了しました。"}, Search(form, "茶" & vbCrLf & vbCrLf & "写真"))
            Assert.Equal({"緑茶の店", "写真の部屋"}, GridTitles(form))
            Assert.Equal({"タイトル", "説明", "URL", "登録日"},
                         form.dgvXml.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText))
        End Using
    End Sub

    <Fact>
    Public Sub EachKeywordIsPagedUpToTheCeilingOrItsHitTotal()
        WriteData(Enumerable.Range(1, 120).Select(Function(n) Site("/Biz/Shop", "本の店" & n, "http://hon" & n & ".com/")).ToArray())
        Using form As New frmMain
            form.Show()
            form.nudMaxSearch.Value = 100
            Search(form, "本")
            Assert.Equal(100, GridTitles(form).Length)
            form.nudMaxSearch.Value = 150
            Search(form, "本")
            Assert.Equal(120, GridTitles(form).Length)
        End Using
    End Sub

    <Fact>
    Public Sub SaveCsvWritesShiftJisRowsAndFailsBeforeAnySearch()
        WriteData(Site("/Biz/Shop", "緑茶の店", "http://www.ryokucha.com/"),
                  Site("/Arts/Photo", "茶の写真", "http://chanoshashin.net/"))
        Dim startDirectory As String = Environment.CurrentDirectory
        Try
            ' Mono keeps a file dialog's result after it closes: each save is made from a new form.
            Using before As New frmMain, after As New frmMain
                before.Show()
                after.Show()
                ' Answer types the full path of yahoocategory.csv in the current directory, so a
                ' fresh empty directory decides where the file lands.
                Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
                ' Saving before any search must fail with its message, and nothing is written.
                Assert.Equal({"CSVファイルを保存できませんでした。"}, Answer(before.btnSaveCsv))
                Search(after, "茶")
                ' A second fresh directory ensures the file read below comes only from the save
                ' after the search.
                Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
                Assert.Equal({"CSVファイルを保存しました。"}, Answer(after.btnSaveCsv))
                ' The header says ヤフカテ登録日, where the grid says 登録日. Title and summary are quoted;
                ' url and date are not. The file must decode as Shift-JIS.
                Assert.Equal({"""タイトル"",""説明"",""URL"",""ヤフカテ登録日""",
                              """緑茶の店"",""緑茶の店の案内"",http://www.ryokucha.com/,2008/01/15",
                              """茶の写真"",""茶の写真の案内"",http://chanoshashin.net/,2008/01/15"},
                             File.ReadAllLines("yahoocategory.csv", Encoding.GetEncoding("Shift-JIS")))
            End Using
        Finally
            ' Restored even when an assert fails, since later tests resolve relative paths against
            ' it.
            Environment.CurrentDirectory = startDirectory
        End Try
    End Sub

    <Fact>
    Public Sub DeadHostCheckDropsLiveHostsAndDatesEachDomain()
        WriteData(Site("/Biz", "開いた店", "http://localhost/"),
                  Site("/Biz", "閉じた店", "http://www.heiten.com/shop/"),
                  Site("/Biz", "閉じた会社の店", "http://www.heisha.co.jp/"),
                  Site("/Biz", "閉じた網の店", "http://heimou.net/"),
                  "whois" & vbTab & "heiten.com" & vbTab & "2027-01-10",
                  "whois" & vbTab & "heisha.co.jp" & vbTab & "2025-04-01")
        Using form As New frmMain
            form.Show()
            form.chkDeadOnly.Checked = True
            Search(form, "店")
            ' The Expire values are the form's own derived dates, not the raw whois dates. Only
            ' the three shut sites are expected, so 開いた店 on localhost must be dropped.
            Assert.Equal({"閉じた店 20270331", "閉じた会社の店 20260620", "閉じた網の店 --------"},
                         form.dgvXml.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("Title").Value & " " & r.Cells("Expire").Value))
            Assert.Equal("ドメイン切日", form.dgvXml.Columns("Expire").HeaderText)
        End Using
    End Sub

    <Fact>
    Public Sub RegisteredIdIsStoredTrimmedAndUsedAtTheNextStart()
        WriteData()
        Dim keyName As String = "HKEY_CURRENT_USER\Software\Lingle\Yahoo_co_jp"
        ' The user's current ID is kept before the key is removed, so the test starts with no ID
        ' stored.
        Dim userId As Object = Registry.GetValue(keyName, "ID", Nothing)
        ' With False, DeleteSubKeyTree does not throw when the key is absent.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Lingle", False)
        Try
            Using form As New frmMain
                form.Show()
                form.btnRegistID.Visible = True
                form.txtAppID.Text = "  "
                ' A blank ID shows no message at all, not even the confirmation, and nothing
                ' reaches the registry.
                Assert.Empty(Answer(form.btnRegistID))
                Assert.Null(Registry.GetValue(keyName, "ID", Nothing))
                form.txtAppID.Text = " ABC "
                ' The confirmation comes first and the success notice second. The stored value has
                ' its spaces trimmed.
                Assert.Equal({"本当にIDを登録してもよろしいですか？", "IDを登録しました。"}, Answer(form.btnRegistID))
                Assert.Equal("ABC", Registry.GetValue(keyName, "ID", Nothing))
            End Using
            ' A new form must read the stored ID back into its box when it starts.
            Using form As New frmMain
                form.Show()
                Assert.Equal("ABC", form.txtAppID.Text)
            End Using
        Finally
            ' The user's own ID, if any, is put back.
            Registry.CurrentUser.DeleteSubKeyTree("Software\Lingle", False)
            If userId IsNot Nothing Then Registry.SetValue(keyName, "ID", userId)
        End Try
    End Sub

End Class
