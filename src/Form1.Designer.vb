<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        PictureBox1 = New PictureBox()
        MenuStrip1 = New MenuStrip()
        ファイルToolStripMenuItem = New ToolStripMenuItem()
        開くToolStripMenuItem = New ToolStripMenuItem()
        出力ToolStripMenuItem = New ToolStripMenuItem()
        終了ToolStripMenuItem = New ToolStripMenuItem()
        メッシュToolStripMenuItem = New ToolStripMenuItem()
        メッシュ分割ToolStripMenuItem = New ToolStripMenuItem()
        メッシュ分割節点番号表示ToolStripMenuItem = New ToolStripMenuItem()
        変位拘束ToolStripMenuItem = New ToolStripMenuItem()
        X方向変位拘束ToolStripMenuItem = New ToolStripMenuItem()
        Y方向変位拘束ToolStripMenuItem = New ToolStripMenuItem()
        Xy方向変位同時拘束ToolStripMenuItem = New ToolStripMenuItem()
        変位拘束全解除ToolStripMenuItem = New ToolStripMenuItem()
        荷重ToolStripMenuItem = New ToolStripMenuItem()
        X方向荷重ToolStripMenuItem = New ToolStripMenuItem()
        Y方向荷重ToolStripMenuItem = New ToolStripMenuItem()
        Xy方向荷重ToolStripMenuItem = New ToolStripMenuItem()
        荷重全解除ToolStripMenuItem = New ToolStripMenuItem()
        表示ToolStripMenuItem = New ToolStripMenuItem()
        節点番号要素番号ToolStripMenuItem = New ToolStripMenuItem()
        境界条件ToolStripMenuItem = New ToolStripMenuItem()
        FEMファイルToolStripMenuItem = New ToolStripMenuItem()
        保存ToolStripMenuItem = New ToolStripMenuItem()
        Ver表示ToolStripMenuItem = New ToolStripMenuItem()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        dgvBasic = New DataGridView()
        Column1 = New DataGridViewTextBoxColumn()
        Column2 = New DataGridViewTextBoxColumn()
        ポアソン比 = New DataGridViewTextBoxColumn()
        TabPage2 = New TabPage()
        dgvNodes = New DataGridView()
        Column3 = New DataGridViewTextBoxColumn()
        Column4 = New DataGridViewTextBoxColumn()
        Column5 = New DataGridViewTextBoxColumn()
        TabPage3 = New TabPage()
        dgvRegionConn = New DataGridView()
        Column10 = New DataGridViewTextBoxColumn()
        Column11 = New DataGridViewTextBoxColumn()
        Column12 = New DataGridViewTextBoxColumn()
        Column13 = New DataGridViewTextBoxColumn()
        Column14 = New DataGridViewTextBoxColumn()
        TabPage4 = New TabPage()
        dgvRegion = New DataGridView()
        RegionNo = New DataGridViewTextBoxColumn()
        Column16 = New DataGridViewTextBoxColumn()
        Nrows = New DataGridViewTextBoxColumn()
        NCols = New DataGridViewTextBoxColumn()
        Column19 = New DataGridViewTextBoxColumn()
        Column20 = New DataGridViewTextBoxColumn()
        Column21 = New DataGridViewTextBoxColumn()
        Column22 = New DataGridViewTextBoxColumn()
        Column23 = New DataGridViewTextBoxColumn()
        Column24 = New DataGridViewTextBoxColumn()
        Column25 = New DataGridViewTextBoxColumn()
        Column26 = New DataGridViewTextBoxColumn()
        TabPage5 = New TabPage()
        dgvMaterial = New DataGridView()
        Column6 = New DataGridViewTextBoxColumn()
        Column7 = New DataGridViewTextBoxColumn()
        Column8 = New DataGridViewTextBoxColumn()
        Column9 = New DataGridViewTextBoxColumn()
        StatusStrip1 = New StatusStrip()
        ToolStripStatusLabel1 = New ToolStripStatusLabel()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        MenuStrip1.SuspendLayout()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        CType(dgvBasic, ComponentModel.ISupportInitialize).BeginInit()
        TabPage2.SuspendLayout()
        CType(dgvNodes, ComponentModel.ISupportInitialize).BeginInit()
        TabPage3.SuspendLayout()
        CType(dgvRegionConn, ComponentModel.ISupportInitialize).BeginInit()
        TabPage4.SuspendLayout()
        CType(dgvRegion, ComponentModel.ISupportInitialize).BeginInit()
        TabPage5.SuspendLayout()
        CType(dgvMaterial, ComponentModel.ISupportInitialize).BeginInit()
        StatusStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' PictureBox1
        ' 
        PictureBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        PictureBox1.Location = New Point(420, 24)
        PictureBox1.Margin = New Padding(2)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(616, 624)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.TabIndex = 0
        PictureBox1.TabStop = False
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.ImageScalingSize = New Size(24, 24)
        MenuStrip1.Items.AddRange(New ToolStripItem() {ファイルToolStripMenuItem, メッシュToolStripMenuItem, 変位拘束ToolStripMenuItem, 荷重ToolStripMenuItem, 表示ToolStripMenuItem, FEMファイルToolStripMenuItem, Ver表示ToolStripMenuItem})
        MenuStrip1.Location = New Point(0, 0)
        MenuStrip1.Name = "MenuStrip1"
        MenuStrip1.Padding = New Padding(4, 1, 0, 1)
        MenuStrip1.Size = New Size(1036, 24)
        MenuStrip1.TabIndex = 1
        MenuStrip1.Text = "MenuStrip1"
        ' 
        ' ファイルToolStripMenuItem
        ' 
        ファイルToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {開くToolStripMenuItem, 出力ToolStripMenuItem, 終了ToolStripMenuItem})
        ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        ファイルToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.F, Keys)
        ファイルToolStripMenuItem.Size = New Size(67, 22)
        ファイルToolStripMenuItem.Text = "ファイル(F)"
        ' 
        ' 開くToolStripMenuItem
        ' 
        開くToolStripMenuItem.Name = "開くToolStripMenuItem"
        開くToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.O, Keys)
        開くToolStripMenuItem.Size = New Size(153, 22)
        開くToolStripMenuItem.Text = "開く(O)"
        ' 
        ' 出力ToolStripMenuItem
        ' 
        出力ToolStripMenuItem.Name = "出力ToolStripMenuItem"
        出力ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.S, Keys)
        出力ToolStripMenuItem.Size = New Size(153, 22)
        出力ToolStripMenuItem.Text = "出力(S)"
        ' 
        ' 終了ToolStripMenuItem
        ' 
        終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        終了ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.X, Keys)
        終了ToolStripMenuItem.Size = New Size(153, 22)
        終了ToolStripMenuItem.Text = "終了(X)"
        ' 
        ' メッシュToolStripMenuItem
        ' 
        メッシュToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {メッシュ分割ToolStripMenuItem, メッシュ分割節点番号表示ToolStripMenuItem})
        メッシュToolStripMenuItem.Name = "メッシュToolStripMenuItem"
        メッシュToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.M, Keys)
        メッシュToolStripMenuItem.Size = New Size(72, 22)
        メッシュToolStripMenuItem.Text = "メッシュ(M)"
        ' 
        ' メッシュ分割ToolStripMenuItem
        ' 
        メッシュ分割ToolStripMenuItem.Name = "メッシュ分割ToolStripMenuItem"
        メッシュ分割ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.M, Keys)
        メッシュ分割ToolStripMenuItem.Size = New Size(264, 22)
        メッシュ分割ToolStripMenuItem.Text = "メッシュ分割(M)"
        ' 
        ' メッシュ分割節点番号表示ToolStripMenuItem
        ' 
        メッシュ分割節点番号表示ToolStripMenuItem.Name = "メッシュ分割節点番号表示ToolStripMenuItem"
        メッシュ分割節点番号表示ToolStripMenuItem.Size = New Size(264, 22)
        メッシュ分割節点番号表示ToolStripMenuItem.Text = "メッシュ分割（節点，要素番号表示）"
        ' 
        ' 変位拘束ToolStripMenuItem
        ' 
        変位拘束ToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {X方向変位拘束ToolStripMenuItem, Y方向変位拘束ToolStripMenuItem, Xy方向変位同時拘束ToolStripMenuItem, 変位拘束全解除ToolStripMenuItem})
        変位拘束ToolStripMenuItem.Name = "変位拘束ToolStripMenuItem"
        変位拘束ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.C, Keys)
        変位拘束ToolStripMenuItem.Size = New Size(82, 22)
        変位拘束ToolStripMenuItem.Text = "変位拘束(C)"
        ' 
        ' X方向変位拘束ToolStripMenuItem
        ' 
        X方向変位拘束ToolStripMenuItem.Name = "X方向変位拘束ToolStripMenuItem"
        X方向変位拘束ToolStripMenuItem.Size = New Size(182, 22)
        X方向変位拘束ToolStripMenuItem.Text = "x方向変位拘束"
        ' 
        ' Y方向変位拘束ToolStripMenuItem
        ' 
        Y方向変位拘束ToolStripMenuItem.Name = "Y方向変位拘束ToolStripMenuItem"
        Y方向変位拘束ToolStripMenuItem.Size = New Size(182, 22)
        Y方向変位拘束ToolStripMenuItem.Text = "y方向変位拘束"
        ' 
        ' Xy方向変位同時拘束ToolStripMenuItem
        ' 
        Xy方向変位同時拘束ToolStripMenuItem.Name = "Xy方向変位同時拘束ToolStripMenuItem"
        Xy方向変位同時拘束ToolStripMenuItem.Size = New Size(182, 22)
        Xy方向変位同時拘束ToolStripMenuItem.Text = "xy方向変位同時拘束"
        ' 
        ' 変位拘束全解除ToolStripMenuItem
        ' 
        変位拘束全解除ToolStripMenuItem.Name = "変位拘束全解除ToolStripMenuItem"
        変位拘束全解除ToolStripMenuItem.Size = New Size(182, 22)
        変位拘束全解除ToolStripMenuItem.Text = "変位拘束全解除"
        ' 
        ' 荷重ToolStripMenuItem
        ' 
        荷重ToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {X方向荷重ToolStripMenuItem, Y方向荷重ToolStripMenuItem, Xy方向荷重ToolStripMenuItem, 荷重全解除ToolStripMenuItem})
        荷重ToolStripMenuItem.Name = "荷重ToolStripMenuItem"
        荷重ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.L, Keys)
        荷重ToolStripMenuItem.Size = New Size(57, 22)
        荷重ToolStripMenuItem.Text = "荷重(L)"
        ' 
        ' X方向荷重ToolStripMenuItem
        ' 
        X方向荷重ToolStripMenuItem.Name = "X方向荷重ToolStripMenuItem"
        X方向荷重ToolStripMenuItem.Size = New Size(134, 22)
        X方向荷重ToolStripMenuItem.Text = "x方向荷重"
        ' 
        ' Y方向荷重ToolStripMenuItem
        ' 
        Y方向荷重ToolStripMenuItem.Name = "Y方向荷重ToolStripMenuItem"
        Y方向荷重ToolStripMenuItem.Size = New Size(134, 22)
        Y方向荷重ToolStripMenuItem.Text = "y方向荷重"
        ' 
        ' Xy方向荷重ToolStripMenuItem
        ' 
        Xy方向荷重ToolStripMenuItem.Name = "Xy方向荷重ToolStripMenuItem"
        Xy方向荷重ToolStripMenuItem.Size = New Size(134, 22)
        Xy方向荷重ToolStripMenuItem.Text = "xy方向荷重"
        ' 
        ' 荷重全解除ToolStripMenuItem
        ' 
        荷重全解除ToolStripMenuItem.Name = "荷重全解除ToolStripMenuItem"
        荷重全解除ToolStripMenuItem.Size = New Size(134, 22)
        荷重全解除ToolStripMenuItem.Text = "荷重全解除"
        ' 
        ' 表示ToolStripMenuItem
        ' 
        表示ToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {節点番号要素番号ToolStripMenuItem, 境界条件ToolStripMenuItem})
        表示ToolStripMenuItem.Name = "表示ToolStripMenuItem"
        表示ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.D, Keys)
        表示ToolStripMenuItem.Size = New Size(59, 22)
        表示ToolStripMenuItem.Text = "表示(D)"
        ' 
        ' 節点番号要素番号ToolStripMenuItem
        ' 
        節点番号要素番号ToolStripMenuItem.Name = "節点番号要素番号ToolStripMenuItem"
        節点番号要素番号ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.N, Keys)
        節点番号要素番号ToolStripMenuItem.Size = New Size(235, 22)
        節点番号要素番号ToolStripMenuItem.Text = "節点番号・要素番号(N)"
        ' 
        ' 境界条件ToolStripMenuItem
        ' 
        境界条件ToolStripMenuItem.Name = "境界条件ToolStripMenuItem"
        境界条件ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.B, Keys)
        境界条件ToolStripMenuItem.Size = New Size(235, 22)
        境界条件ToolStripMenuItem.Text = "境界条件(B)"
        ' 
        ' FEMファイルToolStripMenuItem
        ' 
        FEMファイルToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {保存ToolStripMenuItem})
        FEMファイルToolStripMenuItem.Name = "FEMファイルToolStripMenuItem"
        FEMファイルToolStripMenuItem.Size = New Size(76, 22)
        FEMファイルToolStripMenuItem.Text = "FEMファイル"
        ' 
        ' 保存ToolStripMenuItem
        ' 
        保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        保存ToolStripMenuItem.Size = New Size(98, 22)
        保存ToolStripMenuItem.Text = "保存"
        ' 
        ' Ver表示ToolStripMenuItem
        ' 
        Ver表示ToolStripMenuItem.Name = "Ver表示ToolStripMenuItem"
        Ver表示ToolStripMenuItem.ShortcutKeys = CType(Keys.Control Or Keys.O, Keys)
        Ver表示ToolStripMenuItem.Size = New Size(76, 22)
        Ver表示ToolStripMenuItem.Text = "Ver表示(O)"
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Controls.Add(TabPage3)
        TabControl1.Controls.Add(TabPage4)
        TabControl1.Controls.Add(TabPage5)
        TabControl1.Location = New Point(12, 112)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(403, 317)
        TabControl1.TabIndex = 2
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(dgvBasic)
        TabPage1.Location = New Point(4, 24)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(395, 289)
        TabPage1.TabIndex = 0
        TabPage1.Text = "基本データ"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' dgvBasic
        ' 
        dgvBasic.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvBasic.Columns.AddRange(New DataGridViewColumn() {Column1, Column2, ポアソン比})
        dgvBasic.Location = New Point(6, 0)
        dgvBasic.Name = "dgvBasic"
        dgvBasic.Size = New Size(258, 107)
        dgvBasic.TabIndex = 0
        ' 
        ' Column1
        ' 
        Column1.HeaderText = "領域数"
        Column1.Name = "Column1"
        Column1.Width = 70
        ' 
        ' Column2
        ' 
        Column2.HeaderText = "節点数"
        Column2.Name = "Column2"
        Column2.Width = 70
        ' 
        ' ポアソン比
        ' 
        ポアソン比.HeaderText = "材料数"
        ポアソン比.Name = "ポアソン比"
        ポアソン比.Width = 70
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(dgvNodes)
        TabPage2.Location = New Point(4, 24)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(395, 289)
        TabPage2.TabIndex = 1
        TabPage2.Text = "節点データ"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' dgvNodes
        ' 
        dgvNodes.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvNodes.Columns.AddRange(New DataGridViewColumn() {Column3, Column4, Column5})
        dgvNodes.Location = New Point(6, 6)
        dgvNodes.Name = "dgvNodes"
        dgvNodes.Size = New Size(260, 261)
        dgvNodes.TabIndex = 0
        ' 
        ' Column3
        ' 
        Column3.HeaderText = "節点番号"
        Column3.Name = "Column3"
        Column3.Width = 80
        ' 
        ' Column4
        ' 
        Column4.HeaderText = "x座標"
        Column4.Name = "Column4"
        Column4.Width = 70
        ' 
        ' Column5
        ' 
        Column5.HeaderText = "y座標"
        Column5.Name = "Column5"
        Column5.Width = 70
        ' 
        ' TabPage3
        ' 
        TabPage3.Controls.Add(dgvRegionConn)
        TabPage3.Location = New Point(4, 24)
        TabPage3.Name = "TabPage3"
        TabPage3.Padding = New Padding(3)
        TabPage3.Size = New Size(395, 289)
        TabPage3.TabIndex = 2
        TabPage3.Text = "領域接続データ"
        TabPage3.UseVisualStyleBackColor = True
        ' 
        ' dgvRegionConn
        ' 
        dgvRegionConn.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvRegionConn.Columns.AddRange(New DataGridViewColumn() {Column10, Column11, Column12, Column13, Column14})
        dgvRegionConn.Location = New Point(6, 3)
        dgvRegionConn.Name = "dgvRegionConn"
        dgvRegionConn.Size = New Size(362, 239)
        dgvRegionConn.TabIndex = 0
        ' 
        ' Column10
        ' 
        Column10.HeaderText = "領域番号"
        Column10.Name = "Column10"
        Column10.Width = 60
        ' 
        ' Column11
        ' 
        Column11.HeaderText = "辺1"
        Column11.Name = "Column11"
        Column11.Width = 60
        ' 
        ' Column12
        ' 
        Column12.HeaderText = "辺2"
        Column12.Name = "Column12"
        Column12.Width = 60
        ' 
        ' Column13
        ' 
        Column13.HeaderText = "辺3"
        Column13.Name = "Column13"
        Column13.Width = 60
        ' 
        ' Column14
        ' 
        Column14.HeaderText = "辺4"
        Column14.Name = "Column14"
        Column14.Width = 60
        ' 
        ' TabPage4
        ' 
        TabPage4.Controls.Add(dgvRegion)
        TabPage4.Location = New Point(4, 24)
        TabPage4.Name = "TabPage4"
        TabPage4.Padding = New Padding(3)
        TabPage4.Size = New Size(395, 289)
        TabPage4.TabIndex = 3
        TabPage4.Text = "領域分割データ"
        TabPage4.UseVisualStyleBackColor = True
        ' 
        ' dgvRegion
        ' 
        dgvRegion.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvRegion.Columns.AddRange(New DataGridViewColumn() {RegionNo, Column16, Nrows, NCols, Column19, Column20, Column21, Column22, Column23, Column24, Column25, Column26})
        dgvRegion.Location = New Point(6, 6)
        dgvRegion.Name = "dgvRegion"
        dgvRegion.Size = New Size(366, 261)
        dgvRegion.TabIndex = 0
        ' 
        ' RegionNo
        ' 
        RegionNo.HeaderText = "領域番号"
        RegionNo.Name = "RegionNo"
        RegionNo.Width = 60
        ' 
        ' Column16
        ' 
        Column16.HeaderText = "材料番号"
        Column16.Name = "Column16"
        Column16.Width = 60
        ' 
        ' Nrows
        ' 
        Nrows.HeaderText = "行分割数"
        Nrows.Name = "Nrows"
        Nrows.Width = 60
        ' 
        ' NCols
        ' 
        NCols.HeaderText = "列分割数"
        NCols.Name = "NCols"
        NCols.Width = 60
        ' 
        ' Column19
        ' 
        Column19.HeaderText = "節点1"
        Column19.Name = "Column19"
        Column19.Width = 50
        ' 
        ' Column20
        ' 
        Column20.HeaderText = "節点2"
        Column20.Name = "Column20"
        Column20.Width = 50
        ' 
        ' Column21
        ' 
        Column21.HeaderText = "節点3"
        Column21.Name = "Column21"
        Column21.Width = 50
        ' 
        ' Column22
        ' 
        Column22.HeaderText = "節点4"
        Column22.Name = "Column22"
        Column22.Width = 50
        ' 
        ' Column23
        ' 
        Column23.HeaderText = "節点5"
        Column23.Name = "Column23"
        Column23.Width = 50
        ' 
        ' Column24
        ' 
        Column24.HeaderText = "節点6"
        Column24.Name = "Column24"
        Column24.Width = 50
        ' 
        ' Column25
        ' 
        Column25.HeaderText = "節点7"
        Column25.Name = "Column25"
        Column25.Width = 50
        ' 
        ' Column26
        ' 
        Column26.HeaderText = "節点8"
        Column26.Name = "Column26"
        Column26.Width = 50
        ' 
        ' TabPage5
        ' 
        TabPage5.Controls.Add(dgvMaterial)
        TabPage5.Location = New Point(4, 24)
        TabPage5.Name = "TabPage5"
        TabPage5.Padding = New Padding(3)
        TabPage5.Size = New Size(395, 289)
        TabPage5.TabIndex = 4
        TabPage5.Text = "材料データ"
        TabPage5.UseVisualStyleBackColor = True
        ' 
        ' dgvMaterial
        ' 
        dgvMaterial.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvMaterial.Columns.AddRange(New DataGridViewColumn() {Column6, Column7, Column8, Column9})
        dgvMaterial.Location = New Point(6, 0)
        dgvMaterial.Name = "dgvMaterial"
        dgvMaterial.Size = New Size(319, 216)
        dgvMaterial.TabIndex = 0
        ' 
        ' Column6
        ' 
        Column6.HeaderText = "材料番号"
        Column6.Name = "Column6"
        Column6.Width = 60
        ' 
        ' Column7
        ' 
        Column7.HeaderText = "縦弾性係数"
        Column7.Name = "Column7"
        Column7.Width = 60
        ' 
        ' Column8
        ' 
        Column8.HeaderText = "ポアソン比"
        Column8.Name = "Column8"
        Column8.Width = 60
        ' 
        ' Column9
        ' 
        Column9.HeaderText = "板厚"
        Column9.Name = "Column9"
        Column9.Width = 60
        ' 
        ' StatusStrip1
        ' 
        StatusStrip1.Items.AddRange(New ToolStripItem() {ToolStripStatusLabel1})
        StatusStrip1.Location = New Point(0, 626)
        StatusStrip1.Name = "StatusStrip1"
        StatusStrip1.Size = New Size(1036, 22)
        StatusStrip1.TabIndex = 3
        StatusStrip1.Text = "StatusStrip1"
        ' 
        ' ToolStripStatusLabel1
        ' 
        ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        ToolStripStatusLabel1.Size = New Size(119, 17)
        ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1036, 648)
        Controls.Add(StatusStrip1)
        Controls.Add(TabControl1)
        Controls.Add(PictureBox1)
        Controls.Add(MenuStrip1)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MainMenuStrip = MenuStrip1
        Margin = New Padding(2)
        Name = "Form1"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Grid3v4"
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        CType(dgvBasic, ComponentModel.ISupportInitialize).EndInit()
        TabPage2.ResumeLayout(False)
        CType(dgvNodes, ComponentModel.ISupportInitialize).EndInit()
        TabPage3.ResumeLayout(False)
        CType(dgvRegionConn, ComponentModel.ISupportInitialize).EndInit()
        TabPage4.ResumeLayout(False)
        CType(dgvRegion, ComponentModel.ISupportInitialize).EndInit()
        TabPage5.ResumeLayout(False)
        CType(dgvMaterial, ComponentModel.ISupportInitialize).EndInit()
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 変位拘束ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents X方向変位拘束ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Y方向変位拘束ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Xy方向変位同時拘束ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 荷重ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents X方向荷重ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Y方向荷重ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Xy方向荷重ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 開くToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents メッシュToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents メッシュ分割ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 変位拘束全解除ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 荷重全解除ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 表示ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 節点番号要素番号ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 境界条件ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 出力ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Ver表示ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents dgvBasic As DataGridView
    Friend WithEvents dgvNodes As DataGridView
    Friend WithEvents dgvRegionConn As DataGridView
    Friend WithEvents dgvRegion As DataGridView
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents dgvMaterial As DataGridView
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents ポアソン比 As DataGridViewTextBoxColumn
    Friend WithEvents FEMファイルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewTextBoxColumn
    Friend WithEvents Column13 As DataGridViewTextBoxColumn
    Friend WithEvents Column14 As DataGridViewTextBoxColumn
    Friend WithEvents RegionNo As DataGridViewTextBoxColumn
    Friend WithEvents Column16 As DataGridViewTextBoxColumn
    Friend WithEvents Nrows As DataGridViewTextBoxColumn
    Friend WithEvents NCols As DataGridViewTextBoxColumn
    Friend WithEvents Column19 As DataGridViewTextBoxColumn
    Friend WithEvents Column20 As DataGridViewTextBoxColumn
    Friend WithEvents Column21 As DataGridViewTextBoxColumn
    Friend WithEvents Column22 As DataGridViewTextBoxColumn
    Friend WithEvents Column23 As DataGridViewTextBoxColumn
    Friend WithEvents Column24 As DataGridViewTextBoxColumn
    Friend WithEvents Column25 As DataGridViewTextBoxColumn
    Friend WithEvents Column26 As DataGridViewTextBoxColumn
    Friend WithEvents メッシュ分割節点番号表示ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
End Class
