' Searches a web directory API for sites that match each keyword line and shows the hits in a grid
' that can be saved as CSV. In "dead-only" mode it drops listings whose host still resolves in DNS
' and asks a whois server for each remaining domain's expiry date. btnSearch_Click drives the
' paging, calling searchYahoo, which merges each page into the shared dsResult and returns the
' last result position fetched. txtNo and txtMaxNo carry the paging cursor and limit between those
' calls. The category tree is filled lazily by getTree, and the selected node's Name becomes the
' path filter for searches.
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports Microsoft.Win32

Public Class frmMain

    ''' <summary>
    ''' Each progress step raises Maximum along with Value, because a ProgressBar throws if Value
    ''' goes above Maximum.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Try
            Dim keyword As String
            Dim j As Integer
            Dim expireDate As DateTime
            Dim domain As String

            '処理中であるはずのプログレスバーの進行率を10%にする
            Me.pgsBar.Value = 0
            Me.pgsBar.Maximum = 10
            dsResult.Reset()
            Me.stsLabel.Text = "カテゴリ検索しています。　しばらくお待ちください。"
            Me.stsStrip.Update()
            Me.pgsBar.Value += 1

            ' Splitting on LF and then trimming CR accepts both CRLF and LF input, and blank lines
            ' are skipped. The cursor and limit are reset for every keyword.
            For Each keyword In txtKeyword.Text.Split(vbLf)
                keyword = keyword.TrimEnd(vbCr)
                txtNo.Text = 1
                txtMaxNo.Text = nudMaxSearch.Value
                If keyword.Length > 0 Then
                    ' searchYahoo returns count + start - 1, the last position fetched. With a
                    ' limit of 120: start 1 returns 50, 51 returns 100, and 101 returns 120, which
                    ' ends the loop. On failure it returns txtMaxNo, so the loop stops.
                    txtNo.Text = Me.searchYahoo(txtNo.Text, keyword)

                    While CInt(Me.txtMaxNo.Text) > CInt(txtNo.Text)
                        ' The text "50" plus 1 is converted and added numerically, giving 51, the
                        ' position just after the last fetch.
                        txtNo.Text += 1
                        txtNo.Text = Me.searchYahoo(txtNo.Text, keyword)
                        Me.pgsBar.Value += 1
                        Me.pgsBar.Maximum += 1
                    End While
                End If
            Next
            Me.pgsBar.Value += 1
            Me.pgsBar.Maximum += 1
            Me.stsStrip.Update()

            ' The Expire column exists only in dead-only mode. Each URL is cut to its host and
            ' then to its registrable domain before the whois lookup.
            If chkDeadOnly.Checked Then
                If Not dsResult.Tables("Item") Is Nothing Then
                    dsResult.Tables("Item").Columns.Add("Expire")
                    For j = 0 To dsResult.Tables("Item").Rows.Count - 1
                        ' The try block is per row, so a failed lookup leaves that row's Expire
                        ' empty and the loop goes on to the next row.
                        Try
                            domain = dsResult.Tables("Item").Rows(j)("Url")
                            domain = domain.Replace("http://", "")
                            domain = domain.Replace("https://", "")
                            domain = domain.Split("/"c)(0)
                            domain = domainFromUrl(domain)

                            expireDate = whoisExpireDate(domain)
                            ' whoisExpireDate returns its 1999 default when no date was found, so
                            ' anything not after 2000 counts as unknown. Found dates get 80 days
                            ' added and are stored as yyyyMMdd text.
                            If expireDate > DateTime.Parse("2000/01/01") Then
                                expireDate = expireDate.AddDays(80)
                                dsResult.Tables("Item").Rows(j)("Expire") = expireDate.ToString("yyyyMMdd")
                            Else
                                ' A custom format made only of hyphens is all literal characters,
                                ' so this writes "--------" whatever the date is.
                                dsResult.Tables("Item").Rows(j)("Expire") = expireDate.ToString("--------")
                            End If
                        Catch
                        End Try
                        Me.pgsBar.Value += 1
                        Me.pgsBar.Maximum += 1
                        Me.stsStrip.Update()
                    Next j
                End If
            End If

            ' The column names below come from the schema that ReadXml inferred from the response
            ' XML.
            dgvXml.DataSource = dsResult.Tables("Item")

            If dgvXml.RowCount > 0 Then
                dgvXml.Columns("Parent").Visible = False
                dgvXml.Columns("ParentName").Visible = False
                dgvXml.Columns("ParentCategoryUrl").Visible = False
                dgvXml.Columns("ParentCategoryClickUrl").Visible = False
                dgvXml.Columns("Type").Visible = False

                dgvXml.Columns("Title").HeaderText = "タイトル"
                dgvXml.Columns("Title").Width = 150
                dgvXml.Columns("Summary").HeaderText = "説明"
                dgvXml.Columns("Summary").Width = 250
                dgvXml.Columns("Url").HeaderText = "URL"
                dgvXml.Columns("Url").Width = 100
                dgvXml.Columns("ClickUrl").Visible = False
                dgvXml.Columns("Created").HeaderText = "登録日"
                dgvXml.Columns("Created").Width = 70

                dgvXml.Columns("Adult").Visible = False
                dgvXml.Columns("New").Visible = False
                dgvXml.Columns("Picks").Visible = False
                dgvXml.Columns("Cool").Visible = False

                ' Expire is present only when dead-only mode added it earlier in this run.
                If chkDeadOnly.Checked Then
                    dgvXml.Columns("Expire").HeaderText = "ドメイン切日"
                    dgvXml.Columns("Expire").Width = 100
                End If
            End If
            Me.stsLabel.Text = "..."
            Me.stsStrip.Update()
            Me.pgsBar.Value = Me.pgsBar.Maximum

            MsgBox("検索を終了しました。")
        Catch ex As Exception
            ' Any exception that escapes the steps above ends the run here. The grid and progress
            ' bar stay as they were when it failed.
            MsgBox("検索途中で異常終了しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the query from the app ID, the keyword URL-encoded as UTF-8, result type 2, 50
    ''' results per page and start=no. A path parameter is added only when the selected category is
    ''' not the root "/", with its slashes trimmed.
    ''' </summary>
    Private Function searchYahoo(ByVal no As Integer, ByVal keyword As String) As Integer

        Dim utf As Encoding = Encoding.UTF8
        Dim resStr As String = ""

        Dim wc As New WebClient
        Dim url As String
        Dim i As Integer

        Try
            url = "http://api.dir.yahoo.co.jp/Category/V1/directorySearch?appid=" & _
            txtAppID.Text & _
            "&query=" & _
            HttpUtility.UrlEncode(utf.GetBytes(keyword)) & _
            "&type=2&results=50&start=" & no

            If txtSelectCategoryPath.Text <> "/" Then
                url &= "&path=" & txtSelectCategoryPath.Text.Trim("/"c)
            End If

            Dim byteArray As Byte() = wc.DownloadData(url)

            resStr = utf.GetString(byteArray)

            Dim sr As StringReader = New StringReader(resStr)
            Dim settings As New XmlReaderSettings()
            ' The reader neither processes a DTD nor resolves external references while loading
            ' into dsXml.
            settings.DtdProcessing = DtdProcessing.Ignore
            settings.XmlResolver = Nothing
            dsXml.ReadXml(XmlReader.Create(sr, settings), XmlReadMode.Auto)

            ' TotalCount, Count and Start are read from the first SiteSearchResults row of the
            ' response.
            Dim total As Integer = dsXml.Tables("SiteSearchResults").Rows(0)("TotalCount")
            Dim count As Integer = dsXml.Tables("SiteSearchResults").Rows(0)("Count")
            Dim start As Integer = dsXml.Tables("SiteSearchResults").Rows(0)("Start")

            i = 0
            ' In dead-only mode, a host that resolves has its row deleted and i is not advanced. A
            ' host whose lookup throws is kept and i moves on. Outside dead-only mode every row is
            ' kept.
            While i < dsXml.Tables("Item").Rows.Count
                Dim wkUrl As String = dsXml.Tables("Item").Rows(i)("Url")
                wkUrl = wkUrl.Replace("http://", "")
                wkUrl = wkUrl.Replace("https://", "")
                wkUrl = wkUrl.Split("/"c)(0)
                Try
                    If chkDeadOnly.Checked Then
                        Net.Dns.GetHostEntry(wkUrl)

                        dsXml.Tables("Item").Rows(i).BeginEdit()
                        dsXml.Tables("Item").Rows(i).Delete()

                    Else
                        i += 1
                    End If
                Catch
                    i += 1
                End Try
            End While

            If dsXml.Tables("Item").Rows.Count > 0 Then
                ' Merge appends this page's Item rows into dsResult and creates the table there on
                ' the first merge.
                dsResult.Merge(dsXml.Tables("Item"))
            End If

            ' Caps the caller's limit at the total number of hits. For example, with 73 hits and a
            ' spinner value of 200, txtMaxNo becomes 73 and paging stops at 73.
            If total < nudMaxSearch.Value Then
                txtMaxNo.Text = total
            Else
                txtMaxNo.Text = nudMaxSearch.Value
            End If

            ' Clear empties the rows but keeps dsXml's inferred schema for the next page.
            dsXml.Clear()

            Return count + start - 1

        Catch ex As Exception
            ' Any failure discards every result collected so far, not only this page. Returning
            ' the limit makes the caller's while loop stop.
            dsXml.Reset()
            dsResult.Reset()
            Return CInt(txtMaxNo.Text)
        End Try

    End Function

    ''' <summary>
    ''' Reads the Url of the row holding the first selected cell, reduces it to its registrable
    ''' domain and opens a whois page for it in the default browser. With no selection the error is
    ''' ignored.
    ''' </summary>
    Private Sub btnWhois_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnWhois.Click

        Dim domain As String
        Try
            domain = dgvXml.Item(dgvXml.Columns("Url").Index, dgvXml.SelectedCells(0).RowIndex).Value
            domain = domain.Replace("http://", "")
            domain = domain.Replace("https://", "")
            domain = domain.Split("/"c)(0)
            domain = domainFromUrl(domain)

            System.Diagnostics.Process.Start("http://whois.domaintools.com/" & domain)

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Opens a fixed registrar search page in the default browser.
    ''' </summary>
    Private Sub btnOnamae_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnOnamae.Click

        System.Diagnostics.Process.Start("http://www.onamae.com/advanced/")

    End Sub

    ''' <summary>
    ''' Unlike btnWhois_Click, this passes the full host (subdomains included) to a directory search
    ''' page.
    ''' </summary>
    Private Sub btnYahoo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnYahoo.Click

        Dim domain As String
        Try
            domain = dgvXml.Item(dgvXml.Columns("Url").Index, dgvXml.SelectedCells(0).RowIndex).Value
            domain = domain.Replace("http://", "")
            domain = domain.Replace("https://", "")
            domain = domain.Split("/"c)(0)

            System.Diagnostics.Process.Start("http://search.yahoo.co.jp/search/dir?p=" & domain & "&fr=dir")
        Catch
        End Try

    End Sub

    Private Function domainFromUrl(ByVal url As String)

        Dim domain As String = ""
        Dim ary() As String

        Try
            url = url.Trim(" "c)
            ary = url.Split("."c)
            domain = ary(ary.Length - 2) & "." & ary(ary.Length - 1)
            If Regex.IsMatch(ary(ary.Length - 2), "^([a-z]{2,2}|com|net|org)$") Then
                domain = ary(ary.Length - 3) & "." & domain
            End If
        Catch ex As Exception
            domain = url
        End Try

        Return domain

    End Function

    ''' <summary>
    ''' Chooses a whois server and an uppercase label pattern from the domain's ending. It then
    ''' queries port 43 with the domain plus CRLF. Unmatched or empty domains return the 1999
    ''' default.
    ''' </summary>
    Private Function whoisExpireDate(ByVal domain As String)

        Dim whoisHost As String
        Dim expireDate As DateTime = DateTime.Parse("1999/01/01")
        Dim expireStr As String
        Dim matches As MatchCollection
        Dim plusYear As Integer = 0

        If domain.Length <= 0 Then
            Return expireDate
        End If

        If Regex.IsMatch(domain, ".jp$") Then
            ' For .co.jp the matched label is the last-update date, and one year is added to it
            ' after parsing.
            If Regex.IsMatch(domain, ".co.jp$") Then
                expireStr = "\[LAST UPDATE\](.*)"
                plusYear = 1
            Else
                expireStr = "\[EXPIRES ON\](.*)"
            End If
            ' The suffix is added to the query text sent to the server, not to the domain used for
            ' matching, which has already been chosen.
            domain &= "/e"
            whoisHost = "whois.jprs.jp"
        Else
            If Regex.IsMatch(domain, ".com$") Then
                whoisHost = "whois.internic.net"
                expireStr = "EXPIRATION DATE:(.*)"
            Else
                If Regex.IsMatch(domain, ".net$") Then
                    whoisHost = "whois.internic.net"
                    expireStr = "EXPIRATION DATE:(.*)"
                Else
                    If Regex.IsMatch(domain, ".info$") Then
                        whoisHost = "whois.afilias.net"
                        expireStr = "EXPIRATION DATE:(.*)"
                    Else
                        If Regex.IsMatch(domain, ".biz$") Then
                            whoisHost = "whois.biz"
                            expireStr = "DOMAIN EXPIRATION DATE:(.*)"
                        Else
                            whoisHost = "whois.internic.net"
                            expireStr = "EXPIRATION DATE:(.*)"
                        End If
                    End If
                End If
            End If
        End If

        Using tcpClnt As New Sockets.TcpClient

            tcpClnt.Connect(whoisHost, 43)
            If tcpClnt.Connected Then
                ' Whois情報取得処理
                Dim query As String = domain & vbCrLf
                Dim byteData As Byte() = Encoding.ASCII.GetBytes(query)
                Dim lineStr As String
                Dim nwStream As Stream = tcpClnt.GetStream
                nwStream.Write(byteData, 0, byteData.Length)
                Dim sr As New StreamReader(tcpClnt.GetStream, Encoding.ASCII)
                Do Until sr.EndOfStream
                    ' Lines are uppercased so the uppercase patterns match whatever case the
                    ' server uses. A later matching line overwrites an earlier result.
                    lineStr = sr.ReadLine.ToUpper
                    If Regex.IsMatch(lineStr, expireStr) Then
                        ' Accepts the first token shaped like slash-separated or dash-separated
                        ' numbers, or a number-month-number form. If there is no token, the whole
                        ' line is parsed, and a parse failure propagates to the caller.
                        matches = Regex.Matches(lineStr, "[0-9]{2,4}\/[0-9]{2,2}\/[0-9]{2,4}|[0-9]{2,4}\-[0-9]{2,2}\-[0-9]{2,4}|[0-9]{2,4}\-[a-z,A-Z]{3,3}\-[0-9]{2,4}")
                        For Each hit As Match In matches
                            lineStr = hit.ToString
                            Exit For
                        Next
                        expireDate = DateTime.Parse(lineStr)
                        If plusYear <> 0 Then
                            expireDate = expireDate.AddYears(plusYear)
                        End If
                    End If
                Loop

                tcpClnt.Close()

                ' Blocks the UI thread for three seconds after each lookup, so dead-only searches
                ' take at least that long per row.
                System.Threading.Thread.Sleep(3000)
            End If
        End Using

        Return expireDate

    End Function

    ''' <summary>
    ''' The node's Name holds its category path, which searchYahoo reads from txtSelectCategoryPath.
    ''' </summary>
    Private Sub treCategory_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles treCategory.AfterSelect

        Dim trNode As TreeNode = e.Node

        txtSelectCategory.Text = trNode.Text
        txtSelectCategoryPath.Text = trNode.Name

    End Sub

    ''' <summary>
    ''' The root is named "/", which searchYahoo treats as "no path filter". Expanding it raises
    ''' AfterExpand, which loads the grandchildren.
    ''' </summary>
    Private Sub RefreshTreeView()
        treCategory.Nodes.Clear()
        Dim trNode As New TreeNode("トップ")
        trNode.Name = "/"
        trNode.Checked = True
        treCategory.Nodes.Add(trNode)
        txtSelectCategory.Text = "トップ"
        txtSelectCategoryPath.Text = "/"
        getTree(trNode)
        treCategory.TopNode.Expand()
    End Sub

    ''' <summary>
    ''' Loads the children of each child that has none, so nodes with subcategories already show an
    ''' expand glyph. Categories with no children are fetched again on every expand of their parent.
    ''' </summary>
    Private Sub treCategory_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles treCategory.AfterExpand

        Dim trNode As TreeNode = e.Node
        Dim trNodeCld As TreeNode

        ' プログレスバーを操作可能な状態にする
        Me.pgsBar.Value = 0
        Me.pgsBar.Maximum = 10
        Me.stsLabel.Text = "カテゴリを取得しています。　しばらくお待ちください。"
        Me.stsStrip.Update()

        For Each trNodeCld In trNode.Nodes
            If trNodeCld.Nodes.Count = 0 Then
                getTree(trNodeCld)
            End If
            Me.pgsBar.Value += 1
            Me.pgsBar.Maximum += 1
        Next
        Me.pgsBar.Value = Me.pgsBar.Maximum
        Me.stsLabel.Text = "..."
    End Sub

    ''' <summary>
    ''' Reset clears both the rows and the schema from the previous category. Each Item row's Title
    ''' and Path become a child node. Any error leaves the node without children.
    ''' </summary>
    Private Sub getTree(ByVal trNode As TreeNode)

        Dim utf As Encoding = Encoding.UTF8
        Dim resStr As String = ""

        Dim wc As New WebClient
        Dim url As String

        Try
            dsTree.Reset()

            url = "http://api.dir.yahoo.co.jp/Category/V1/Category?appid=" & _
            txtAppID.Text & "&path=" & trNode.Name & "&type=1"

            Dim byteArray As Byte() = wc.DownloadData(url)

            resStr = utf.GetString(byteArray)

            Dim sr As StringReader = New StringReader(resStr)
            Dim settings As New XmlReaderSettings()
            settings.DtdProcessing = DtdProcessing.Ignore
            settings.XmlResolver = Nothing
            dsTree.ReadXml(XmlReader.Create(sr, settings), XmlReadMode.Auto)

            For Each row As DataRow In dsTree.Tables("Category").DataSet.Tables("Item").Rows
                Dim trNodeChd As TreeNode
                trNodeChd = New TreeNode(row("Title").ToString)
                trNodeChd.Name = row("Path").ToString
                trNode.Nodes.Add(trNodeChd)
            Next

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' GetValue returns Nothing when the key or value is absent, so the designer's text stays. Any
    ''' error at startup closes the form.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            txtAppID.Text = If(Registry.GetValue("HKEY_CURRENT_USER\Software\Lingle\Yahoo_co_jp", "ID", Nothing), txtAppID.Text)
            RefreshTreeView()
        Catch ex As Exception
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The form is disabled during the dialog and the write so a search cannot change dsResult in
    ''' the middle of the save. If no search has produced an Item table, the loop throws and the
    ''' failure message is shown.
    ''' </summary>
    Private Sub btnSaveCsv_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnSaveCsv.Click

        Me.Enabled = False

        Try
            If sfdCsvFile.ShowDialog() = DialogResult.OK Then

                Using fs As IO.FileStream = sfdCsvFile.OpenFile()

                    Dim writer As New IO.StreamWriter(fs, System.Text.Encoding.GetEncoding("Shift-JIS"))

                    ' Title and Summary are quoted with embedded quotes doubled, while Url and
                    ' Created are written unquoted. The file is written in Shift-JIS, and Expire
                    ' is not saved.
                    writer.WriteLine("""タイトル"",""説明"",""URL"",""ヤフカテ登録日""")

                    Dim row As DataRow
                    For Each row In dsResult.Tables("Item").Rows
                        writer.Write(""""c)
                        writer.Write(row("Title").ToString.Replace("""", """"""))
                        writer.Write(""",""")
                        writer.Write(row("Summary").ToString.Replace("""", """"""))
                        writer.Write(""""c & ","c)
                        writer.Write(row("Url").ToString)
                        writer.Write(","c)
                        writer.WriteLine(row("Created").ToString)
                    Next

                    writer.Close()
                    fs.Close()
                End Using

                MsgBox("CSVファイルを保存しました。")
            End If

        Catch ex As Exception
            MsgBox("CSVファイルを保存できませんでした。")
        End Try

        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' An ID that is empty after trimming is silently ignored. CreateSubKey opens the key if it
    ''' already exists, so a later save overwrites the stored ID.
    ''' </summary>
    Private Sub btnRegistID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistID.Click

        Try

            txtAppID.Text = txtAppID.Text.Trim(" "c)

            If txtAppID.Text.Length > 0 Then
                If MsgBox("本当にIDを登録してもよろしいですか？", MsgBoxStyle.YesNo, "アプリケーションIDの登録") = MsgBoxResult.Yes Then
                    Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Lingle\Yahoo_co_jp")
                    key.SetValue("ID", txtAppID.Text)
                    key.Close()
                    MsgBox("IDを登録しました。")
                Else
                    MsgBox("IDの登録を中止しました。")
                End If
            End If

        Catch ex As Exception
            MsgBox("IDを登録できませんでした。")
        End Try

    End Sub

End Class
