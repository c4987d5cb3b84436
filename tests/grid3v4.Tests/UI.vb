Imports System.Reflection

''' <summary>
''' Drives Form1 as a user does: menu items clicked, the dialogs they open answered in turn, mouse
''' events raised on PictureBox1, and Form1's own fields read back.
''' </summary>
Module UI
    Private ReadOnly Pending As New Queue(Of Action(Of Form))
    Private ReadOnly Handled As New HashSet(Of Form)
    Private ReadOnly Shown As New List(Of String)
    Private WithEvents Ticker As New Timer With {.Interval = 50}

    Sub New()
        ' Mono's file dialogs reopen on the folder they last used, else on ~/Desktop, and first show a
        ' box of their own where both are gone: start them on a folder that is always there.
        Type.GetType("System.Windows.Forms.MWFConfig, System.Windows.Forms").
            GetMethod("SetValue").Invoke(Nothing, {"FileDialog", "LastFolder", IO.Path.GetTempPath()})
    End Sub

    Function NewForm() As grid3v4.Form1
        Dim f As New grid3v4.Form1()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>The five grids, in the order of their tabs.</summary>
    Function Grids(f As grid3v4.Form1) As DataGridView()
        Return {f.dgvBasic, f.dgvNodes, f.dgvRegionConn, f.dgvRegion, f.dgvMaterial}
    End Function

    Function Data(name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
    End Function

    ''' <summary>
    ''' Runs the action while each dialog it opens gets the next answer; a dialog beyond the answers
    ''' is closed and listed. Returns the texts of the dialogs in the order they came.
    ''' </summary>
    Function Answered(act As Action, ParamArray answers As Action(Of Form)()) As List(Of String)
        Pending.Clear()
        Shown.Clear()
        For Each a In answers
            Pending.Enqueue(a)
        Next
        Ticker.Start()
        Try
            act()
            Application.DoEvents()
        Finally
            Ticker.Stop()
        End Try
        Assert.Equal(answers.Length, Shown.Count)
        Return New List(Of String)(Shown)
    End Function

    Function Click(item As ToolStripItem, ParamArray answers As Action(Of Form)()) As List(Of String)
        Return Answered(AddressOf item.PerformClick, answers)
    End Function

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each dlg In Application.OpenForms.Cast(Of Form)().ToArray()
            If TypeOf dlg Is grid3v4.Form1 OrElse Not dlg.Visible OrElse Handled.Contains(dlg) Then Continue For
            Handled.Add(dlg)
            Dim field = dlg.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Shown.Add(If(field Is Nothing, dlg.Text, CStr(field.GetValue(dlg))))
            If Pending.Count = 0 Then
                dlg.Close()
            Else
                dlg.BeginInvoke(Pending.Dequeue(), dlg)
            End If
            Exit For
        Next
    End Sub

    ''' <summary>Presses the dialog's button with this text.</summary>
    Function Press(text As String) As Action(Of Form)
        Return Sub(dlg) dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Function

    Public ReadOnly Ok As Action(Of Form) = Sub(dlg) dlg.AcceptButton.PerformClick()

    ''' <summary>Types into the value box or the file dialog's name box, then accepts.</summary>
    Function Enter(text As String) As Action(Of Form)
        Return Sub(dlg)
                   Dim box = dlg.Controls.Cast(Of Control)().First(
                       Function(c) c.GetType() Is GetType(TextBox) OrElse
                           (c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown))
                   box.Text = text
                   dlg.AcceptButton.PerformClick()
               End Sub
    End Function

    Function Field(f As grid3v4.Form1, name As String) As Object
        Return GetType(grid3v4.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>Raises a mouse event on PictureBox1; the wheel, as Mono does, on the control that holds the focus.</summary>
    Sub Mouse(f As grid3v4.Form1, kind As String, button As MouseButtons, x As Integer, y As Integer, Optional delta As Integer = 0)
        GetType(Control).GetMethod("On" & kind, BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(If(kind = "MouseWheel", f.ActiveControl, f.PictureBox1), {New MouseEventArgs(button, 1, x, y, delta)})
    End Sub

    ''' <summary>
    ''' Right-drags a box around the mesh nodes whose model coordinates pass the test, through the
    ''' same screen mapping Form1 draws with.
    ''' </summary>
    Sub RightDrag(f As grid3v4.Form1, pick As Func(Of Single, Single, Boolean))
        Dim xxg = CType(Field(f, "xxg"), Single()), yyg = CType(Field(f, "yyg"), Single())
        Dim zoom = CSng(Field(f, "zoomFactor")), offset = CType(Field(f, "offset"), PointF)
        Dim l = Single.MaxValue, t = Single.MaxValue, r = Single.MinValue, b = Single.MinValue
        For Each i In Nodes(f, pick)
            l = Math.Min(l, xxg(i) * zoom + offset.X) : r = Math.Max(r, xxg(i) * zoom + offset.X)
            t = Math.Min(t, yyg(i) * zoom + offset.Y) : b = Math.Max(b, yyg(i) * zoom + offset.Y)
        Next
        Mouse(f, "MouseDown", MouseButtons.Right, CInt(Math.Floor(l)) - 3, CInt(Math.Floor(t)) - 3)
        Mouse(f, "MouseMove", MouseButtons.Right, CInt(Math.Ceiling(r)) + 3, CInt(Math.Ceiling(b)) + 3)
        Mouse(f, "MouseUp", MouseButtons.Right, CInt(Math.Ceiling(r)) + 3, CInt(Math.Ceiling(b)) + 3)
    End Sub

    ''' <summary>A new Form1 with the test's two-region CSV opened through ファイル > 開く.</summary>
    Function Opened() As grid3v4.Form1
        Dim f = NewForm()
        Click(f.開くToolStripMenuItem, Enter(Data("TwoRegions.csv")))
        Return f
    End Function

    ''' <summary>The same, meshed through メッシュ > メッシュ分割.</summary>
    Function Meshed() As grid3v4.Form1
        Dim f = Opened()
        Click(f.メッシュ分割ToolStripMenuItem)
        Return f
    End Function

    ''' <summary>Node numbers whose model coordinates pass the test.</summary>
    Function Nodes(f As grid3v4.Form1, pick As Func(Of Single, Single, Boolean)) As List(Of Integer)
        Dim xx = CType(Field(f, "xx"), Single()), yy = CType(Field(f, "yy"), Single())
        Return Enumerable.Range(1, CInt(Field(f, "np"))).Where(Function(i) pick(xx(i), yy(i))).ToList()
    End Function

    ''' <summary>Counts the picture box's pixels of one colour family, as painted now.</summary>
    Function Pixels(f As grid3v4.Form1, test As Func(Of Color, Boolean)) As Integer
        Using bmp As New Bitmap(f.PictureBox1.Width, f.PictureBox1.Height)
            f.PictureBox1.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            Dim n = 0
            For x = 0 To bmp.Width - 1
                For y = 0 To bmp.Height - 1
                    If test(bmp.GetPixel(x, y)) Then n += 1
                Next
            Next
            Return n
        End Using
    End Function
End Module
