Imports System.IO

''' <summary>The branches the jobs rest on: data errors, the region-shape question, refused values.</summary>
Public Class RuleTests
    ''' <summary>
    ''' Replaces one line of the good CSV, writes the result to a temporary file and opens it; item
    ''' 0 is the file dialog's title and item 1 the message answered with Ok.
    ''' </summary>
    Shared Function OpenEdited(f As grid3v4.Form1, line As Integer, text As String) As List(Of String)
        Dim lines = File.ReadAllLines(Data("TwoRegions.csv"))
        lines(line) = text
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "grid3v4-bad.csv")
        File.WriteAllLines(path, lines)
        Return Click(f.開くToolStripMenuItem, Enter(path), Ok)
    End Function

    <Fact>
    Sub Open_DataErrorsShowTheirMessageAndStop()
        Dim f = NewForm()
        Assert.Equal("データエラー  （粗節点番号） ", OpenEdited(f, 4, "4, 10, 0")(1))
        ' The grids keep what was read before the bad line: 3 nodes and no regions.
        Assert.Equal(3, f.dgvNodes.Rows.Count - 1)
        Assert.Equal(0, f.dgvRegion.Rows.Count - 1)
        Assert.Equal("データエラー  （材料データ） ", OpenEdited(f, 20, "3, 70000, 0.33, 1")(1))
        Assert.Equal(2, f.dgvMaterial.Rows.Count - 1)
        ' A non-numeric coordinate throws, which gives the read-error message rather than a
        ' data-error message.
        Assert.StartsWith("ファイル読み込み中にエラー", OpenEdited(f, 4, "3, ten, 0")(1))
        ' Reopening the good file afterwards fills all 13 nodes again.
        Click(f.開くToolStripMenuItem, Enter(Data("TwoRegions.csv")))
        Assert.Equal(13, f.dgvNodes.Rows.Count - 1)
        f.Dispose()
    End Sub

    <Fact>
    Sub Open_FillsEveryGridWhileTheCurrentCellIsOnTheNewRow()
        Dim f = NewForm()
        For Each g In Grids(f)
            ' Puts every grid's current cell on its new row before Open fills the grids.
            g.CurrentCell = g.Rows(g.NewRowIndex).Cells(0)
        Next
        Click(f.開くToolStripMenuItem, Enter(Data("TwoRegions.csv")))
        Dim fresh = Opened()
        Assert.Equal(JobTests.AllGrids(fresh), JobTests.AllGrids(f))
        f.Dispose() : fresh.Dispose()
    End Sub

    <Fact>
    Sub TypedInData_AsksAboutTheShapeAndRefusesUnreadableCells()
        Dim source = Opened()
        Dim f = NewForm()
        ' Copies each cell's text into a form that never opened a file, so meshing reads values
        ' typed into the grids.
        For Each pair In Grids(source).Zip(Grids(f), Function(a, b) (a, b))
            For Each r In pair.Item1.Rows.Cast(Of DataGridViewRow)().Where(Function(x) Not x.IsNewRow)
                pair.Item2.Rows.Add(r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray())
            Next
        Next
        source.Dispose()

        ' Answering No to the shape question brings up a second box and leaves the form unmeshed
        ' in CoarseMesh.
        Dim shown = Click(f.メッシュ分割ToolStripMenuItem, Press("No"), Ok)
        Assert.Equal({"領域図形正しいですか？", "データを確認して下さい。"}, shown)
        Assert.Equal(0, Field(f, "ne"))
        Assert.Equal("CoarseMesh", Field(f, "DrawMode"))

        f.dgvNodes.Rows(2).Cells("X").Value = "ten"
        ' An unreadable cell gives two boxes and no elements, and the shape question is never
        ' asked.
        shown = Click(f.メッシュ分割ToolStripMenuItem, Ok, Ok)
        Assert.StartsWith("DGV読み込み中にエラー", shown(0))
        Assert.Equal("DGVデータの読み取りに失敗しました。", shown(1))
        Assert.Equal(0, Field(f, "ne"))

        f.dgvNodes.Rows(2).Cells("X").Value = "10"
        ' Answering Yes is the only dialog; the mesh gets its 56 elements.
        Click(f.メッシュ分割ToolStripMenuItem, Press("Yes"))
        Assert.Equal(56, Field(f, "ne"))
        f.Dispose()
    End Sub

    <Fact>
    Sub Mesh_TakesMaterialsPastTenAndMoreElementsThanThirtyThousand()
        Dim f = Opened()
        f.dgvRegion.Rows(1).Cells("MaterialNo").Value = 11
        Click(f.メッシュ分割ToolStripMenuItem)
        Assert.True(Pixels(f, Function(c) c.ToArgb() = Color.LightBlue.ToArgb()) > 0)
        f.dgvRegion.Rows(0).Cells("NRows").Value = 100
        f.dgvRegion.Rows(0).Cells("NCols").Value = 100
        f.dgvRegion.Rows(1).Cells("NCols").Value = 70
        Click(f.メッシュ分割ToolStripMenuItem)
        ' np = 100·100 + 100·70 − 100 = 16900; ne = 2·99·99 + 2·99·69 = 33264.
        Assert.Equal({16900, 33264}, {Field(f, "np"), Field(f, "ne")})
        f.dgvRegion.Rows(0).Cells("NRows").Value = 150
        f.dgvRegion.Rows(0).Cells("NCols").Value = 150
        f.dgvRegion.Rows(1).Cells("NCols").Value = 2
        ' 2·149·149 + 2·149·1 = 44700 elements exceeds 40000, so the error is shown and ne stops
        ' at 40001.
        Assert.Equal("要素数超過エラー （要素数 =<40000 ） ", Click(f.メッシュ分割ToolStripMenuItem, Ok)(0))
        Assert.Equal(40001, Field(f, "ne"))
        f.Dispose()
    End Sub

    <Fact>
    Sub ValueBoxes_TextThatIsNotANumberChangesNothing()
        Dim f = Meshed()
        Click(f.Y方向変位拘束ToolStripMenuItem, Ok)
        ' Dialogs: the picked-node list, the value box and then the refusal, which is item 2.
        Assert.Equal("数値が不正です", Answered(Sub() RightDrag(f, Function(x, y) y = 0), Ok, Enter("abc"), Ok)(2))
        Click(f.Xy方向荷重ToolStripMenuItem, Ok)
        ' The second value is bad, so the refusal is item 3 and neither component is applied.
        Assert.Equal("いずれかの数値が不正です", Answered(Sub() RightDrag(f, Function(x, y) y = 0), Ok, Enter("1"), Enter("x"), Ok)(3))
        Assert.Equal(0, CType(Field(f, "ifix"), Integer()).Sum())
        Assert.Equal(0, CType(Field(f, "tf"), Single()).Sum(Function(v) Math.Abs(v)))
        Assert.Equal(0, Field(f, "nbound"))
        Assert.Equal(0, Field(f, "nload"))
        f.Dispose()
    End Sub
End Class
