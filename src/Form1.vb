' Builds a triangular finite-element mesh for a plane elasticity model from a coarse description:
' coarse nodes, eight-node quadrilateral regions, their side-to-side connectivity and their
' materials, read from a CSV file or typed into the grids. Meshing runs in a fixed order: the
' grids or the file fill the class-level arrays, Meshcreate numbers and triangulates every region,
' ScaleSet maps coordinates to drawing units, and the bandwidth routine renumbers nodes and
' elements. Right-drag selections on the picture box then attach displacement constraints or loads
' to mesh nodes, stored per degree of freedom as 2n-1 for x and 2n for y. 保存 writes the solver
' input file, and painting is chosen by the DrawMode string.
Imports System.Drawing.Drawing2D
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Chooses what PictureBox1_Paint draws: "CoarseMesh", "MeshDraw", "MeshandNodeDraw",
    ''' "NodeandElementDraw" or "BoundaryConditionDraw". Any other value draws nothing but the
    ''' selection rectangle.
    ''' </summary>
    Private DrawMode As String = ""

    ''' <summary>
    ''' Decides what a finished right-drag does to the selected nodes: "disx", "disy" and "disxy"
    ''' set constraints, while "forcex", "forcey" and "forcexy" set loads. It stays set across drags
    ''' until another menu choice or ClearAllVariables changes it.
    ''' </summary>
    Private CurrentMode As String = "" ' "disx", "forcex" など

    ''' <summary>
    ''' Largest node number the arrays hold; Meshcreate stops with a message once np reaches it.
    ''' </summary>
    Const mxnd As Integer = 30001
    ''' <summary>
    ''' Largest element number; Meshcreate stops once the element counter reaches it.
    ''' </summary>
    Const mxelm As Integer = 40001
    Const mxnd4 As Integer = 4 * mxnd
    Const mxnd8 As Integer = 8 * mxnd
    ''' <summary>
    ''' Mesh node coordinates in model units, indexed by node number from 1; after
    ''' Collins_BandwidthReduction they follow the new numbering.
    ''' </summary>
    Dim xx(mxnd), yy(mxnd) As Single
    ''' <summary>
    ''' Mesh node positions in drawing units, xx*sx+xoff and yy*sy+yoff. Paint's pan and zoom are
    ''' applied on top of these, and MouseUp hit-tests against them.
    ''' </summary>
    Dim xxg(mxnd), yyg(mxnd) As Single
    ''' <summary>
    ''' Coarse node coordinates 1..INBP, up to 600 nodes, as read from the file or the node grid.
    ''' </summary>
    Dim XP(600), YP(600) As Single
    ''' <summary>
    ''' Coarse node positions in drawing units, filled by ScaleSet and drawn by Coarsemesh.
    ''' </summary>
    Dim XPG(600), YPG(600) As Single
    Dim MTJ(30001, 3) As Integer
    ''' <summary>
    ''' Global node numbers of each triangle's three corners, in element order; mm holds the
    ''' element's material number.
    ''' </summary>
    Dim ii(mxelm), jj(mxelm), kk(mxelm) As Integer
    ''' <summary>
    ''' Per material number: elastic modulus, Poisson ratio and thickness, matching the three value
    ''' columns of dgvMaterial.
    ''' </summary>
    Dim ee(40001), pp(40001) As Single
    Dim hh(40001) As Single, mm(mxelm) As Integer
    Dim name0 As String

    ''' <summary>
    ''' Coarse node count. Dataread leaves it zero when the dialog is cancelled or the data fails a
    ''' check, and that is how 開く knows to stop.
    ''' </summary>
    Dim INBP As Integer
    ''' <summary>
    ''' Region count, used as the loop bound for every per-region array.
    ''' </summary>
    Dim INRG1 As Integer

    ''' <summary>
    ''' For each region, the coarse node numbers of its eight boundary points in shape-function
    ''' order: bottom-left, bottom-middle, bottom-right, right-middle, top-right, top-middle,
    ''' top-left, left-middle. So 1, 3, 5 and 7 are the corners.
    ''' </summary>
    Dim NDN1(600, 9) As Integer
    ''' <summary>
    ''' Neighbour region across each side: 1 bottom (last grid row), 2 right (last column), 3 top
    ''' (first row), 4 left (first column). A value of 0 means the side is on the outer boundary.
    ''' </summary>
    Dim jt1(600, 5) As Integer
    ''' <summary>
    ''' Constraint flag per degree of freedom, with x at 2n-1 and y at 2n; 1 means fixed. Example:
    ''' node 5 uses entries 9 and 10.
    ''' </summary>
    Dim ifix(60002) As Integer
    Dim uu(mxnd), vv(mxnd) As Single

    Dim np, ne, nm, np2 As Integer


    Public new_num(np) As Integer
    ''' <summary>
    ''' Grid points per region along the rows (eta) and the columns (xi). A region has nrow-1 by
    ''' ncol-1 cells, and both counts must be at least 2 for Meshcreate's spacing of 2/(n-1).
    ''' </summary>
    Dim nrow(600), ncol(600) As Integer
    ''' <summary>
    ''' Material number of each region; Meshcreate copies it to every element the region produces.
    ''' </summary>
    Dim matnoArr(600) As Integer
    ''' <summary>
    ''' Prescribed displacement and nodal load per degree of freedom, using the same indexing as
    ''' ifix.
    ''' </summary>
    Dim tu(60002), tf(60002) As Single
    ''' <summary>
    ''' Counts of nodes with at least one fixed direction (nfix) and with a non-zero load (nf), both
    ''' recounted after every selection.
    ''' </summary>
    Dim nfix As Integer = 0
    Dim nf As Integer = 0
    ''' <summary>
    ''' Lists, in order of first selection, of the node numbers carrying a constraint
    ''' (ibound(1..nbound)) or a load (iload(1..nload)). 保存 and BoundaryConditionDraw walk only
    ''' these entries.
    ''' </summary>
    Dim ibound(mxnd), iload(mxnd) As Integer
    Dim nbound As Integer = 0
    Dim nload As Integer = 0

    ''' <summary>
    ''' Pan in pixels. Together with zoomFactor it maps drawing units to the control: screen =
    ''' value*zoomFactor + offset.
    ''' </summary>
    Dim offset As New PointF(0, 0)      ' 原点と図形の距離
    Dim zoomFactor As Single = 1.0F     ' 現在の倍率
    Dim isDragging As Boolean = False   ' ドラッグ中かどうか
    Dim dragStart As Point              ' ドラッグ開始位置
    Dim isSelecting As Boolean = False  ' 選択中かどうか
    Dim selectStart As Point            ' 選択開始位置
    Dim selectEnd As Point              ' 選択終点位置
    ''' <summary>
    ''' Nodes caught by the last right-drag; cleared at the start of each selection.
    ''' </summary>
    Dim selectedNodes As New List(Of Integer) ' 選択された節点番号
    ''' <summary>
    ''' Every node ever selected, each added once.
    ''' </summary>
    Dim markedNodes As New List(Of Integer) ' 視覚的にマークする節点

    ''' <summary>
    ''' Linear map from model units to drawing units, set by ScaleSet. sy is negative so that a
    ''' larger model y is drawn higher on screen.
    ''' </summary>
    Dim sx As Single, sy As Single
    Dim xoff As Single, yoff As Single
    Private isDataLoaded As Boolean = False
    ''' <summary>
    ''' Becomes True on the first 開く and is never reset, so from then on the mesh commands skip the
    ''' coarse-mesh confirmation.
    ''' </summary>
    Dim Fileflag = False
    ''' <summary>
    ''' Blocks dgvRegion_CellValueChanged while PropagateDivisionConsistency writes row and column
    ''' counts, so its own writes do not start new propagations.
    ''' </summary>
    Private isUpdating As Boolean = False

    ''' <summary>
    ''' Sets up the picture box and builds the column layout of the five grids. LoadFromGrid,
    ''' UpdateFromGrids and PropagateDivisionConsistency use these column names as keys, and
    ''' Dataread rebuilds the same layout.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        PictureBox1.BackColor = Color.White

        Me.DoubleBuffered = True
        ' The handler has no Handles clause, so it is attached here.
        AddHandler PictureBox1.MouseWheel, AddressOf PictureBox1_MouseWheel
        ' Zoom affects only an assigned Image, not what Paint draws.
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        メッシュToolStripMenuItem.Enabled = True
        変位拘束ToolStripMenuItem.Enabled = False
        荷重ToolStripMenuItem.Enabled = False
        表示ToolStripMenuItem.Enabled = False
        ' TabControl1 の幅と高さを指定
        TabControl1.Width = 403
        TabControl1.Height = 317
        ' Row 0 of this grid holds the three counts that LoadFromGrid reads.
        With dgvBasic
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .Columns.Clear()
            .Columns.Add("ColRegion", "領域数")
            .Columns.Add("ColNodes", "節点数")
            .Columns.Add("ColMaterial", "材料数")
            .Rows.Clear()
            .Columns("ColRegion").Width = 70
            .Columns("ColNodes").Width = 70
            .Columns("ColMaterial").Width = 50
        End With


        With dgvNodes
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .Columns.Clear()
            .Columns.Add("NodeNo", "節点番号")
            .Columns.Add("X", "X座標")
            .Columns.Add("Y", "Y座標")
            .Rows.Clear()

            .Columns("NodeNo").Width = 60
            .Columns("X").Width = 55
            .Columns("Y").Width = 55
        End With

        ' Columns 1 to 4 hold the neighbour on sides 1 to 4; UpdateFromGrids and
        ' UpdateVariablesFromGrid read them by position.
        With dgvRegionConn
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .Columns.Clear()
            .Columns.Add("RegionNo", "領域番号")
            .Columns.Add("Bottom", "辺1")
            .Columns.Add("Right", "辺2")
            .Columns.Add("Top", "辺3")
            .Columns.Add("Left", "辺4")
            .Rows.Clear()

            .Columns("RegionNo").Width = 70
            .Columns("Bottom").Width = 50
            .Columns("Right").Width = 50
            .Columns("Top").Width = 50
            .Columns("Left").Width = 50

        End With

        ' Column order is region, material, rows, columns, then Ndn1..Ndn8.
        ' UpdateVariablesFromGrid reads Ndn j at index 3+j and 出力 writes the cells in this order,
        ' so inserting a column shifts both.
        With dgvRegion
            .Columns.Clear()
            .Columns.Add("RegionNo", "領域番号")
            .Columns.Add("MaterialNo", "材料番号")
            .Columns.Add("NRows", "行数")
            .Columns.Add("NCols", "列数")

            For i As Integer = 1 To 8

                .Columns.Add("Ndn" & i, "Ndn" & i)
            Next

            .Rows.Clear()

            .Columns("RegionNo").Width = 60
            .Columns("MaterialNo").Width = 60
            .Columns("NRows").Width = 50
            .Columns("NCols").Width = 50
            .Columns("Ndn1").Width = 50
            .Columns("Ndn2").Width = 50
            .Columns("Ndn3").Width = 50
            .Columns("Ndn4").Width = 50
            .Columns("Ndn5").Width = 50
            .Columns("Ndn6").Width = 50
            .Columns("Ndn7").Width = 50
            .Columns("Ndn8").Width = 50


        End With

        ' Material rows hold number, modulus, Poisson ratio and thickness, the same order Dataread
        ' reads and 出力 writes.
        With dgvMaterial
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .Columns.Clear()
            .Columns.Add("MaterialNo", "材料番号")
            .Columns.Add("縦弾性係数", "縦弾性係数")
            .Columns.Add("ポアソン比", "ポアソン比")
            .Columns.Add("厚さ", "厚さ")
            .Rows.Clear()

        End With
    End Sub

    ''' <summary>
    ''' Keeps the grid panel at a fixed 400-pixel width on the left and gives the picture box the
    ''' rest. Both start below a band four menu heights tall.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' 枠外をクリックする目印になる枠外の長さ
        Dim margin As Integer = 4 * MenuStrip1.Height

        ' TabControl1 の配置とサイズ設定
        TabControl1.Left = 0
        TabControl1.Top = margin
        TabControl1.Width = 400 ' 固定幅でいいならこれでも可
        TabControl1.Height = Me.ClientSize.Height - margin

        ' PictureBox1 の配置とサイズ設定
        Dim margin2 As Integer = 10
        PictureBox1.Left = TabControl1.Right
        PictureBox1.Top = margin
        ' The picture box size changes here, but sx, sy and the scaled coordinates are not
        ' recomputed until ScaleSet runs again.
        PictureBox1.Width = Me.ClientSize.Width - PictureBox1.Left - margin2
        PictureBox1.Height = Me.ClientSize.Height - margin

        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
    End Sub

    ''' <summary>
    ''' Draws in the order chosen by DrawMode, then overlays the live selection rectangle.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' 図の移動
        g.TranslateTransform(offset.X, offset.Y)
        ' With the default prepend order, the scale acts first and the translation second. This
        ' gives screen = value*zoomFactor + offset, the same formula MouseUp and MouseWheel use.
        g.ScaleTransform(zoomFactor, zoomFactor)

        ' MeshandNodeDraw and NodeandElementDraw produce the same picture. BoundaryConditionDraw
        ' adds the ibound/iload symbols over the ones MeshDraw already draws.
        Select Case DrawMode
            Case "CoarseMesh"
                Coarsemesh(g)
            Case "MeshDraw"
                MeshDraw(g)
            Case "MeshandNodeDraw"
                MeshDraw(g)
                NodeNumberDraw(g)      ' 節点番号の描画を追加
                ElementNumberDraw(g)
            Case "NodeandElementDraw"
                MeshDraw(g)
                NodeNumberDraw(g)
                ElementNumberDraw(g) ' 要素番号の描画を追加
            Case "BoundaryConditionDraw"
                MeshDraw(g)
                NodeNumberDraw(g)
                ElementNumberDraw(g)
                BoundaryConditionDraw(g)
        End Select

        ' 選択範囲をリアルタイムに描画
        If isSelecting Then
            ' selectStart and selectEnd are raw mouse positions, so the rectangle is drawn without
            ' pan or zoom.
            g.ResetTransform() ' 描画座標系に戻す
            Dim rectX As Integer = Math.Min(selectStart.X, selectEnd.X)
            Dim rectY As Integer = Math.Min(selectStart.Y, selectEnd.Y)
            Dim rectW As Integer = Math.Abs(selectStart.X - selectEnd.X)
            Dim rectH As Integer = Math.Abs(selectStart.Y - selectEnd.Y)
            g.DrawRectangle(Pens.Red, rectX, rectY, rectW, rectH)
        End If

    End Sub
    ''' <summary>
    ''' Zooms by a factor of 1.1 per wheel event around the cursor. The model point under the cursor
    ''' is found with the old zoom, and offset is chosen so that point stays put. Example: offset
    ''' (0,0), zoom 1, cursor (100,50), wheel up: the point is (100,50), zoom becomes 1.1 and offset
    ''' becomes (100-110, 50-55) = (-10,-5). A delta of zero counts as zooming out.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs)
        Dim oldZoom As Single = zoomFactor

        If e.Delta > 0 Then
            zoomFactor *= 1.1F
        Else
            zoomFactor /= 1.1F
        End If

        Dim mouseX As Integer = e.X
        Dim mouseY As Integer = e.Y

        ' 図形の拡大率の変化分を補正して、offsetを更新
        Dim worldMouseX As Single = (mouseX - offset.X) / oldZoom
        Dim worldMouseY As Single = (mouseY - offset.Y) / oldZoom

        offset.X = mouseX - worldMouseX * zoomFactor
        offset.Y = mouseY - worldMouseY * zoomFactor

        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' The left button starts panning and the right button starts a selection; other buttons do
    ''' nothing.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        ' The wheel goes to the focused control, and a PictureBox takes no focus from a click itself.
        PictureBox1.Focus()
        If e.Button = MouseButtons.Left Then ' 左ボタンでドラッグ移動
            isDragging = True
            dragStart = e.Location

        ElseIf e.Button = MouseButtons.Right Then ' 右ボタンで範囲選択
            isSelecting = True
            selectStart = e.Location
            selectEnd = e.Location
        End If

    End Sub

    ''' <summary>
    ''' Panning adds only the movement since the previous event and then moves dragStart, so the
    ''' offset accumulates without drift.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If isDragging Then
            ' ドラッグ中なら図形を移動

            offset.X += e.X - dragStart.X
            offset.Y += e.Y - dragStart.Y
            dragStart = e.Location
            PictureBox1.Invalidate()

        ElseIf isSelecting Then
            ' 選択範囲の終点を更新して再描画
            selectEnd = e.Location
            PictureBox1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A pan ends here on any button release. A selection hit-tests every mesh node with the Paint
    ''' transform and applies CurrentMode to the hits. It then marks them, recounts nfix and nf over
    ''' all nodes, and appends new nodes to ibound and iload.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        If isDragging Then
            isDragging = False
            Exit Sub
        End If

        If isSelecting Then
            isSelecting = False

            ' 初期化
            selectedNodes.Clear()

            ' The rectangle is normalised, so a drag in any direction gives left<=right and
            ' top<=bottom.
            Dim left As Integer = Math.Min(selectStart.X, selectEnd.X)
            Dim right As Integer = Math.Max(selectStart.X, selectEnd.X)
            Dim top As Integer = Math.Min(selectStart.Y, selectEnd.Y)
            Dim bottom As Integer = Math.Max(selectStart.Y, selectEnd.Y)

            ' 節点を逆変換して画面上の位置と比較して選択
            For i As Integer = 1 To np
                ' Only mesh nodes 1..np can be picked; before a mesh exists np is 0 and nothing is
                ' selected.
                Dim screenX As Single = xxg(i) * zoomFactor + offset.X
                Dim screenY As Single = yyg(i) * zoomFactor + offset.Y

                If screenX >= left AndAlso screenX <= right AndAlso
           screenY >= top AndAlso screenY <= bottom Then
                    selectedNodes.Add(i) ' 選択節点番号を追加
                End If
            Next

            ' 選択結果の表示
            If selectedNodes.Count > 0 Then
                MessageBox.Show("選択された節点番号：" & vbCrLf &
                        String.Join(", ", selectedNodes),
                        "選択結果", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' モードに応じて処理後，markedNodesに積む
            If selectedNodes.Count > 0 Then
                ' Degree of freedom 2n-1 is x and 2n is y. An empty or non-numeric entry,
                ' including a cancelled InputBox, fails TryParse and leaves every node unchanged.
                If CurrentMode = "disx" Then
                    Dim input = InputBox("X方向変位を入力してください", "X変位拘束", "0")
                    Dim val As Single
                    If Single.TryParse(input, val) Then
                        For Each node In selectedNodes
                            ifix(2 * node - 1) = 1 ' X方向固定
                            tu(2 * node - 1) = val
                        Next
                    Else
                        System.Windows.Forms.MessageBox.Show("数値が不正です")
                    End If

                ElseIf CurrentMode = "disy" Then
                    Dim input = InputBox("Y方向変位を入力してください", "Y変位拘束", "0")
                    Dim val As Single
                    If Single.TryParse(input, val) Then
                        For Each node In selectedNodes
                            ifix(2 * node) = 1
                            tu(2 * node) = val
                        Next
                    Else
                        System.Windows.Forms.MessageBox.Show("数値が不正です")
                    End If
                ElseIf CurrentMode = "disxy" Then
                    ' Both boxes are shown before either is parsed; if either value fails, neither
                    ' direction is applied.
                    Dim inputX = InputBox("X方向変位を入力してください", "X変位拘束", "0")
                    Dim inputY = InputBox("Y方向変位を入力してください", "Y変位拘束", "0")
                    Dim x As Single, y As Single

                    If Single.TryParse(inputX, x) AndAlso Single.TryParse(inputY, y) Then
                        For Each node In selectedNodes
                            ifix(2 * node - 1) = 1
                            tu(2 * node - 1) = x
                            ifix(2 * node) = 1
                            tu(2 * node) = y
                        Next
                    Else
                        System.Windows.Forms.MessageBox.Show("いずれかの数値が不正です")
                    End If

                ElseIf CurrentMode = "forcex" Then
                    ' Loads overwrite the previous value rather than adding to it, so entering 0
                    ' removes that component.
                    Dim input = InputBox("X方向荷重を入力してください", "X方向荷重", "0")
                    Dim val As Single
                    If Single.TryParse(input, val) Then
                        For Each node In selectedNodes
                            tf(2 * node - 1) = val
                        Next
                    Else
                        System.Windows.Forms.MessageBox.Show("数値が不正です")
                    End If
                ElseIf CurrentMode = "forcey" Then
                    Dim input = InputBox("Y方向荷重を入力してください", "Y方向荷重", "0")
                    Dim val As Single
                    If Single.TryParse(input, val) Then
                        For Each node In selectedNodes
                            tf(2 * node) = val
                        Next
                    Else
                        System.Windows.Forms.MessageBox.Show("数値が不正です")
                    End If
                ElseIf CurrentMode = "forcexy" Then
                    Dim inputX = InputBox("X方向荷重を入力してください", "X方向荷重", "0")
                    Dim inputY = InputBox("Y方向荷重を入力してください", "Y方向荷重", "0")
                    Dim x As Single, y As Single

                    If Single.TryParse(inputX, x) AndAlso Single.TryParse(inputY, y) Then
                        For Each node In selectedNodes
                            tf(2 * node - 1) = x
                            tf(2 * node) = y
                        Next
                    Else
                        System.Windows.Forms.MessageBox.Show("いずれかの数値が不正です")
                    End If
                End If

                ' 処理後に印をつける
                For Each node In selectedNodes
                    ' A node is marked once, however many times it is selected.
                    If Not markedNodes.Contains(node) Then markedNodes.Add(node)
                Next
            End If


            ' nfix is rebuilt from ifix over all nodes, so a node fixed in x by one drag and in y
            ' by another still counts once.
            nfix = 0
            Dim countedNodes(np) As Boolean

            For i As Integer = 1 To np
                If ifix(2 * i - 1) = 1 OrElse ifix(2 * i) = 1 Then
                    If Not countedNodes(i) Then
                        nfix += 1
                        countedNodes(i) = True
                    End If
                End If
            Next

            ' nf is rebuilt the same way from tf.
            nf = 0
            Dim countedNodes2(np) As Boolean

            For i As Integer = 1 To np
                If tf(2 * i - 1) <> 0 OrElse tf(2 * i) <> 0 Then
                    If Not countedNodes2(i) Then
                        nf += 1
                        countedNodes2(i) = True
                    End If
                End If
            Next
            ' 境界データの記録

            For Each node In selectedNodes
                ' ifix が立っていれば ibound に記録
                If ifix(2 * node - 1) = 1 OrElse ifix(2 * node) = 1 Then
                    ' A linear search keeps ibound free of duplicates; a node already listed keeps
                    ' its first position.
                    Dim alreadyExists As Boolean = False
                    For j As Integer = 1 To nbound
                        If ibound(j) = node Then
                            alreadyExists = True
                            Exit For
                        End If
                    Next
                    If Not alreadyExists Then
                        nbound += 1
                        ibound(nbound) = node
                    End If
                End If
            Next

            For Each node In selectedNodes
                ' tf が0でない節点を iload に記録
                If tf(2 * node - 1) <> 0 OrElse tf(2 * node) <> 0 Then
                    ' Same rule for iload: only nodes with a non-zero component are appended, each
                    ' once.
                    Dim alreadyExists As Boolean = False
                    For j As Integer = 1 To nload
                        If iload(j) = node Then
                            alreadyExists = True
                            Exit For
                        End If
                    Next
                    If Not alreadyExists Then
                        nload += 1
                        iload(nload) = node
                    End If
                End If
            Next

            PictureBox1.Invalidate()
        End If
    End Sub

    Private Sub X方向変位拘束ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles X方向変位拘束ToolStripMenuItem.Click
        ' Each of these six handlers only sets the mode; the work happens in the next right-drag's
        ' MouseUp.
        CurrentMode = "disx"
        System.Windows.Forms.MessageBox.Show("右ボタンで範囲を指示して，拘束節点を選択してください")
    End Sub

    Private Sub Y方向変位拘束ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Y方向変位拘束ToolStripMenuItem.Click
        CurrentMode = "disy"
        System.Windows.Forms.MessageBox.Show("右ボタンで範囲を指示して，拘束節点を選択してください")
    End Sub
    Private Sub Xy方向変位同時拘束ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Xy方向変位同時拘束ToolStripMenuItem.Click
        CurrentMode = "disxy"
        System.Windows.Forms.MessageBox.Show("右ボタンで範囲を指示して，拘束節点を選択してください")
    End Sub
    Private Sub X方向荷重ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles X方向荷重ToolStripMenuItem.Click
        CurrentMode = "forcex"
        System.Windows.Forms.MessageBox.Show("右ボタンで範囲を指示して，荷重節点を選択してください")
    End Sub

    Private Sub Y方向荷重ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Y方向荷重ToolStripMenuItem.Click
        CurrentMode = "forcey"
        System.Windows.Forms.MessageBox.Show("右ボタンで範囲を指示して，荷重節点を選択してください")
    End Sub

    Private Sub Xy方向荷重ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Xy方向荷重ToolStripMenuItem.Click
        CurrentMode = "forcexy"
        System.Windows.Forms.MessageBox.Show("右ボタンで範囲を指示して，荷重節点を選択してください")
    End Sub
    Private Sub 図形AToolStripMenuItem_Click(sender As Object, e As EventArgs)
        selectedNodes.Clear()
    End Sub
    ''' <summary>
    ''' End stops the process at once, without running the form's closing events.
    ''' </summary>
    Private Sub 終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了ToolStripMenuItem.Click
        End
    End Sub
    'ファイルを開く
    Private Sub 開くToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 開くToolStripMenuItem.Click
        ' Fileflag is set before the read, so even a cancelled or failed open switches the mesh
        ' commands to their no-confirmation path.
        Fileflag = True
        ' メッシュデータ読み込み
        ClearAllVariables()
        ' Counts, boundary data and the modes are already cleared at this point, so constraints
        ' from the previous model do not carry over.
        Try
            Dataread()
        Catch ex As Exception
            ' A field that will not convert stops Input with file 1 still open.
            FileClose(1)
            MessageBox.Show("ファイル読み込み中にエラー: " & ex.Message)
            Exit Sub
        End Try
        ' Exits when the dialog was cancelled or the data had an error, leaving the menus as they
        ' were.
        If INBP = 0 Then Exit Sub

        ' 描画準備
        ScaleSet()

        ' PictureBox1 に描画
        DrawMode = "CoarseMesh"
        ' Coarsemesh draws XPG/YPG, which ScaleSet has just filled.
        PictureBox1.Invalidate()
        メッシュToolStripMenuItem.Enabled = True
        変位拘束ToolStripMenuItem.Enabled = True
        荷重ToolStripMenuItem.Enabled = True
        表示ToolStripMenuItem.Enabled = True

    End Sub
    ''' <summary>
    ''' Reads the CSV with the Input statement, one field per call, so line breaks and commas both
    ''' just separate fields. The expected sequence is: title; region, coarse node and material
    ''' counts; per node its number, x and y; per region its number and four neighbours; per region
    ''' its number, material, row and column counts and eight coarse node numbers; per material its
    ''' number, modulus, Poisson ratio and thickness. On a failed check it shows a message, sets
    ''' INBP to 0 and closes file 1.
    ''' </summary>
    Sub Dataread()
        'ファイルオープン属性

        Dim q(9) As Object

        Dim i, i1, j, j1, m As Integer

        ' === データクリアを最初に実行 ===
        isDataLoaded = True

        ' Clears loads, displacements and boundary lists before the dialog opens, so they are
        ' empty even if the user cancels.
        For j = 1 To mxnd
            tf(j) = 0
            tu(j) = 0
            uu(j) = 0
            vv(j) = 0
            ibound(j) = 0
            iload(j) = 0
        Next
        For j = 1 To 60002
            ifix(j) = 0
        Next


        ' OpenFileDialog インスタンスの生成
        Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog()

        ' フィルタの設定
        openFileDialog1.Filter = "データファイル (*.csv)|*.csv"

        ' ダイアログの表示
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ' 選択されたファイルのパスを変数に代入
            Dim selectedFilePath As String = openFileDialog1.FileName
            ' ファイルを読み込む
            FileOpen(1, selectedFilePath, OpenMode.Input)
            'ファイルの読み込み

            Dim title As String = ""
            Dim nreg As Integer
            Input(1, title)
            Input(1, nreg)
            Input(1, INBP)
            Input(1, nm)
            With dgvBasic
                ' Mono's grid drops the rows added below while its current cell sits on the new row.
                .CurrentCell = Nothing
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .Columns.Clear()
                .Columns.Add("ColRegion", "領域数")
                .Columns.Add("ColNodes", "節点数")
                .Columns.Add("ColMaterial", "材料数")
                .Rows.Clear()
                .Columns("ColRegion").Width = 70
                .Columns("ColNodes").Width = 70
                .Columns("ColMaterial").Width = 50
                .Rows.Add(nreg, INBP, nm)
            End With
            With dgvNodes
                .CurrentCell = Nothing
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .Columns.Clear()
                .Columns.Add("NodeNo", "節点番号")
                .Columns.Add("X", "X座標")
                .Columns.Add("Y", "Y座標")
                .Rows.Clear()

                .Columns("NodeNo").Width = 60
                .Columns("X").Width = 55
                .Columns("Y").Width = 55
            End With
            INRG1 = nreg

            ' Node numbers must run 1, 2, 3… in file order. The row is added to the grid before
            ' the check, so the bad row stays visible. Example: numbers 1, 2, 4 fail on the third
            ' row.
            For i = 1 To INBP
                Input(1, i1)
                Input(1, XP(i))
                Input(1, YP(i))
                dgvNodes.Rows.Add(i, XP(i), YP(i))
                If i <> i1 Then
                    MsgBox("データエラー  （粗節点番号） ")
                    INBP = 0
                    FileClose(1)
                    Exit Sub
                End If
            Next i
            With dgvRegionConn
                .CurrentCell = Nothing
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .Columns.Clear()
                .Columns.Add("RegionNo", "領域番号")
                .Columns.Add("Bottom", "辺1")
                .Columns.Add("Right", "辺2")
                .Columns.Add("Top", "辺3")
                .Columns.Add("Left", "辺4")
                .Rows.Clear()

                .Columns("RegionNo").Width = 70
                .Columns("Bottom").Width = 50
                .Columns("Right").Width = 50
                .Columns("Top").Width = 50
                .Columns("Left").Width = 50

            End With
            ' Connectivity is stored under the region number read from each line, so these lines
            ' may come in any order.
            For i = 1 To INRG1
                Input(1, j1)
                Input(1, jt1(j1, 1)) 'Bottom
                Input(1, jt1(j1, 2)) 'Right
                Input(1, jt1(j1, 3)) 'Top
                Input(1, jt1(j1, 4)) 'Left

            Next i

            ' The grid is filled afterwards by index and shows regions 1..INRG1.
            For i = 1 To INRG1
                dgvRegionConn.Rows.Add(i, jt1(i, 1), jt1(i, 2), jt1(i, 3), jt1(i, 4))
            Next i

            ne = 0
            np = 0
            With dgvRegion
                .CurrentCell = Nothing
                .Columns.Clear()
                .Columns.Add("RegionNo", "領域番号")
                .Columns.Add("MaterialNo", "材料番号")
                .Columns.Add("NRows", "行数")
                .Columns.Add("NCols", "列数")

                For s0 As Integer = 1 To 8

                    .Columns.Add("Ndn" & s0, "Ndn" & s0)
                Next

                .Rows.Clear()

                .Columns("RegionNo").Width = 60
                .Columns("MaterialNo").Width = 60
                .Columns("NRows").Width = 50
                .Columns("NCols").Width = 50
                .Columns("Ndn1").Width = 50
                .Columns("Ndn2").Width = 50
                .Columns("Ndn3").Width = 50
                .Columns("Ndn4").Width = 50
                .Columns("Ndn5").Width = 50
                .Columns("Ndn6").Width = 50
                .Columns("Ndn7").Width = 50
                .Columns("Ndn8").Width = 50


            End With
            ' Unlike connectivity, division data is stored by line position; the region number on
            ' each line only goes to the grid.
            For i = 1 To INRG1
                Input(1, j1)
                Input(1, m)
                Input(1, nrow(i)) '行数
                Input(1, ncol(i)) '列数
                For j = 1 To 8
                    Input(1, q(j))
                Next
                matnoArr(i) = m
                dgvRegion.Rows.Add(j1, m, nrow(i), ncol(i), q(1), q(2), q(3), q(4), q(5), q(6), q(7), q(8))

                For j = 1 To 8
                    ' q holds Object values, which are converted to Integer on assignment.
                    NDN1(i, j) = q(j)  ' 節点番号
                Next
            Next i



            ' More than 10 materials is rejected; MeshDraw likewise has fill colours only for
            ' materials 1 to 10.
            If nm > 10 Then
                MsgBox("材料数エラー （材料数 =< 10 ） ")
                INBP = 0
                FileClose(1)
                Exit Sub
            End If
            With dgvMaterial
                .CurrentCell = Nothing
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .Columns.Clear()
                .Columns.Add("MaterialNo", "材料番号")
                .Columns.Add("縦弾性係数", "縦弾性係数")
                .Columns.Add("ポアソン比", "ポアソン比")
                .Columns.Add("厚さ", "厚さ")
                .Rows.Clear()
            End With

            ' Material numbers must also run 1..nm in order.
            For i = 1 To nm
                Input(1, j)
                Input(1, ee(i))
                Input(1, pp(i))
                Input(1, hh(i))
                dgvMaterial.Rows.Add(i, ee(i), pp(i), hh(i))
                If i <> j Then
                    MsgBox("データエラー  （材料データ） ")
                    INBP = 0
                    FileClose(1)
                    Exit Sub
                End If
            Next i
            FileClose(1)

        End If
    End Sub
    ''' <summary>
    ''' For each region in turn, computes grid point coordinates from the eight coarse nodes and
    ''' reuses the node numbers already on sides shared with an earlier region. It numbers the
    ''' remaining points from a running counter and then splits every cell into two triangles. A
    ''' shared side takes its numbers from the lower-numbered region of the pair, because regions
    ''' run in increasing order and only smaller neighbours are looked up. np ends as the largest
    ''' node number used and ne as the element count.
    ''' </summary>
    Private Sub Meshcreate()
        ' 領域の8節点の座標
        Dim q(9) As Object
        Dim qq(9) As Object
        ' 8節点アイソパラメトリック形状関数
        Dim shp(9) As Object
        ' 領域内格子点の節点番号と座標
        Dim zg(601, 601) As Object
        Dim yg(601, 601) As Object
        Dim xg(601, 601) As Object
        ' 各領域の辺上の節点番号
        Dim A0(3000, 5, 601) As Object
        ' 四角形セルの頂点の通し番号
        Dim corner(5) As Object
        Dim Pnl(4) As Integer
        Dim xy0(30001) As Integer
        Dim x0(30001) As Single
        Dim y0(30001) As Single
        ' b(side, neighbour side) is +1 when the neighbour's side list runs the same way as ours
        ' and -1 when it runs backwards. Example: our bottom against the neighbour's top (1,3) is
        ' +1, since both list columns left to right. Bottom against bottom (1,1) is -1, since the
        ' neighbour is turned over and our column 1 meets its last column.
        Dim b(5, 5) As Integer

        ' 隣接領域の辺をたどる向き（自領域の辺, 隣接領域の辺）
        b(1, 1) = -1
        b(2, 1) = 1
        b(3, 1) = 1
        b(4, 1) = -1
        b(1, 2) = 1
        b(2, 2) = -1
        b(3, 2) = -1
        b(4, 2) = 1
        b(1, 3) = 1
        b(2, 3) = -1
        b(3, 3) = -1
        b(4, 3) = 1
        b(1, 4) = -1
        b(2, 4) = 1
        b(3, 4) = 1
        b(4, 4) = -1

        ne = 0
        np = 0

        Dim i, j, k, n1, n2, n3 As Integer
        Dim maxBand As Integer = 0
        Dim ie As Integer
        Dim nc As Integer = 0
        ie = 0
        Dim ireg As Integer
        Dim t, deta, dxi, eta, xi, d1, d2 As Single
        Dim nd, rowStart, colStart, rowEnd, colEnd, nbr, nbrSide, m, ip, istep, itr As Integer

        For i = 1 To np
            xx(i) = 0
            yy(i) = 0
        Next

        For ireg = 1 To INRG1
            For i = 1 To 8
                nd = NDN1(ireg, i)
                q(i) = XP(nd)
                qq(i) = YP(nd)
            Next
            q(9) = q(1)
            qq(9) = qq(1)

            ' 格子点の座標を形状関数で求める
            t = nrow(ireg) - 1
            ' Points are evenly spaced in the parent square. With nrow=5, deta=0.5 and the rows
            ' sit at eta 1, 0.5, 0, -0.5 and -1; columns run likewise from xi=-1 to 1.
            deta = 2.0 / t
            t = ncol(ireg) - 1
            dxi = 2.0 / t
            For i = 1 To nrow(ireg)
                t = i - 1
                eta = 1.0 - t * deta
                For j = 1 To ncol(ireg)
                    t = j - 1
                    xi = -1.0 + t * dxi
                    ' Eight-node serendipity shape functions: shp(k) is 1 at coarse node k and 0
                    ' at the other seven, and they sum to 1. Check at the centre, xi=eta=0: the
                    ' corners give -0.25 each and the midpoints 0.5 each, for a total of 1.
                    shp(1) = -0.25 * (1.0 - xi) * (1.0 - eta) * (xi + eta + 1.0)
                    shp(2) = 0.5 * (1.0 - xi ^ 2) * (1.0 - eta)
                    shp(3) = 0.25 * (1.0 + xi) * (1.0 - eta) * (xi - eta - 1.0)
                    shp(4) = 0.5 * (1.0 + xi) * (1.0 - eta ^ 2)
                    shp(5) = 0.25 * (1.0 + xi) * (1.0 + eta) * (xi + eta - 1.0)
                    shp(6) = 0.5 * (1.0 - xi ^ 2) * (1.0 + eta)
                    shp(7) = 0.25 * (1.0 - xi) * (1.0 + eta) * (eta - xi - 1.0)
                    shp(8) = 0.5 * (1.0 - xi) * (1.0 - eta ^ 2)
                    xg(i, j) = 0
                    yg(i, j) = 0
                    For k = 1 To 8
                        xg(i, j) = xg(i, j) + q(k) * shp(k)
                        yg(i, j) = yg(i, j) + qq(k) * shp(k)
                    Next
                Next
            Next

            ' 番号付け済みの隣接領域から辺上の節点番号を引き継ぐ
            rowStart = 1
            colStart = 1
            rowEnd = nrow(ireg)
            colEnd = ncol(ireg)
            ' Only neighbours numbered 1..ireg are consulted, since their A0 is already filled; a
            ' larger neighbour copies from this region later instead.
            For i = 1 To 4
                nbr = jt1(ireg, i)
                If Not (nbr = 0 Or nbr > ireg) Then
                    ' nbrSide is the neighbour's side that names this region back.
                    For j = 1 To 4
                        If jt1(nbr, j) = ireg Then nbrSide = j
                    Next
                    ' k is the number of points along the shared side: ncol for bottom and top,
                    ' nrow for right and left. It must equal the neighbour's count on its side,
                    ' which PropagateDivisionConsistency keeps in step in the grid.
                    k = ncol(ireg)
                    If i = 2 Or i = 4 Then k = nrow(ireg)
                    ip = 1
                    istep = b(i, nbrSide)
                    ' Walking backwards starts at the neighbour's last point.
                    If istep = -1 Then ip = k
                    For j = 1 To k
                        Select Case i
                            Case 1
                                ' Moving rowEnd, colEnd, rowStart or colStart inward excludes the
                                ' inherited row or column from the new numbering below.
                                zg(nrow(ireg), j) = A0(nbr, nbrSide, ip)
                                rowEnd = nrow(ireg) - 1
                            Case 2
                                zg(j, ncol(ireg)) = A0(nbr, nbrSide, ip)
                                colEnd = ncol(ireg) - 1
                            Case 3
                                zg(1, j) = A0(nbr, nbrSide, ip)
                                rowStart = 2
                            Case 4
                                zg(j, 1) = A0(nbr, nbrSide, ip)
                                colStart = 2
                        End Select
                        ip = ip + istep
                    Next
                End If
            Next

            ' 残りの節点に新しい番号を付け，辺上の節点番号を記録
            If rowStart <= rowEnd AndAlso colStart <= colEnd Then
                For i = rowStart To rowEnd
                    For j = colStart To colEnd
                        nc = nc + 1
                        zg(i, j) = nc
                    Next
                Next
                For i = 1 To ncol(ireg)
                    A0(ireg, 1, i) = zg(nrow(ireg), i)
                    A0(ireg, 3, i) = zg(1, i)
                Next
                For i = 1 To nrow(ireg)
                    A0(ireg, 2, i) = zg(i, ncol(ireg))
                    A0(ireg, 4, i) = zg(i, 1)
                Next
            End If

            ' Flattens the region grid row by row: local index k = (i-1)*ncol + j, which corner()
            ' below refers to.
            k = 1
            For i = 1 To nrow(ireg)
                For j = 1 To ncol(ireg)
                    x0(k) = xg(i, j)
                    y0(k) = yg(i, j)
                    xy0(k) = zg(i, j)
                    k = k + 1
                Next
            Next

            ' 各四角形セルを短い対角線で2つの三角形要素に分割
            For i = 1 To nrow(ireg) - 1
                For j = 2 To ncol(ireg)
                    d1 = Math.Sqrt((xg(i, j) - xg(i + 1, j - 1)) ^ 2 + (yg(i, j) - yg(i + 1, j - 1)) ^ 2)
                    d2 = Math.Sqrt((xg(i + 1, j) - xg(i, j - 1)) ^ 2 + (yg(i + 1, j) - yg(i, j - 1)) ^ 2)
                    corner(1) = ncol(ireg) * i + j - 1
                    corner(2) = ncol(ireg) * i + j
                    corner(3) = ncol(ireg) * (i - 1) + j
                    corner(4) = ncol(ireg) * (i - 1) + j - 1
                    For itr = 1 To 2
                        ie = ie + 1
                        ' If the 1-3 diagonal is at least 2% longer, the cell is cut along 2-4,
                        ' giving (1,2,4) and (2,3,4). Otherwise it is cut along 1-3, giving
                        ' (1,2,3) and (1,3,4), so within 2% the 1-3 cut is kept. Either way, each
                        ' triangle lists its corners counterclockwise in the grid's (xi, eta)
                        ' directions.
                        If d1 / d2 >= 1.02 Then
                            n1 = corner(itr)
                            n2 = corner(itr + 1)
                            n3 = corner(4)
                        Else
                            n1 = corner(1)
                            n2 = corner(itr + 1)
                            n3 = corner(itr + 2)
                        End If
                        ' Pnl holds each edge's node-number difference plus one, and maxBand keeps
                        ' the largest value.
                        Pnl(1) = Math.Abs(xy0(n1) - xy0(n2)) + 1
                        Pnl(2) = Math.Abs(xy0(n2) - xy0(n3)) + 1
                        Pnl(3) = Math.Abs(xy0(n1) - xy0(n3)) + 1
                        For m = 1 To 3
                            If Pnl(m) > maxBand Then maxBand = Pnl(m)
                        Next
                        ii(ie) = xy0(n1)
                        jj(ie) = xy0(n2)
                        kk(ie) = xy0(n3)
                        ' A node shared by several elements or regions is written each time it
                        ' appears, and the last write wins.
                        xx(xy0(n1)) = x0(n1)
                        yy(xy0(n1)) = y0(n1)
                        xx(xy0(n2)) = x0(n2)
                        yy(xy0(n2)) = y0(n2)
                        xx(xy0(n3)) = x0(n3)
                        yy(xy0(n3)) = y0(n3)
                        ' np tracks the highest node number used, not a count of writes.
                        If ie > ne Then ne = ie
                        If xy0(n1) > np Then np = xy0(n1)
                        If xy0(n2) > np Then np = xy0(n2)
                        If xy0(n3) > np Then np = xy0(n3)
                        ' On overflow the routine returns early, keeping the mesh built so far.
                        If np >= mxnd Then
                            MsgBox("節点数超過エラー （節点数 =<30000 ） ")
                            Exit Sub
                        End If
                        If ie >= mxelm Then
                            MsgBox("要素数超過エラー （要素数 =<40000 ） ")
                            Exit Sub
                        End If
                        mm(ie) = matnoArr(ireg)
                    Next
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Copies every non-new grid row into the arrays under the number in its key column, so rows
    ''' may be in any order. An empty or non-numeric cell makes CInt or CSng throw.
    ''' </summary>
    Private Sub UpdateFromGrids()
        ' --- Nodes ---
        For i As Integer = 0 To dgvNodes.Rows.Count - 1
            If dgvNodes.Rows(i).IsNewRow Then Continue For

            Dim nodeNo As Integer = CInt(dgvNodes.Rows(i).Cells("NodeNo").Value)
            XP(nodeNo) = CSng(dgvNodes.Rows(i).Cells("X").Value)
            YP(nodeNo) = CSng(dgvNodes.Rows(i).Cells("Y").Value)
        Next

        ' --- RegionConn ---
        For i As Integer = 0 To dgvRegionConn.Rows.Count - 1
            If dgvRegionConn.Rows(i).IsNewRow Then Continue For

            Dim regionNo As Integer = CInt(dgvRegionConn.Rows(i).Cells("RegionNo").Value)
            For j As Integer = 1 To 4
                ' Cells 1 to 4 are the Bottom, Right, Top and Left columns.
                jt1(regionNo, j) = CInt(dgvRegionConn.Rows(i).Cells(j).Value)
            Next
        Next

        ' --- Region ---
        For i As Integer = 0 To dgvRegion.Rows.Count - 1
            If dgvRegion.Rows(i).IsNewRow Then Continue For

            Dim regionNo As Integer = CInt(dgvRegion.Rows(i).Cells("RegionNo").Value)
            matnoArr(regionNo) = CInt(dgvRegion.Rows(i).Cells("MaterialNo").Value)
            nrow(regionNo) = CInt(dgvRegion.Rows(i).Cells("NRows").Value)
            ncol(regionNo) = CInt(dgvRegion.Rows(i).Cells("NCols").Value)

            For j As Integer = 1 To 8
                NDN1(regionNo, j) = CInt(dgvRegion.Rows(i).Cells("Ndn" & j).Value)
            Next
        Next

        ' --- Material ---
        For i As Integer = 0 To dgvMaterial.Rows.Count - 1
            If dgvMaterial.Rows(i).IsNewRow Then Continue For

            Dim matNo As Integer = CInt(dgvMaterial.Rows(i).Cells("MaterialNo").Value)
            ee(matNo) = CSng(dgvMaterial.Rows(i).Cells("縦弾性係数").Value)
            pp(matNo) = CSng(dgvMaterial.Rows(i).Cells("ポアソン比").Value)
            hh(matNo) = CSng(dgvMaterial.Rows(i).Cells("厚さ").Value)
        Next
    End Sub

    ''' <summary>
    ''' Resets counts, boundary data, DrawMode and CurrentMode. Coordinates, mesh arrays, zoom, pan
    ''' and Fileflag are left as they are.
    ''' </summary>
    Private Sub ClearAllVariables()
        ' --- 総計カウント用 ---
        np = 0
        ne = 0
        nm = 0
        np2 = 0

        ' --- 境界条件（ifix, tu, tf）などの初期化 ---
        Array.Clear(ifix, 0, ifix.Length)
        Array.Clear(tu, 0, tu.Length)
        Array.Clear(tf, 0, tf.Length)
        Array.Clear(ibound, 0, ibound.Length)
        Array.Clear(iload, 0, iload.Length)
        nbound = 0
        nload = 0
        nfix = 0
        nf = 0

        ' --- その他 ---
        INBP = 0
        INRG1 = 0
        name0 = ""
        DrawMode = ""
        CurrentMode = ""
    End Sub
    ''' <summary>
    ''' Fits the coarse nodes' bounding box into the band from 10% to 90% of the picture box, with
    ''' one scale for both axes and the shorter direction centred, then refreshes XPG/YPG and
    ''' xxg/yyg. Example: a 1000x500 box with x and y both from 0 to 10 gives sx=800/10=80 and
    ''' sy=(50-450)/10=-40. |sy| is smaller, so sx becomes 40 and xoff=(100+900)/2-40*5=300, mapping
    ''' x 0..10 to 300..700.
    ''' </summary>
    Private Sub ScaleSet()
        Dim Swidth As Single, Sheight As Single
        Dim swx As Single, swy As Single
        Dim xmax As Single, ymax As Single, xmin As Single, ymin As Single
        Dim bmax As Single

        Swidth = 0.1 * PictureBox1.Width
        Sheight = 0.1 * PictureBox1.Height
        swx = 0.9 * PictureBox1.Width
        swy = 0.9 * PictureBox1.Height

        'initial value, maximum and minimum coordinates of the region
        xmax = XP(1)
        ymax = YP(1)
        xmin = XP(1)
        ymin = YP(1)

        For i As Integer = 2 To INBP
            If XP(i) > xmax Then xmax = XP(i)
            If YP(i) > ymax Then ymax = YP(i)
            If XP(i) < xmin Then xmin = XP(i)
            If YP(i) < ymin Then ymin = YP(i)
        Next
        ' Set drawing range
        bmax = Math.Abs(xmax - xmin)
        If Math.Abs(ymax - ymin) > bmax Then
            bmax = Math.Abs(ymax - ymin)
        End If
        ' A zero extent in both directions ends the program.
        If bmax = 0 Then
            MessageBox.Show("図形の大きさがゼロです．プログラムを終了します．")
            End  ' Program terminate
        End If

        ' A zero extent in only one direction is widened to avoid dividing by zero. The resulting
        ' huge scale on that axis is then replaced by the other axis's scale below.
        If ymax - ymin = 0 Then ymax = ymin + 0.0001
        If xmax - xmin = 0 Then xmax = xmin + 0.0001

        ' Maps xmin to 10% and xmax to 90% of the width. For y, ymin goes to 90% and ymax to 10%
        ' of the height, so sy comes out negative.
        sx = (swx - Swidth) / (xmax - xmin)
        xoff = (Swidth * xmax - swx * xmin) / (xmax - xmin)
        sy = (Sheight - swy) / (ymax - ymin)
        yoff = (swy * ymax - Sheight * ymin) / (ymax - ymin)

        ' The larger-magnitude scale is cut to the smaller one so the shape keeps its proportions.
        ' That axis is then recentred on the middle of its band, and its sign is kept.
        If Math.Abs(sx) < Math.Abs(sy) Then
            If sy < 0 Then sy = -Math.Abs(sx)
            If sy > 0 Then sy = Math.Abs(sx)
            yoff = (Sheight + swy) / 2 - sy * (ymax + ymin) / 2
        End If
        If Math.Abs(sy) < Math.Abs(sx) Then
            If sx < 0 Then sx = -Math.Abs(sy)
            If sx > 0 Then sx = Math.Abs(sy)
            xoff = (Swidth + swx) / 2 - sx * (xmax + xmin) / 2
        End If

        ' 粗節点の座標を描画用にスケール

        For i As Integer = 1 To INBP
            XPG(i) = XP(i) * sx + xoff
            YPG(i) = YP(i) * sy + yoff
        Next

        ' Mesh nodes are scaled only up to the current np, so ScaleSet must run again after
        ' Meshcreate for xxg/yyg to match.
        For i As Integer = 1 To np
            xxg(i) = xx(i) * sx + xoff
            yyg(i) = yy(i) * sy + yoff
        Next


    End Sub
    ' Collins による帯幅最小化
    Sub Collins_BandwidthReduction()
        ' Renumbers nodes in a reverse Cuthill–McKee style: adjacency comes from element edges, a
        ' breadth-first search starts from a lowest-degree unvisited node and queues neighbours by
        ' increasing degree, and the visit order is then reversed. Elements are renumbered and
        ' sorted by mean node number, and coordinates move to the new numbers. ifix, tu and tf are
        ' not renumbered, so constraints and loads have to be picked after the last meshing.
        Dim i As Integer, j As Integer
        Dim adj(mxnd) As List(Of Integer)        ' 隣接リスト
        Dim degree(mxnd) As Integer       ' 各節点の次数
        Dim visited(mxnd) As Boolean      ' 訪問済みフラグ
        Dim order(mxnd) As Integer        ' 置き換え前番号を新番号に対応づける
        Dim visitOrder As New List(Of Integer)             ' 順序付きノードリスト

        ' 隣接リスト・次数の初期化
        For i = 1 To np
            adj(i) = New List(Of Integer)
        Next

        ' 要素から隣接関係を構築
        For i = 1 To ne
            ' Each triangle contributes its three edges in both directions; AddNB skips
            ' duplicates.
            AddNB(adj, ii(i), jj(i))
            AddNB(adj, ii(i), kk(i))
            AddNB(adj, jj(i), kk(i))
            AddNB(adj, jj(i), ii(i))
            AddNB(adj, kk(i), ii(i))
            AddNB(adj, kk(i), jj(i))
        Next

        ' 各節点の次数を求める
        For i = 1 To np
            degree(i) = adj(i).Count
        Next

        ' 並べ替え処理（BFS + 次数順）

        For i = 1 To np
            ' The outer loop restarts the search in any part of the mesh not reached yet, so
            ' disconnected parts are numbered too. Ties for minimum degree go to the lowest node
            ' number.
            If Not visited(i) Then
                ' 次数が最小の未訪問節点を選択
                Dim minDeg = 99999, root = 1
                For j = 1 To np
                    If visited(j) = False And degree(j) < minDeg Then
                        minDeg = degree(j)
                        root = j
                    End If
                Next

                ' BFS で順番に処理
                Dim queue As New Queue(Of Integer)
                queue.Enqueue(root)
                visited(root) = True

                While queue.Count > 0
                    Dim current = queue.Dequeue()
                    visitOrder.Add(current)

                    ' 隣接節点を次数順にソート
                    Dim neighbors = adj(current).Where(Function(x) visited(x) = False).ToList()


                    ' Nodes are marked visited when queued rather than when dequeued, so none is
                    ' queued twice. List.Sort is not stable, so the order among neighbours of
                    ' equal degree is not fixed.
                    neighbors.Sort(Function(a, b) degree(a).CompareTo(degree(b)))

                    For Each nb In neighbors
                        visited(nb) = True
                        queue.Enqueue(nb)
                    Next
                End While
            End If
        Next

        ' Reverse (CM-R)

        visitOrder.Reverse()

        ' 新しい番号を作成
        For i = 0 To visitOrder.Count - 1
            ' order maps each old number to its new one. Example: a reversed visit order of 7, 3,
            ' 1 gives order(7)=1, order(3)=2 and order(1)=3.
            order(visitOrder(i)) = i + 1
        Next

        ' 要素節点番号を新しい番号に変更

        For i = 1 To ne
            ii(i) = order(ii(i))
            jj(i) = order(jj(i))
            kk(i) = order(kk(i))

        Next

        ' 要素を節点番号の平均の小さい順に並べ替え
        Dim z(mxelm) As Double
        ' The sort key is the mean of each element's new node numbers, so elements end up roughly
        ' in node order.
        For i = 1 To ne
            z(i) = (ii(i) + jj(i) + kk(i)) / 3
        Next

        Dim idx(ne) As Integer
        For i = 1 To ne
            idx(i) = i
        Next
        ' Exchange sort over an index array; it compares every pair, so its work grows with the
        ' square of ne.
        For i = 1 To ne - 1
            For j = i + 1 To ne
                If z(idx(i)) > z(idx(j)) Then
                    Dim temp = idx(i)
                    idx(i) = idx(j)
                    idx(j) = temp
                End If
            Next
        Next

        ' Copies through temporary arrays so that no element is overwritten before it is read.
        Dim ii2(mxelm) As Integer, jj2(mxelm) As Integer, kk2(mxelm) As Integer
        Dim mm2(mxelm) As Integer

        For i = 1 To ne
            Dim k = idx(i)
            ii2(i) = ii(k)
            jj2(i) = jj(k)
            kk2(i) = kk(k)
            mm2(i) = mm(k)
        Next
        For i = 1 To ne
            ii(i) = ii2(i)
            jj(i) = jj2(i)
            kk(i) = kk2(i)
            mm(i) = mm2(i)
        Next

        ' 節点座標も新しい順に更新

        Dim xx2(mxnd) As Single, yy2(mxnd) As Single
        ' Scatters each node to its new number. xxg/yyg are rebuilt with the current sx, sy and
        ' offsets, so ScaleSet must have run after Meshcreate.
        For i = 1 To np
            xx2(order(i)) = xx(i)
            yy2(order(i)) = yy(i)

            xxg(order(i)) = sx * xx2(order(i)) + xoff
            yyg(order(i)) = sy * yy2(order(i)) + yoff

        Next

        ' xx and yy now refer to the new local arrays.
        xx = xx2
        yy = yy2
    End Sub

    ''' <summary>
    ''' Adds b to a's neighbour list only, ignoring numbers outside 1..np and entries already
    ''' present; the caller adds the reverse pair itself.
    ''' </summary>
    Public Sub AddNB(adj() As List(Of Integer), a As Integer, b As Integer)
        If a <= 0 Or b <= 0 Then
            Exit Sub
        End If

        If a > np Or b > np Then Exit Sub
        If Not adj(a).Contains(b) Then
            adj(a).Add(b)
        End If
    End Sub
    ''' <summary>
    ''' Draws each region as a closed polyline through its eight coarse nodes, from 1 to 8 and back
    ''' to 1, with a circle and number at each node. The region number goes at the mean of the eight
    ''' positions. Nodes shared by regions are drawn once per region.
    ''' </summary>
    Private Sub Coarsemesh(g As Graphics)
        ' ▼文字列と図形の設定
        Dim numberFont As New Font("MS UI Gothic", 10)
        Dim brush As New SolidBrush(Color.Black)
        Dim pen As New Pen(Color.Black)
        ' The circle radius is 0.6% of the picture box width, in drawing units, so it scales with
        ' zoom.
        Dim CircleRadius As Single = 0.006 * PictureBox1.Width
        Dim boldPen As New Pen(Color.Black, 1.5)

        ' ▼領域ごとの描画ループ
        For j As Integer = 1 To INRG1
            Dim x00 As Single = 0
            Dim y00 As Single = 0
            Dim xA0 As Single, xB0 As Single, yA0 As Single, yB0 As Single
            Dim nkdP As Integer, nkd As Integer
            Dim xdt1 As Integer, xdt2 As Integer

            For nkd = 1 To 8
                nkdP = nkd + 1
                If nkdP > 8 Then nkdP = 1
                xdt1 = NDN1(j, nkd)
                xdt2 = NDN1(j, nkdP)
                xA0 = XPG(xdt1)
                yA0 = YPG(xdt1)
                xB0 = XPG(xdt2)
                yB0 = YPG(xdt2)

                ' 図形の描画
                g.DrawString(xdt1.ToString(), numberFont, brush, xA0, yA0)
                g.DrawEllipse(pen, xA0 - CircleRadius, yA0 - CircleRadius, CircleRadius * 2, CircleRadius * 2)
                g.DrawLine(boldPen, xA0, yA0, xB0, yB0)

                x00 = x00 + xA0
                y00 = y00 + yA0
            Next

            ' 領域番号の描画
            g.DrawString("(" & j.ToString() & ")", numberFont, brush, x00 / 8, y00 / 8)

        Next
        numberFont.Dispose()
        brush.Dispose()
        pen.Dispose()
        boldPen.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the mesh from the grid contents. It commits edits, reloads the arrays and optionally
    ''' confirms the coarse mesh. It then runs Meshcreate, ScaleSet and Collins_BandwidthReduction
    ''' in that order and shows the mesh.
    ''' </summary>
    Private Sub メッシュ分割ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles メッシュ分割ToolStripMenuItem.Click

        ' EndEdit commits a cell still being edited, so LoadFromGrid reads the typed value.
        dgvBasic.EndEdit()
        dgvNodes.EndEdit()
        dgvRegionConn.EndEdit()
        dgvRegion.EndEdit()
        dgvMaterial.EndEdit()

        変位拘束ToolStripMenuItem.Enabled = True
        荷重ToolStripMenuItem.Enabled = True
        表示ToolStripMenuItem.Enabled = True

        ' On failure LoadFromGrid has already shown its own message, so two boxes appear.
        If LoadFromGrid() = False Then
            ' Gridからのデータ読込に失敗した場合は終了
            MsgBox("DGVデータの読み取りに失敗しました。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Without an opened file, the coarse mesh is drawn first for confirmation. The modal
        ' message box processes the pending repaint, so the drawing is visible while the question
        ' is shown.
        If Fileflag = False Then
            ScaleSet()
            DrawMode = "CoarseMesh"
            PictureBox1.Invalidate() ' ← PictureBox1_Paint() が呼ばれる
            ' 領域の図形正しいか
            Dim result = MessageBox.Show("領域図形正しいですか？", "領域の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.No Then
                MessageBox.Show("データを確認して下さい。", "確認")
                Exit Sub
            End If
        End If

        ' ScaleSet after Meshcreate fills xxg/yyg for the new nodes and resets sx and sy, which
        ' the renumbering then uses.
        Meshcreate()
        ' --- スケーリング補正 ---
        ScaleSet()

        ' --- 帯幅最小化 ---
        Collins_BandwidthReduction()

        ' --- 描画 ---
        DrawMode = "MeshDraw"
        PictureBox1.Invalidate()

    End Sub
    ''' <summary>
    ''' Reads the grids by row position: row i-1 holds node, region or material i. Values convert
    ''' implicitly, and an empty cell or too few rows throws, so the function shows the error and
    ''' returns False. Unlike Dataread, it does not check numbering or the material limit.
    ''' </summary>
    Private Function LoadFromGrid() As Boolean
        Try
            ' 必要なカウントを読み込む
            INRG1 = dgvBasic.Rows(0).Cells("ColRegion").Value
            INBP = dgvBasic.Rows(0).Cells("ColNodes").Value
            nm = dgvBasic.Rows(0).Cells("ColMaterial").Value

            ' --- 粗節点 ---
            For i As Integer = 1 To INBP
                XP(i) = dgvNodes.Rows(i - 1).Cells("X").Value
                YP(i) = dgvNodes.Rows(i - 1).Cells("Y").Value
            Next

            ' --- 領域接続 ---
            For i As Integer = 1 To INRG1
                jt1(i, 1) = dgvRegionConn.Rows(i - 1).Cells("Bottom").Value
                jt1(i, 2) = dgvRegionConn.Rows(i - 1).Cells("Right").Value
                jt1(i, 3) = dgvRegionConn.Rows(i - 1).Cells("Top").Value
                jt1(i, 4) = dgvRegionConn.Rows(i - 1).Cells("Left").Value
            Next

            ' --- 領域分割 ---
            For i As Integer = 1 To INRG1
                matnoArr(i) = dgvRegion.Rows(i - 1).Cells("MaterialNo").Value
                nrow(i) = dgvRegion.Rows(i - 1).Cells("NRows").Value
                ncol(i) = dgvRegion.Rows(i - 1).Cells("NCols").Value
                For j As Integer = 1 To 8
                    NDN1(i, j) = dgvRegion.Rows(i - 1).Cells("Ndn" & j).Value
                Next
            Next

            ' --- 材料特性 ---
            For i As Integer = 1 To nm
                ee(i) = dgvMaterial.Rows(i - 1).Cells("縦弾性係数").Value
                pp(i) = dgvMaterial.Rows(i - 1).Cells("ポアソン比").Value
                hh(i) = dgvMaterial.Rows(i - 1).Cells("厚さ").Value
            Next

            Return True
        Catch ex As Exception
            MessageBox.Show("DGV読み込み中にエラー: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the surface, fills each triangle with the colour of its material and outlines it. It
    ''' then draws constraint triangles and load arrows for every node and shows the node and
    ''' element counts in the status bar.
    ''' </summary>
    Private Sub MeshDraw(g As Graphics)
        ' Clear ignores the transform and paints the whole surface.
        g.Clear(Color.White)
        Dim col(11) As Brush
        col(1) = Brushes.LightBlue
        col(2) = Brushes.LightGreen
        col(3) = Brushes.LightCoral
        col(4) = Brushes.Khaki
        col(5) = Brushes.MediumPurple
        col(6) = Brushes.Orange
        col(7) = Brushes.Cyan
        col(8) = Brushes.Pink
        col(9) = Brushes.YellowGreen
        col(10) = Brushes.Tan

        ' ▼ 要素描画
        For ie As Integer = 1 To ne
            Dim I3 As Integer = ii(ie)
            Dim J3 As Integer = jj(ie)
            Dim K3 As Integer = kk(ie)

            Dim ax As Single = xxg(I3)
            Dim ay As Single = yyg(I3)
            Dim bx As Single = xxg(J3)
            Dim by As Single = yyg(J3)
            Dim cx As Single = xxg(K3)
            Dim cy As Single = yyg(K3)

            ' 三角形を構成する3点（PointF配列）
            Dim triangle As PointF() = New PointF() {
        New PointF(ax, ay),
        New PointF(bx, by),
        New PointF(cx, cy)
        }

            Dim nmn As Integer = mm(ie)

            ' Materials outside 1..10 are outlined but not filled.
            If nmn >= 1 AndAlso nmn <= 10 Then
                g.FillPolygon(col(nmn), triangle)
            End If

            g.DrawPolygon(Pens.Black, triangle) ' 輪郭
        Next
        ' Symbol sizes are fractions of the box width in drawing units. Paint's scale transform
        ' still applies, so they grow with zoom.
        Dim L0 As Single = 0.012 * PictureBox1.Width
        ' ▼ 境界条件描画（画面上一定サイズ）
        For i As Integer = 1 To np

            Dim x As Single = xxg(i)
            Dim y As Single = yyg(i)
            Dim nx As Integer = ifix(2 * i - 1)       ' x方向拘束
            Dim ny As Integer = ifix(2 * i)           ' y方向拘束

            ' An x-fixed node gets a triangle with its apex on the node, opening to the left, with
            ' a half-angle of pi/9 (20 degrees).
            If nx = 1 Then


                ' 小さい拘束三角形の頂点座標
                Dim p1x As Single = x - L0 * Math.Cos(Math.PI / 9.0)
                Dim p1y As Single = y + L0 * Math.Sin(Math.PI / 9.0)
                Dim p2x As Single = x - L0 * Math.Cos(Math.PI / 9.0)
                Dim p2y As Single = y - L0 * Math.Sin(Math.PI / 9.0)

                ' 三角形描画
                g.DrawLine(Pens.Red, x, y, p1x, p1y)
                g.DrawLine(Pens.Red, p1x, p1y, p2x, p2y)
                g.DrawLine(Pens.Red, p2x, p2y, x, y)
            End If

            ' A y-fixed node gets the same triangle opening downward on screen, since drawing y
            ' grows downward.
            If ny = 1 Then
                ' y方向拘束
                Dim p1x As Single = x + L0 * Math.Sin(Math.PI / 9.0)
                Dim p1y As Single = y + L0 * Math.Cos(Math.PI / 9.0)
                Dim p2x As Single = x - L0 * Math.Sin(Math.PI / 9.0)
                Dim p2y As Single = y + L0 * Math.Cos(Math.PI / 9.0)

                g.DrawLine(Pens.Red, x, y, p1x, p1y)
                g.DrawLine(Pens.Red, p1x, p1y, p2x, p2y)
                g.DrawLine(Pens.Red, p2x, p2y, x, y)
            End If

        Next

        ' ▼ 荷重ベクトル描画（最大長を基準に拡大倍率設定）
        Dim maxLoad As Single = 0
        Dim L00 As Single = 0.04 * PictureBox1.Width
        ' The largest load magnitude sets the scale: it is drawn 4% of the box width long and the
        ' others in proportion. Example: a width of 1000 and loads of size 10 and 5 give arrows 40
        ' and 20 long.
        For i As Integer = 1 To np
            Dim fx As Single = tf(2 * i - 1)
            Dim fy As Single = tf(2 * i)
            Dim L As Single = Math.Sqrt(fx * fx + fy * fy)
            If L > maxLoad Then maxLoad = L
        Next

        If maxLoad <> 0 Then
            For i As Integer = 1 To np
                Dim x As Single = xxg(i)
                Dim y As Single = yyg(i)

                Dim fx As Single = tf(2 * i - 1)
                Dim fy As Single = tf(2 * i)
                Dim L As Single = Math.Sqrt(fx * fx + fy * fy)
                If L = 0 Then Continue For

                L0 = L00 * L / maxLoad

                Dim ex As Single = x + L0 * fx / L
                ' y is subtracted because drawing y points down while model y points up.
                Dim ey As Single = y - L0 * fy / L


                ' theta is the arrow's direction on screen. The two head strokes go back from the
                ' tip at plus and minus 15 degrees, each 35% of the arrow's length.
                Dim theta As Single = -Math.Atan2(fy, fx)

                Dim Ha1X As Single = ex - 0.35 * L0 * Math.Cos(theta + 15.0 / 180.0 * Math.PI)
                Dim Ha1Y As Single = ey - 0.35 * L0 * Math.Sin(theta + 15.0 / 180.0 * Math.PI)
                Dim Ha2X As Single = ex - 0.35 * L0 * Math.Cos(theta - 15.0 / 180.0 * Math.PI)
                Dim Ha2Y As Single = ey - 0.35 * L0 * Math.Sin(theta - 15.0 / 180.0 * Math.PI)


                ' 軸線描画
                g.DrawLine(Pens.Blue, x, y, ex, ey)

                ' 矢印頭部描画
                g.DrawLine(Pens.Blue, ex, ey, Ha1X, Ha1Y)
                g.DrawLine(Pens.Blue, ex, ey, Ha2X, Ha2Y)


            Next
        End If
        ' The 140 spaces push the counts toward the right of the status strip.
        ToolStripStatusLabel1.Text = New String(" "c, 140) & "節点数=" & np.ToString() & " , 要素数=" & ne.ToString()
    End Sub
    ''' <summary>
    ''' Draws the element and node counts as two lines near the top-right corner, 10 pixels in, over
    ''' a white box sized from the measured text.
    ''' </summary>
    Private Sub ShowMeshInfoOnPictureBox(g As Graphics)
        Dim infoFont As New Font("MS UI Gothic", 10)
        Dim infoBrush As New SolidBrush(Color.Black)

        Dim eleText As String = "要素数 = " & ne.ToString()
        Dim nodeText As String = "節点数 = " & np.ToString()

        Dim eleSize As SizeF = g.MeasureString(eleText, infoFont)
        Dim nodeSize As SizeF = g.MeasureString(nodeText, infoFont)

        Dim x0 As Single = PictureBox1.Width - Math.Max(eleSize.Width, nodeSize.Width) - 10
        Dim y0 As Single = 10

        ' 背景を白で塗りつぶす
        Dim margin As Single = 4
        g.FillRectangle(Brushes.White, x0, y0, eleSize.Width + margin, eleSize.Height + nodeSize.Height + 6)

        ' テキストを2行で表示
        g.DrawString(eleText, infoFont, infoBrush, x0, y0)
        g.DrawString(nodeText, infoFont, infoBrush, x0, y0 + eleSize.Height + 2)
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Writes each mesh node's number at its position. The font shrinks as zoom grows (5 pt below
    ''' 4x, 4 pt below 7x, otherwise 3 pt) because the scale transform enlarges text as well.
    ''' </summary>
    Private Sub NodeNumberDraw(g As Graphics)
        Dim LocX, LocY As Single
        Dim i As Integer

        Dim eFont As New Font("Century", 5)
        Dim fFont As New Font("Century", 4)
        Dim zFont As New Font("Century", 3)

        For i = 1 To np
            ' スケーリング済みの座標
            LocX = xxg(i)
            LocY = yyg(i)
            If zoomFactor < 4 Then
                ' Str puts a leading space before a positive number.
                g.DrawString(Str(i), eFont, Brushes.Blue, LocX, LocY)
            ElseIf zoomFactor < 7 Then
                g.DrawString(Str(i), fFont, Brushes.Blue, LocX, LocY)
            Else
                g.DrawString(Str(i), zFont, Brushes.Blue, LocX, LocY)
            End If
        Next
        eFont.Dispose()
        fFont.Dispose()
        zFont.Dispose()
    End Sub
    ''' <summary>
    ''' Writes each element's number near its centroid; the font thresholds here are 3x and 7x zoom.
    ''' </summary>
    Private Sub ElementNumberDraw(g As Graphics)
        Dim LocX, LocY As Single
        Dim i As Integer

        Dim eFont As New Font("Century", 6)
        Dim fFont As New Font("Century", 4)
        Dim zFont As New Font("Century", 2)

        For i = 1 To ne
            Dim n1 As Integer = ii(i)
            Dim n2 As Integer = jj(i)
            Dim n3 As Integer = kk(i)

            Dim x1 As Single = xxg(n1)
            Dim y1 As Single = yyg(n1)
            Dim x2 As Single = xxg(n2)
            Dim y2 As Single = yyg(n2)
            Dim x3 As Single = xxg(n3)
            Dim y3 As Single = yyg(n3)

            ' 重心（三角形要素の場合）
            LocX = (x1 + x2 + x3) / 3.0
            LocY = (y1 + y2 + y3) / 3.0

            ' 数字を中央にする場合（文字の幅を考慮）
            Dim s As String = i.ToString()
            ' The shift uses one eighth of the text size measured with the form's Font, not the
            ' font actually drawn.
            Dim sz As SizeF = g.MeasureString(s, Font)
            LocX -= sz.Width / 8
            LocY -= sz.Height / 8
            If zoomFactor < 3 Then
                g.DrawString(Str(i), eFont, Brushes.Red, LocX, LocY)
            ElseIf zoomFactor < 7 Then
                g.DrawString(Str(i), fFont, Brushes.Red, LocX, LocY)
            Else
                g.DrawString(Str(i), zFont, Brushes.Red, LocX, LocY)
            End If
        Next
        eFont.Dispose()
        fFont.Dispose()
        zFont.Dispose()
    End Sub

    ''' <summary>
    ''' Same sequence as メッシュ分割, but it ends in the mode that also draws node and element numbers.
    ''' </summary>
    Private Sub メッシュ分割節点番号表示ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles メッシュ分割節点番号表示ToolStripMenuItem.Click
        dgvBasic.EndEdit()
        dgvNodes.EndEdit()
        dgvRegionConn.EndEdit()
        dgvRegion.EndEdit()
        dgvMaterial.EndEdit()

        変位拘束ToolStripMenuItem.Enabled = True
        荷重ToolStripMenuItem.Enabled = True
        表示ToolStripMenuItem.Enabled = True

        If LoadFromGrid() = False Then
            ' Gridからのデータ読込に失敗した場合は終了
            MsgBox("DGVデータの読み取りに失敗しました。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If Fileflag = False Then
            ScaleSet()
            DrawMode = "CoarseMesh"
            PictureBox1.Invalidate() ' ← PictureBox1_Paint() が呼ばれる
            ' 領域の図形正しいか
            Dim result = MessageBox.Show("領域図形正しいですか？", "領域の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.No Then
                MessageBox.Show("データを確認して下さい。", "確認")
                Exit Sub
            End If
        End If
        'メッシュ分割
        Meshcreate()

        ' --- スケーリング補正 ---
        ScaleSet()

        '帯幅最小化
        Collins_BandwidthReduction()


        ' --- 描画 ---
        DrawMode = "MeshandNodeDraw"
        PictureBox1.Invalidate()

    End Sub
    ''' <summary>
    ''' Clears both constraint flags and values for every node and empties the ibound list; loads
    ''' are untouched.
    ''' </summary>
    Private Sub 変位拘束全解除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 変位拘束全解除ToolStripMenuItem.Click
        Dim i As Integer

        ' -- 拘束点を解除する処理 --
        For i = 1 To np
            ifix(2 * i - 1) = 0
            ifix(2 * i) = 0
            tu(2 * i - 1) = 0
            tu(2 * i) = 0
            ibound(i) = 0
        Next i

        ' nfix、nboundもリセット
        nfix = 0
        nbound = 0
        ' -- 再描画 --
        PictureBox1.Invalidate()
    End Sub
    ''' <summary>
    ''' Clears both load components for every node and zeroes iload. The UBound test keeps i within
    ''' iload when 2*np is larger.
    ''' </summary>
    Private Sub 荷重全解除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 荷重全解除ToolStripMenuItem.Click
        Dim i As Integer

        ' -- 荷重を解除する処理 --
        For i = 1 To 2 * np
            tf(i) = 0
            If i <= UBound(iload) Then iload(i) = 0
        Next i
        ' nf、nloadもリセット
        nf = 0
        nload = 0
        ' -- 再描画 --
        PictureBox1.Invalidate()
    End Sub


    ''' <summary>
    ''' Toggles between the numbered view and the plain mesh. Unchecking returns to MeshDraw even if
    ''' another mode was active, and the two check marks are set independently of each other.
    ''' </summary>
    Private Sub 節点番号要素番号ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 節点番号要素番号ToolStripMenuItem.Click
        ' メニューの表示状態をトグル（チェックをつけたり外したり）
        節点番号要素番号ToolStripMenuItem.Checked = Not 節点番号要素番号ToolStripMenuItem.Checked

        ' DrawMode を切り替えて描画を制御
        If 節点番号要素番号ToolStripMenuItem.Checked Then
            DrawMode = "NodeandElementDraw"
        Else
            DrawMode = "MeshDraw"
        End If

        ' 更新（Paintイベントがこの変更を反映）
        PictureBox1.Invalidate()
    End Sub

    Private Sub DrawNodeElement(g As Graphics)
        NodeNumberDraw(g)                 ' 節点番号の描画を追加
        ElementNumberDraw(g)              ' 要素番号の描画を追加
    End Sub

    Private Sub 境界条件ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 境界条件ToolStripMenuItem.Click
        ' 状態を反転させる
        境界条件ToolStripMenuItem.Checked = Not 境界条件ToolStripMenuItem.Checked

        ' DrawMode を切り替えて描画を制御
        If 境界条件ToolStripMenuItem.Checked Then
            DrawMode = "BoundaryConditionDraw"
        Else
            DrawMode = "MeshDraw"
        End If

        ' 更新（Paintイベントがこの変更を反映）
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws constraint symbols and load arrows only for the nodes listed in ibound and iload. It
    ''' uses the same 20-degree triangles and the same 4%-of-width longest arrow as MeshDraw.
    ''' </summary>
    Private Sub BoundaryConditionDraw(g As Graphics)
        ' ▼ 境界データの描画 
        Dim a As Single, b As Single, cx As Single, cy As Single, dx As Single, dy As Single, ex As Single, ey As Single
        Dim j1 As Integer, nx As Integer, ny As Integer
        Dim fx As Single, fy As Single, fz As Single, f As Single
        Dim theta As Single

        Dim L0 As Single = 0.04 * PictureBox1.Width
        Dim L00 As Single = 0.012 * PictureBox1.Width

        '境界条件の描画
        For j1 = 1 To nbound
            a = xxg(ibound(j1))
            b = yyg(ibound(j1))
            nx = ifix(2 * ibound(j1) - 1)
            ny = ifix(2 * ibound(j1))
            If nx = 1 Then
                'x方向が固定されていれば描画

                cx = a - L00 * Math.Cos(20.0 / 180.0 * Math.PI)
                cy = b + L00 * Math.Sin(20.0 / 180.0 * Math.PI)
                dx = a - L00 * Math.Cos(20.0 / 180.0 * Math.PI)
                dy = b - L00 * Math.Sin(20.0 / 180.0 * Math.PI)

                g.DrawLine(Pens.Red, a, b, cx, cy)
                g.DrawLine(Pens.Red, cx, cy, dx, dy)
                g.DrawLine(Pens.Red, dx, dy, a, b)

            End If


            If ny = 1 Then
                'y方向が固定されていれば描画

                cx = a + L00 * Math.Sin(20.0 / 180.0 * Math.PI)
                cy = b + L00 * Math.Cos(20.0 / 180.0 * Math.PI)
                dx = a - L00 * Math.Sin(20.0 / 180.0 * Math.PI)
                dy = b + L00 * Math.Cos(20.0 / 180.0 * Math.PI)

                g.DrawLine(Pens.Red, a, b, cx, cy)
                g.DrawLine(Pens.Red, cx, cy, dx, dy)
                g.DrawLine(Pens.Red, dx, dy, a, b)
            End If
        Next j1

        '実荷重データの描画

        'まず矢印の長さの倍率を決定
        '倍率は，すべての荷重のうち絶対値が最大である荷重が長さL0の矢印で表されるように決定する．
        fz = 0
        ' Only the first nload entries of iload are scanned and drawn.
        For j1 = 1 To nload
            fx = tf(2 * iload(j1) - 1)
            fy = tf(2 * iload(j1))
            f = Math.Sqrt(fx * fx + fy * fy)
            If f > fz Then fz = f
        Next j1
        If fz <> 0.0 Then
            For j1 = 1 To nload
                a = xxg(iload(j1))
                b = yyg(iload(j1))
                fx = tf(2 * iload(j1) - 1)
                fy = tf(2 * iload(j1))
                f = Math.Sqrt(fx * fx + fy * fy)
                If f <> 0 Then
                    ' Each arrow's length is L0 times its share of the largest load.
                    L00 = L0 * f / fz
                    cx = a + L00 * fx / f
                    cy = b - L00 * fy / f
                    theta = -Math.Atan2(fy, fx)
                    dx = cx - 0.35 * L00 * Math.Cos(theta + 15.0 / 180.0 * Math.PI)
                    dy = cy - 0.35 * L00 * Math.Sin(theta + 15.0 / 180.0 * Math.PI)
                    ex = cx - 0.35 * L00 * Math.Cos(theta - 15.0 / 180.0 * Math.PI)
                    ey = cy - 0.35 * L00 * Math.Sin(theta - 15.0 / 180.0 * Math.PI)
                    g.DrawLine(Pens.Blue, a, b, cx, cy)
                    g.DrawLine(Pens.Blue, cx, cy, dx, dy)
                    g.DrawLine(Pens.Blue, cx, cy, ex, ey)
                End If
            Next j1
        End If
    End Sub


    ''' <summary>
    ''' Writes the grid contents back out in the layout Dataread reads: a title line, the region,
    ''' node and material counts, then every non-new row of the node, connection, division and
    ''' material grids with cells joined by commas. The counts come from the grids' row counts, not
    ''' from dgvBasic.
    ''' </summary>
    Private Sub 出力ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 出力ToolStripMenuItem.Click
        Dim sfd As New SaveFileDialog()

        ' フィルター設定（.csv選択）
        sfd.Filter = "CSVファイル (*.csv)|*.csv"

        ' ダイアログを表示して保存するかチェック
        If sfd.ShowDialog() = DialogResult.OK Then
            Dim filePath As String = sfd.FileName

            Try
                Using writer As New StreamWriter(filePath, False, System.Text.Encoding.UTF8)

                    ' --- 解析名（1行目） ---
                    writer.WriteLine("Two Dimensional Elastic Problem")

                    ' --- カウント（2行目） ---
                    Dim nRegions = dgvRegion.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow)
                    Dim nNodes = dgvNodes.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow)
                    Dim nMaterials = dgvMaterial.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow)
                    writer.WriteLine($"{nRegions}, {nNodes}, {nMaterials}")

                    ' --- Nodes テーブル ---
                    For Each row As DataGridViewRow In dgvNodes.Rows
                        If row.IsNewRow Then Continue For
                        ' An empty cell becomes an empty field.
                        Dim cells = row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) If(c.Value?.ToString(), ""))
                        writer.WriteLine(String.Join(",  ", cells))
                    Next

                    ' --- Region connection data テーブル ---
                    For Each row As DataGridViewRow In dgvRegionConn.Rows
                        If row.IsNewRow Then Continue For
                        Dim cells = row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) If(c.Value?.ToString(), ""))
                        writer.WriteLine(String.Join(",  ", cells))
                    Next

                    ' --- Region division data テーブル ---
                    For Each row As DataGridViewRow In dgvRegion.Rows
                        If row.IsNewRow Then Continue For
                        Dim cells = row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) If(c.Value?.ToString(), ""))
                        writer.WriteLine(String.Join(",  ", cells))
                    Next

                    ' --- Material テーブル ---
                    For Each row As DataGridViewRow In dgvMaterial.Rows
                        If row.IsNewRow Then Continue For
                        Dim cells = row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) If(c.Value?.ToString(), ""))
                        writer.WriteLine(String.Join(",  ", cells))
                    Next

                End Using

                MessageBox.Show("すべてのデータをまとめて CSV に出力しました。", "完了", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show("ファイル出力時にエラーが発生しました:" & vbCrLf & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub Ver表示ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Ver表示ToolStripMenuItem.Click
        MessageBox.Show("3角形メッシュ生成プログラム" & vbCrLf & "     Ver.4 (2026.01)" & vbCrLf &
                        "Copyright (C) by T. Dordelor")
    End Sub

    ''' <summary>
    ''' Copies grid values into the arrays by row and column position, so row i becomes entity i+1.
    ''' A cell is copied unless it holds DBNull, with implicit conversion to the array's type.
    ''' </summary>
    Sub UpdateVariablesFromGrid()
        ' dgvNodes の内容を変数 XP(), YP() に反映
        For i = 0 To dgvNodes.Rows.Count - 1
            ' NodeNo は Cells(0) にあり，X・Y座標は1・2列目にあると仮定
            If Not IsDBNull(dgvNodes.Rows(i).Cells(1).Value) Then
                XP(i + 1) = dgvNodes.Rows(i).Cells(1).Value
            End If
            If Not IsDBNull(dgvNodes.Rows(i).Cells(2).Value) Then
                YP(i + 1) = dgvNodes.Rows(i).Cells(2).Value
            End If
        Next

        ' dgvRegionConn の内容を jt1 に反映
        For i = 0 To dgvRegionConn.Rows.Count - 1
            For j = 1 To 4
                If Not IsDBNull(dgvRegionConn.Rows(i).Cells(j).Value) Then
                    jt1(i + 1, j) = dgvRegionConn.Rows(i).Cells(j).Value
                End If
            Next
        Next

        ' dgvRegion の内容を NDN1 に反映
        For i = 0 To dgvRegion.Rows.Count - 1
            For j = 1 To 8
                ' Cells(3+j) is column Ndn j, which follows the region, material, row-count and
                ' column-count columns.
                If Not IsDBNull(dgvRegion.Rows(i).Cells(3 + j).Value) Then
                    NDN1(i + 1, j) = dgvRegion.Rows(i).Cells(3 + j).Value
                End If
            Next
        Next
        '以上の値をMeshcreate サブルーチンは参照する．

        ' dgvMaterial の内容を変数に反映
        For i = 0 To dgvMaterial.Rows.Count - 1
            If Not IsDBNull(dgvMaterial.Rows(i).Cells(1).Value) Then
                ee(i + 1) = dgvMaterial.Rows(i).Cells(1).Value
            End If
            If Not IsDBNull(dgvMaterial.Rows(i).Cells(2).Value) Then
                pp(i + 1) = dgvMaterial.Rows(i).Cells(2).Value
            End If
            If Not IsDBNull(dgvMaterial.Rows(i).Cells(3).Value) Then
                hh(i + 1) = dgvMaterial.Rows(i).Cells(3).Value
            End If
        Next
    End Sub

    ' 隣接する領域を順にたどって行・列数を伝播させる
    Private Sub dgvRegion_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRegion.CellValueChanged
        ' isUpdating is set while PropagateDivisionConsistency writes cells, so those writes
        ' return here at once.
        If isUpdating Then Return
        ' A negative row index is not a data row.
        If e.RowIndex < 0 Then Return

        Dim colName As String = dgvRegion.Columns(e.ColumnIndex).Name
        ' Only row-count or column-count edits start a propagation.
        If colName <> "NRows" AndAlso colName <> "NCols" Then Return

        ' 編集された領域番号を取得
        Dim regionNo As Integer = CInt(dgvRegion.Rows(e.RowIndex).Cells("RegionNo").Value)

        ' 他の領域へ行列数の一貫性を伝播
        PropagateDivisionConsistency(regionNo)
    End Sub

    ''' <summary>
    ''' Breadth-first walk over regions through jt1, starting at the edited one. For each side with
    ''' a neighbour, the neighbour's matching count is set to the number of points along the shared
    ''' side. Each region is expanded once, so the walk ends, though a neighbour already expanded
    ''' can still be written again. jt1 holds the connectivity from the last file read or grid load,
    ''' not unsaved edits to dgvRegionConn.
    ''' </summary>
    Private Sub PropagateDivisionConsistency(startRegion As Integer)
        Dim visited As New HashSet(Of Integer)()
        Dim queue As New Queue(Of Integer)()
        queue.Enqueue(startRegion)

        isUpdating = True

        Try
            While queue.Count > 0
                Dim currentRegion As Integer = queue.Dequeue()
                If visited.Contains(currentRegion) Then Continue While
                visited.Add(currentRegion)

                ' 現在の領域の行列数を DGV から取得
                Dim row As Integer = FindRegionRow(currentRegion)
                If row < 0 Then Continue While

                ' These locals shadow the class fields nrow and ncol; only the grid is read and
                ' written here.
                Dim nrow As Integer = CInt(dgvRegion.Rows(row).Cells("NRows").Value)
                Dim ncol As Integer = CInt(dgvRegion.Rows(row).Cells("NCols").Value)

                ' 各辺を順に調査
                For side As Integer = 1 To 4
                    Dim neighborRegion As Integer = jt1(currentRegion, side)
                    If neighborRegion <= 0 Then Continue For

                    Dim neighborRow As Integer = FindRegionRow(neighborRegion)
                    If neighborRow < 0 Then Continue For

                    ' 接続辺での逆方向を設定
                    Dim reverseSide As Integer = 0
                    For j As Integer = 1 To 4
                        If jt1(neighborRegion, j) = currentRegion Then
                            reverseSide = j
                            Exit For
                        End If
                    Next

                    If reverseSide = 0 Then Continue For

                    ' Sides 2 and 4 run along rows, so their point count is the row count; sides 1
                    ' and 3 use the column count. Example: with region 1's bottom (side 1) against
                    ' region 2's right (side 2), region 2 gets NRows equal to region 1's NCols.
                    Dim sideIsVertical As Boolean = side = 2 Or side = 4
                    Dim reverseIsVertical As Boolean = reverseSide = 2 Or reverseSide = 4
                    Dim count As Integer = If(sideIsVertical, nrow, ncol)

                    ' 同じ方向なら行数または列数をコピー
                    If sideIsVertical = reverseIsVertical Then
                        If reverseIsVertical Then
                            dgvRegion.Rows(neighborRow).Cells("NRows").Value = count
                        Else
                            dgvRegion.Rows(neighborRow).Cells("NCols").Value = count
                        End If
                    Else
                        ' 垂直な関係（たとえば side=1 と reverseSide=2）の場合
                        If reverseIsVertical Then
                            dgvRegion.Rows(neighborRow).Cells("NRows").Value = count
                        Else
                            dgvRegion.Rows(neighborRow).Cells("NCols").Value = count
                        End If
                    End If

                    ' 次の領域も調査
                    queue.Enqueue(neighborRegion)
                Next
            End While
        Finally
            ' Finally clears the guard even if a cell write throws.
            isUpdating = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the grid row whose RegionNo equals regionNo, or -1 if none does; the first match
    ''' wins.
    ''' </summary>
    Private Function FindRegionRow(regionNo As Integer) As Integer
        For i As Integer = 0 To dgvRegion.Rows.Count - 1
            If dgvRegion.Rows(i).IsNewRow Then Continue For
            If CInt(dgvRegion.Rows(i).Cells("RegionNo").Value) = regionNo Then Return i
        Next
        Return -1 ' not found
    End Function
    ''' <summary>
    ''' Writes the FEM input file. The header holds np, nm, ne, nbound and nload, followed by that many
    ''' node, material, element, constraint and load lines, then a closing text line.
    ''' </summary>
    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "データファイル (*.dat)|*.dat"
        sfd.Title = "保存するファイルを指定してください"

        If sfd.ShowDialog() = DialogResult.OK Then
            Dim filePath As String = sfd.FileName
            ' Opening file number 2 for Output replaces any existing file.
            FileOpen(2, filePath, OpenMode.Output)

            Print(2, Format(np, " #### "))
            Print(2, ",  " & nm & ",  ")
            Print(2, Format(ne, ", #### ") & " , ")
            Print(2, nbound & ",  ")
            Print(2, nload & vbCrLf)

            ' 節点情報の出力
            For i = 1 To np
                ' Nodes 1..np are written in their renumbered order, with coordinates in model
                ' units from xx/yy.
                Print(2, Format(i, "  ####  ") & ",  ")
                Print(2, Format(xx(i), "#.####e+00 ") & ",  ")
                Print(2, Format(yy(i), " #.####e+00") & vbCrLf)
            Next i

            ' 材料情報の出力
            For i = 1 To nm
                Print(2, i & ",  ")
                Print(2, ee(i) & ",  ")
                Print(2, pp(i) & ",  ")
                Print(2, hh(i) & vbCrLf)
            Next i

            ' 要素情報の出力（節点番号と材料番号）
            For i = 1 To ne
                ' Each element line ends with its material number from mm.
                Print(2, Format(i, " ####  ") & " , ")
                Print(2, Format(ii(i), ",  ####  ") & " , ")
                Print(2, Format(jj(i), ",  ####  ") & " , ")
                Print(2, Format(kk(i), ",  #### "))
                Print(2, " , " & mm(i) & vbCrLf)
            Next i

            ' Each constraint line holds the node, the x flag (0 or 1), the x value from tu, the y
            ' flag and the y value from tu.
            For i = 1 To nbound
                Print(2, ibound(i) & ",  ")
                Print(2, ifix(2 * ibound(i) - 1) & " , ")
                Print(2, Format(tu(2 * ibound(i) - 1), "General Number") & ",  ")
                Print(2, ifix(2 * ibound(i)) & ",  ")
                Print(2, Format(tu(2 * ibound(i)), "General Number") & vbCrLf)
            Next i

            ' Only nodes in iload are written, each with both load components from tf.
            For i = 1 To nload
                Print(2, iload(i) & ",  ")
                Print(2, tf(2 * iload(i) - 1) & ",  ")
                Print(2, tf(2 * iload(i)) & vbCrLf)
            Next i

            Print(2, "2D FEM analysis by plane2ds" & vbCrLf)

            FileClose(2)

        End If
    End Sub
End Class
