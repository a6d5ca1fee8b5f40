<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtKeyword = New System.Windows.Forms.TextBox
        Me.btnSearch = New System.Windows.Forms.Button
        Me.btnWhois = New System.Windows.Forms.Button
        Me.btnYahoo = New System.Windows.Forms.Button
        Me.txtNo = New System.Windows.Forms.TextBox
        Me.btnOnamae = New System.Windows.Forms.Button
        Me.chkDeadOnly = New System.Windows.Forms.CheckBox
        Me.dsXml = New System.Data.DataSet
        Me.dgvXml = New System.Windows.Forms.DataGridView
        Me.dsResult = New System.Data.DataSet
        Me.treCategory = New System.Windows.Forms.TreeView
        Me.dsTree = New System.Data.DataSet
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSelectCategory = New System.Windows.Forms.TextBox
        Me.txtSelectCategoryPath = New System.Windows.Forms.TextBox
        Me.txtMaxNo = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.nudMaxSearch = New System.Windows.Forms.NumericUpDown
        Me.btnSaveCsv = New System.Windows.Forms.Button
        Me.sfdCsvFile = New System.Windows.Forms.SaveFileDialog
        Me.txtAppID = New System.Windows.Forms.TextBox
        Me.btnRegistID = New System.Windows.Forms.Button
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.stsStrip = New System.Windows.Forms.StatusStrip
        Me.stsLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.pgsBar = New System.Windows.Forms.ToolStripProgressBar
        CType(Me.dsXml, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvXml, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.stsStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(247, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "キーワード：（必須）"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(253, 199)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "検索結果："
        '
        'txtKeyword
        '
        Me.txtKeyword.Location = New System.Drawing.Point(249, 24)
        Me.txtKeyword.Multiline = True
        Me.txtKeyword.Name = "txtKeyword"
        Me.txtKeyword.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtKeyword.Size = New System.Drawing.Size(257, 137)
        Me.txtKeyword.TabIndex = 1
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(515, 62)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(63, 43)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnWhois
        '
        Me.btnWhois.Location = New System.Drawing.Point(249, 498)
        Me.btnWhois.Name = "btnWhois"
        Me.btnWhois.Size = New System.Drawing.Size(63, 43)
        Me.btnWhois.TabIndex = 4
        Me.btnWhois.Text = "Whois"
        Me.btnWhois.UseVisualStyleBackColor = True
        '
        'btnYahoo
        '
        Me.btnYahoo.Location = New System.Drawing.Point(317, 498)
        Me.btnYahoo.Name = "btnYahoo"
        Me.btnYahoo.Size = New System.Drawing.Size(63, 43)
        Me.btnYahoo.TabIndex = 5
        Me.btnYahoo.Text = "Yahoo"
        Me.btnYahoo.UseVisualStyleBackColor = True
        '
        'txtNo
        '
        Me.txtNo.Location = New System.Drawing.Point(505, 5)
        Me.txtNo.Name = "txtNo"
        Me.txtNo.ReadOnly = True
        Me.txtNo.Size = New System.Drawing.Size(62, 19)
        Me.txtNo.TabIndex = 10
        Me.txtNo.TabStop = False
        Me.txtNo.Text = "1"
        Me.txtNo.Visible = False
        '
        'btnOnamae
        '
        Me.btnOnamae.Enabled = False
        Me.btnOnamae.Location = New System.Drawing.Point(814, 498)
        Me.btnOnamae.Name = "btnOnamae"
        Me.btnOnamae.Size = New System.Drawing.Size(63, 43)
        Me.btnOnamae.TabIndex = 6
        Me.btnOnamae.Text = "お名前.com"
        Me.btnOnamae.UseVisualStyleBackColor = True
        Me.btnOnamae.Visible = False
        '
        'chkDeadOnly
        '
        Me.chkDeadOnly.AutoSize = True
        Me.chkDeadOnly.Enabled = False
        Me.chkDeadOnly.Location = New System.Drawing.Point(386, 170)
        Me.chkDeadOnly.Name = "chkDeadOnly"
        Me.chkDeadOnly.Size = New System.Drawing.Size(123, 16)
        Me.chkDeadOnly.TabIndex = 13
        Me.chkDeadOnly.Text = "リンク切れを検索する"
        Me.chkDeadOnly.UseVisualStyleBackColor = True
        Me.chkDeadOnly.Visible = False
        '
        'dsXml
        '
        Me.dsXml.DataSetName = "NewDataSet"
        '
        'dgvXml
        '
        Me.dgvXml.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvXml.Location = New System.Drawing.Point(249, 214)
        Me.dgvXml.MultiSelect = False
        Me.dgvXml.Name = "dgvXml"
        Me.dgvXml.ReadOnly = True
        Me.dgvXml.RowTemplate.Height = 21
        Me.dgvXml.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvXml.Size = New System.Drawing.Size(631, 280)
        Me.dgvXml.TabIndex = 14
        '
        'dsResult
        '
        Me.dsResult.DataSetName = "NewDataSet"
        '
        'treCategory
        '
        Me.treCategory.AccessibleDescription = ""
        Me.treCategory.AccessibleName = ""
        Me.treCategory.AccessibleRole = System.Windows.Forms.AccessibleRole.Document
        Me.treCategory.Location = New System.Drawing.Point(12, 48)
        Me.treCategory.Name = "treCategory"
        Me.treCategory.PathSeparator = "/"
        Me.treCategory.Size = New System.Drawing.Size(231, 493)
        Me.treCategory.TabIndex = 15
        '
        'dsTree
        '
        Me.dsTree.DataSetName = "NewDataSet"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "カテゴリ：（必須）"
        '
        'txtSelectCategory
        '
        Me.txtSelectCategory.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtSelectCategory.Location = New System.Drawing.Point(12, 23)
        Me.txtSelectCategory.Name = "txtSelectCategory"
        Me.txtSelectCategory.ReadOnly = True
        Me.txtSelectCategory.Size = New System.Drawing.Size(231, 19)
        Me.txtSelectCategory.TabIndex = 17
        '
        'txtSelectCategoryPath
        '
        Me.txtSelectCategoryPath.Location = New System.Drawing.Point(108, 5)
        Me.txtSelectCategoryPath.Name = "txtSelectCategoryPath"
        Me.txtSelectCategoryPath.ReadOnly = True
        Me.txtSelectCategoryPath.Size = New System.Drawing.Size(135, 19)
        Me.txtSelectCategoryPath.TabIndex = 18
        Me.txtSelectCategoryPath.Visible = False
        '
        'txtMaxNo
        '
        Me.txtMaxNo.Location = New System.Drawing.Point(582, 5)
        Me.txtMaxNo.Name = "txtMaxNo"
        Me.txtMaxNo.ReadOnly = True
        Me.txtMaxNo.Size = New System.Drawing.Size(59, 19)
        Me.txtMaxNo.TabIndex = 19
        Me.txtMaxNo.Text = "1000"
        Me.txtMaxNo.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(253, 170)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 12)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "検索件数："
        '
        'nudMaxSearch
        '
        Me.nudMaxSearch.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudMaxSearch.Location = New System.Drawing.Point(317, 167)
        Me.nudMaxSearch.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudMaxSearch.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudMaxSearch.Name = "nudMaxSearch"
        Me.nudMaxSearch.Size = New System.Drawing.Size(62, 19)
        Me.nudMaxSearch.TabIndex = 21
        Me.nudMaxSearch.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'btnSaveCsv
        '
        Me.btnSaveCsv.Location = New System.Drawing.Point(386, 498)
        Me.btnSaveCsv.Name = "btnSaveCsv"
        Me.btnSaveCsv.Size = New System.Drawing.Size(62, 43)
        Me.btnSaveCsv.TabIndex = 22
        Me.btnSaveCsv.Text = "CSV保存"
        Me.btnSaveCsv.UseVisualStyleBackColor = True
        '
        'sfdCsvFile
        '
        Me.sfdCsvFile.DefaultExt = "csv"
        Me.sfdCsvFile.FileName = "yahoocategory"
        Me.sfdCsvFile.Filter = "CSVファイル|*.csv"
        Me.sfdCsvFile.Title = "CSVファイルを保存"
        '
        'txtAppID
        '
        Me.txtAppID.BackColor = System.Drawing.SystemColors.MenuBar
        Me.txtAppID.Location = New System.Drawing.Point(750, 6)
        Me.txtAppID.Name = "txtAppID"
        Me.txtAppID.Size = New System.Drawing.Size(103, 19)
        Me.txtAppID.TabIndex = 23
        Me.txtAppID.Text = "YOUR_APP_ID"
        Me.txtAppID.Visible = False
        '
        'btnRegistID
        '
        Me.btnRegistID.ForeColor = System.Drawing.SystemColors.Desktop
        Me.btnRegistID.Location = New System.Drawing.Point(859, 6)
        Me.btnRegistID.Name = "btnRegistID"
        Me.btnRegistID.Size = New System.Drawing.Size(21, 19)
        Me.btnRegistID.TabIndex = 24
        Me.btnRegistID.Text = "●"
        Me.btnRegistID.UseVisualStyleBackColor = True
        Me.btnRegistID.Visible = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(597, 41)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(280, 120)
        Me.WebBrowser1.TabIndex = 25
        Me.WebBrowser1.Url = New System.Uri("http://www.tooldev.example/Lingle/normal.html", System.UriKind.Absolute)
        '
        'stsStrip
        '
        Me.stsStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stsLabel, Me.pgsBar})
        Me.stsStrip.Location = New System.Drawing.Point(0, 544)
        Me.stsStrip.Name = "stsStrip"
        Me.stsStrip.Size = New System.Drawing.Size(892, 22)
        Me.stsStrip.SizingGrip = False
        Me.stsStrip.TabIndex = 26
        Me.stsStrip.Text = "StatusStrip1"
        '
        'stsLabel
        '
        Me.stsLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.stsLabel.Name = "stsLabel"
        Me.stsLabel.Size = New System.Drawing.Size(775, 17)
        Me.stsLabel.Spring = True
        Me.stsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pgsBar
        '
        Me.pgsBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.pgsBar.Name = "pgsBar"
        Me.pgsBar.Size = New System.Drawing.Size(100, 16)
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(892, 566)
        Me.Controls.Add(Me.stsStrip)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.btnRegistID)
        Me.Controls.Add(Me.txtAppID)
        Me.Controls.Add(Me.btnSaveCsv)
        Me.Controls.Add(Me.nudMaxSearch)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMaxNo)
        Me.Controls.Add(Me.txtSelectCategoryPath)
        Me.Controls.Add(Me.txtSelectCategory)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.treCategory)
        Me.Controls.Add(Me.dgvXml)
        Me.Controls.Add(Me.chkDeadOnly)
        Me.Controls.Add(Me.btnOnamae)
        Me.Controls.Add(Me.txtNo)
        Me.Controls.Add(Me.btnYahoo)
        Me.Controls.Add(Me.btnWhois)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtKeyword)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmMain"
        Me.Text = "ヤフカテ検索ツール　Lingle version 1.x"
        CType(Me.dsXml, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvXml, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsTree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.stsStrip.ResumeLayout(False)
        Me.stsStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtKeyword As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnWhois As System.Windows.Forms.Button
    Friend WithEvents btnYahoo As System.Windows.Forms.Button
    Friend WithEvents txtNo As System.Windows.Forms.TextBox
    Friend WithEvents btnOnamae As System.Windows.Forms.Button
    Friend WithEvents chkDeadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents dsXml As System.Data.DataSet
    Friend WithEvents dgvXml As System.Windows.Forms.DataGridView
    Friend WithEvents dsResult As System.Data.DataSet
    Friend WithEvents treCategory As System.Windows.Forms.TreeView
    Friend WithEvents dsTree As System.Data.DataSet
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSelectCategory As System.Windows.Forms.TextBox
    Friend WithEvents txtSelectCategoryPath As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxNo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudMaxSearch As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSaveCsv As System.Windows.Forms.Button
    Friend WithEvents sfdCsvFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtAppID As System.Windows.Forms.TextBox
    Friend WithEvents btnRegistID As System.Windows.Forms.Button
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents stsStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents stsLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pgsBar As System.Windows.Forms.ToolStripProgressBar

End Class
