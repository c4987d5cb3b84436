Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>One short test a job of the menu, the mouse and the grids, through Form1 as the program joins it.</summary>
Public Class JobTests
    ''' <summary>
    ''' Each colour family is a loose band, not one exact colour: IsRed takes any pixel with red
    ''' above 200 and green and blue both below 90, so (230,40,40) counts and (230,100,40) does not.
    ''' </summary>
    Shared ReadOnly IsRed As Func(Of Color, Boolean) = Function(c) c.R > 200 AndAlso c.G < 90 AndAlso c.B < 90
    Shared ReadOnly IsBlue As Func(Of Color, Boolean) = Function(c) c.B > 200 AndAlso c.R < 90 AndAlso c.G < 90
    ''' <summary>
    ''' IsBlack needs all three channels below 60; the Open test uses it to tell an empty picture
    ''' box from one with outlines drawn.
    ''' </summary>
    Shared ReadOnly IsBlack As Func(Of Color, Boolean) = Function(c) c.R < 60 AndAlso c.G < 60 AndAlso c.B < 60

    ''' <summary>
    ''' Flattens a grid to text, cells joined by commas and rows by semicolons, leaving out the
    ''' new-row placeholder; after Open, dgvBasic gives "2,13,2".
    ''' </summary>
    Shared Function Rows(g As DataGridView) As String
        Return String.Join(";", g.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
            Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))))
    End Function

    ''' <summary>
    ''' Joins all five grids in tab order with " | ", so two forms compare equal only when every
    ''' cell of every grid matches.
    ''' </summary>
    Shared Function AllGrids(f As grid3v4.Form1) As String
        Return String.Join(" | ", Grids(f).Select(AddressOf Rows))
    End Function

    <Fact>
    Sub Start_MyApplicationOpensTheWindow()
        ' Run blocks until the main form closes, so the check runs from Application.Idle: on the
        ' first idle with Form1 open it records the title, icon, menu, tab texts, grid column
        ' counts and picture box visibility, then closes the form, which ends Run.
        Dim seen As String = Nothing
        Dim idle As EventHandler =
            Sub()
                Dim f = grid3v4.My.MyProject.Application.OpenForms.OfType(Of grid3v4.Form1)().FirstOrDefault()
                ' The seen guard keeps the first snapshot, so idle events raised after Close
                ' cannot overwrite it.
                If f Is Nothing OrElse seen IsNot Nothing Then Return
                seen = String.Join(" | ", f.Text, f.Icon IsNot Nothing,
                    String.Join(",", f.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text)),
                    String.Join(",", f.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text)),
                    String.Join(",", Grids(f).Select(
                        Function(g) g.Columns.Count)), f.PictureBox1.Visible)
                f.Close()
            End Sub
        AddHandler Application.Idle, idle
        Try
            grid3v4.My.MyProject.Application.Run(New String() {})
        Finally
            ' Application.Idle is shared by the whole process, so the handler must go even when
            ' Run throws, or later tests that pump messages would run it.
            RemoveHandler Application.Idle, idle
        End Try
        Assert.Equal("Grid3v4 | True | ファイル(F),メッシュ(M),変位拘束(C),荷重(L),表示(D),FEMファイル,Ver表示(O) | " &
                     "基本データ,節点データ,領域接続データ,領域分割データ,材料データ | 3,3,5,12,4 | True", seen)
    End Sub

    <Fact>
    Sub Open_FillsTheGridsAndDrawsTheOutlines()
        Dim f = NewForm()
        ' Nothing black is painted before a file is opened; the count at the end of the test
        ' proves Open draws the outlines.
        Assert.Equal(0, Pixels(f, IsBlack))
        Click(f.開くToolStripMenuItem, Enter(Data("TwoRegions.csv")))
        Assert.Equal("2,13,2", Rows(f.dgvBasic))
        Assert.Equal(13, f.dgvNodes.Rows.Count - 1)
        ' The thirteenth node row, split out of the semicolon-joined text.
        Assert.Equal("13,15,10", Rows(f.dgvNodes).Split(";"c)(12))
        Assert.Equal("1,0,2,0,0;2,0,0,0,1", Rows(f.dgvRegionConn))
        ' The third and fourth values are the divisions, 5 by 5 for region 1 and 5 by 4 for region
        ' 2, from which the mesh tests' counts follow.
        Assert.Equal("1,1,5,5,1,2,3,4,5,6,7,8;2,2,5,4,3,9,10,11,12,13,5,4", Rows(f.dgvRegion))
        Assert.Equal("1,206000,0.3,1;2,70000,0.33,1", Rows(f.dgvMaterial))
        Assert.Equal("CoarseMesh", Field(f, "DrawMode"))
        Assert.True(f.変位拘束ToolStripMenuItem.Enabled AndAlso f.荷重ToolStripMenuItem.Enabled)
        Assert.True(Pixels(f, IsBlack) > 0)
        f.Dispose()
    End Sub

    <Fact>
    Sub Output_WritesACsvThatOpenReadsBack()
        ' Starts from no file, so a file left by an earlier run cannot change what the dialogs
        ' ask.
        Dim f = Opened()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "grid3v4-out.csv")
        File.Delete(path)
        Dim shown = Click(f.出力ToolStripMenuItem, Enter(path), Ok)
        ' Item 0 is the save dialog's title, so the confirmation is item 1.
        Assert.Contains("CSV に出力しました", shown(1))
        Dim g = NewForm()
        Click(g.開くToolStripMenuItem, Enter(path))
        ' A round trip: a fresh form that opens the written CSV must hold exactly the same cells
        ' as the form that wrote it.
        Assert.Equal(AllGrids(f), AllGrids(g))
        f.Dispose() : g.Dispose()
    End Sub

    <Fact>
    Sub Mesh_MakesTrianglesRenumbersAndShowsTheCounts()
        Dim f = Meshed()
        ' Nodes: 5×5 in region 1 plus 5×4 in region 2, less the 5 on the shared side, is 25 + 20 −
        ' 5 = 40; elements: two triangles per cell, 2·4·4 + 2·4·3 = 32 + 24 = 56.
        Assert.Equal(40, Field(f, "np"))
        Assert.Equal(56, Field(f, "ne"))
        Assert.Equal("MeshDraw", Field(f, "DrawMode"))
        Assert.Contains("節点数=40 , 要素数=56", f.ToolStripStatusLabel1.Text)
        ' Numbered region by region, node 5 on the shared side meets node 26 of region 2 (a band of
        ' 21); the renumbering brings every element's spread well below that.
        Dim ii = CType(Field(f, "ii"), Integer()), jj = CType(Field(f, "jj"), Integer()), kk = CType(Field(f, "kk"), Integer())
        ' Arrays are 1-based, so elements run 1 to 56; each element's spread is its largest node
        ' number minus its smallest.
        Dim band = Enumerable.Range(1, 56).Max(Function(e) Math.Max(ii(e), Math.Max(jj(e), kk(e))) - Math.Min(ii(e), Math.Min(jj(e), kk(e))))
        Assert.InRange(band, 1, 10)
        Dim mm = CType(Field(f, "mm"), Integer())
        ' Region 1 has material 1, and its 4×4 cells give 32 triangles.
        Assert.Equal(32, Enumerable.Range(1, 56).Count(Function(e) mm(e) = 1))
        f.Dispose()
    End Sub

    <Fact>
    Sub MeshWithNumbers_DrawsNodeAndElementNumbers()
        Dim f = Opened()
        ' This command meshes as well as numbering, hence the same 40 nodes, with the numbers
        ' drawn in blue.
        Click(f.メッシュ分割節点番号表示ToolStripMenuItem)
        Assert.Equal(40, Field(f, "np"))
        Assert.Equal("MeshandNodeDraw", Field(f, "DrawMode"))
        Assert.True(Pixels(f, IsBlue) > 0)
        f.Dispose()
    End Sub

    <Fact>
    Sub XConstraint_FixesThePickedNodesWithTheTypedValue()
        Dim f = Meshed()
        ' The Ok answers the box the constraint command shows before any nodes are picked.
        Click(f.X方向変位拘束ToolStripMenuItem, Ok)
        Dim left = Nodes(f, Function(x, y) x = 0)
        ' The drag opens the box listing the picked nodes, then the value box, answered in that
        ' order.
        Dim shown = Answered(Sub() RightDrag(f, Function(x, y) x = 0), Ok, Enter("0.5"))
        Assert.Equal("選択された節点番号：" & vbCrLf & String.Join(", ", left), shown(0))
        Dim ifix = CType(Field(f, "ifix"), Integer()), tu = CType(Field(f, "tu"), Single())
        ' Node n's x entry sits at 2n−1 and its y entry at 2n; an X constraint sets (1, 0).
        Assert.All(left, Sub(n) Assert.Equal({1, 0}, {ifix(2 * n - 1), ifix(2 * n)}))
        Assert.All(left, Sub(n) Assert.Equal(0.5F, tu(2 * n - 1)))
        ' The left edge has 5 nodes, one per row, each with one fixed direction, so the sum and
        ' nbound are both 5.
        Assert.Equal(5, ifix.Sum())
        Assert.Equal(5, Field(f, "nbound"))
        Assert.True(Pixels(f, IsRed) > 0)
        f.Dispose()
    End Sub

    <Fact>
    Sub ClearConstraints_RemovesEveryConstraint()
        Dim f = Meshed()
        Click(f.Y方向変位拘束ToolStripMenuItem, Ok)
        Answered(Sub() RightDrag(f, Function(x, y) y = 0), Ok, Enter("0"))
        ' The bottom edge runs across both regions: 5 + 4 − 1 shared = 8 nodes.
        Assert.Equal(8, Field(f, "nbound"))
        Click(f.変位拘束全解除ToolStripMenuItem)
        Assert.Equal(0, CType(Field(f, "ifix"), Integer()).Sum())
        Assert.Equal(0, Field(f, "nbound"))
        Assert.Equal(0, Pixels(f, IsRed))
        f.Dispose()
    End Sub

    <Fact>
    Sub XyLoad_SetsBothComponentsAndDrawsArrows()
        Dim f = Meshed()
        Click(f.Xy方向荷重ToolStripMenuItem, Ok)
        Dim right = Nodes(f, Function(x, y) x = 20)
        Answered(Sub() RightDrag(f, Function(x, y) x = 20), Ok, Enter("30"), Enter("-20"))
        Dim tf = CType(Field(f, "tf"), Single())
        Assert.All(right, Sub(n) Assert.Equal({30.0F, -20.0F}, {tf(2 * n - 1), tf(2 * n)}))
        ' Five right-edge nodes each carry 30 + (−20), so the sum is 50.
        Assert.Equal(5 * 10.0F, tf.Sum())
        Assert.Equal(5, Field(f, "nload"))
        Assert.True(Pixels(f, IsBlue) > 0)
        f.Dispose()
    End Sub

    <Fact>
    Sub ClearLoads_RemovesEveryLoad()
        Dim f = Meshed()
        Click(f.Y方向荷重ToolStripMenuItem, Ok)
        Answered(Sub() RightDrag(f, Function(x, y) y = 10), Ok, Enter("50"))
        Assert.Equal(8, Field(f, "nload"))
        Click(f.荷重全解除ToolStripMenuItem)
        ' Summing absolute values stops positive and negative loads from cancelling to zero.
        Assert.Equal(0, CType(Field(f, "tf"), Single()).Sum(Function(v) Math.Abs(v)))
        Assert.Equal(0, Field(f, "nload"))
        Assert.Equal(0, Pixels(f, IsBlue))
        f.Dispose()
    End Sub

    <Fact>
    Sub NumbersToggle_DrawsAndHidesTheNumbers()
        Dim f = Meshed()
        Assert.Equal(0, Pixels(f, IsBlue))
        Click(f.節点番号要素番号ToolStripMenuItem)
        Assert.Equal("NodeandElementDraw", Field(f, "DrawMode"))
        Assert.True(Pixels(f, IsBlue) > 0)
        ' A second click undoes the first, going back to MeshDraw with no blue left.
        Click(f.節点番号要素番号ToolStripMenuItem)
        Assert.Equal("MeshDraw", Field(f, "DrawMode"))
        Assert.Equal(0, Pixels(f, IsBlue))
        f.Dispose()
    End Sub

    <Fact>
    Sub BoundaryToggle_DrawsTheConditionsWithNumbers()
        Dim f = Meshed()
        Click(f.境界条件ToolStripMenuItem)
        Assert.True(f.境界条件ToolStripMenuItem.Checked)
        Assert.Equal("BoundaryConditionDraw", Field(f, "DrawMode"))
        Assert.True(Pixels(f, IsBlue) > 0)
        Click(f.境界条件ToolStripMenuItem)
        Assert.Equal("MeshDraw", Field(f, "DrawMode"))
        f.Dispose()
    End Sub

    <Fact>
    Sub SaveFem_WritesTypedDisplacementsAndEveryLoad()
        Dim f = Meshed()
        Click(f.Xy方向変位同時拘束ToolStripMenuItem, Ok)
        ' The second value box sets the y component to 0.
        Answered(Sub() RightDrag(f, Function(x, y) x = 0), Ok, Enter("0.5"), Enter("0"))
        Click(f.X方向荷重ToolStripMenuItem, Ok)
        Answered(Sub() RightDrag(f, Function(x, y) x = 20), Ok, Enter("100"))
        Click(f.Y方向荷重ToolStripMenuItem, Ok)
        Answered(Sub() RightDrag(f, Function(x, y) y = 10), Ok, Enter("50"))
        Click(f.X方向荷重ToolStripMenuItem, Ok)
        ' Overwrites the x load of the right-edge nodes below the top with 0, so only the
        ' top-right corner keeps its 100.
        Answered(Sub() RightDrag(f, Function(x, y) x = 20 AndAlso y < 10), Ok, Enter("0"))
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "grid3v4.dat")
        File.Delete(path)
        Click(f.保存ToolStripMenuItem, Enter(path))

        ' Fields are split, trimmed and emptied ones dropped, so the checks hold whatever spacing
        ' the writer uses.
        Dim lines = File.ReadAllLines(path).Select(
            Function(l) l.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToArray()).ToArray()
        Assert.Equal({"40", "2", "56", "5", "12"}, lines(0))
        Assert.Equal({"2", "70000", "0.33", "1"}, lines(1 + 40 + 1))
        Dim left = Nodes(f, Function(x, y) x = 0)
        ' Boundary lines follow the 56 element lines; each reads node, 1, 0.5, 1, 0 for the typed
        ' x and y values.
        Dim bounds = lines.Skip(1 + 40 + 2 + 56).Take(5).ToArray()
        Assert.Equal(left.Select(Function(n) $"{n} 1 0.5 1 0"), bounds.Select(Function(l) String.Join(" ", l)))
        ' Twelve load lines: 8 top nodes plus 5 right nodes, the corner counted once; zeroed nodes
        ' keep their lines.
        Dim loads = lines.Skip(1 + 40 + 2 + 56 + 5).Take(12).ToArray()
        Dim top = Nodes(f, Function(x, y) y = 10)
        ' Only the top nodes still carry a nonzero load; the right nodes below the top were
        ' zeroed.
        Assert.Equal(top.OrderBy(Function(n) n), loads.Where(Function(l) l(1) <> "0" OrElse l(2) <> "0").Select(Function(l) CInt(l(0))).OrderBy(Function(n) n))
        Assert.All(loads.Where(Function(l) l(1) <> "0"), Sub(l) Assert.Equal({"100", "50"}, l.Skip(1)))
        Assert.Equal("2D FEM analysis by plane2ds", lines.Last()(0))
        ' 1 + 40 + 2 + 56 + 5 + 12 + 1 = 117 lines, the last one being the trailer.
        Assert.Equal(1 + 40 + 2 + 56 + 5 + 12 + 1, lines.Length)
        f.Dispose()
    End Sub

    <Fact>
    Sub Version_ShowsTheVersionBox()
        Dim f = NewForm()
        Dim shown = Click(f.Ver表示ToolStripMenuItem, Ok)
        Assert.Contains("Ver.4", shown(0))
        f.Dispose()
    End Sub

    <Fact>
    Sub PanZoomPick_MoveZoomAboutTheCursorAndListNodes()
        Dim f = Meshed()
        Mouse(f, "MouseDown", MouseButtons.Left, 100, 100)
        Mouse(f, "MouseMove", MouseButtons.Left, 130, 120)
        Mouse(f, "MouseUp", MouseButtons.Left, 130, 120)
        ' A left drag from (100,100) to (130,120) leaves the offset at (30,20).
        Assert.Equal(New PointF(30, 20), Field(f, "offset"))
        Mouse(f, "MouseWheel", MouseButtons.None, 200, 150, 120)
        Dim o = CType(Field(f, "offset"), PointF)
        Assert.Equal(1.1F, CSng(Field(f, "zoomFactor")))
        ' The model point under the cursor must stay put: (200 − 30)/1.0 = 170 = (200 − o.X)/1.1,
        ' so o.X = 13; likewise o.Y = 150 − 130·1.1 = 7.
        Assert.Equal((200 - 30) / 1.0F, (200 - o.X) / 1.1F, 3)
        Assert.Equal((150 - 20) / 1.0F, (150 - o.Y) / 1.1F, 3)
        Dim left = Nodes(f, Function(x, y) x = 0)
        ' RightDrag maps through the new zoom and offset; with no constraint or load command
        ' chosen, the pick only lists nodes and fixes nothing.
        Dim shown = Answered(Sub() RightDrag(f, Function(x, y) x = 0), Ok)
        Assert.Equal("選択された節点番号：" & vbCrLf & String.Join(", ", left), shown(0))
        Assert.Equal(0, CType(Field(f, "ifix"), Integer()).Sum())
        f.Dispose()
    End Sub

    <Fact>
    Sub DivisionEdit_IsCarriedAcrossTheSharedSide()
        Dim f = Opened()
        ' Changing region 1's NRows carries over to region 2 across the shared side, while region
        ' 2's NCols stays 4.
        f.dgvRegion.Rows(0).Cells("NRows").Value = 7
        Assert.Equal("7", CStr(f.dgvRegion.Rows(1).Cells("NRows").Value))
        Assert.Equal("4", CStr(f.dgvRegion.Rows(1).Cells("NCols").Value))
        Click(f.メッシュ分割ToolStripMenuItem)
        ' 7·5 + 7·4 − 7 = 56 nodes, the 7 shared nodes counted once.
        Assert.Equal(7 * 5 + 7 * 4 - 7, Field(f, "np"))
        f.Dispose()
    End Sub
End Class
