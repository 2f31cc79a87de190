' Test helpers shared by the screen tests: the main window, controls found by name, the user's keys and clicks, queries.

''' <summary>Finds a form's controls by name and raises the protected events a user's key or mouse raises.</summary>
Public Module TestUi
    Private _host As Form
    ''' <summary>The main window stand-in: a shown MDI container (a hidden one leaves its children hidden and their buttons dead).</summary>
    Public ReadOnly Property Host As Form
        Get
            If _host Is Nothing OrElse _host.IsDisposed Then _host = New Form With {.IsMdiContainer = True} : _host.Show()
            Return _host
        End Get
    End Property

    Public Function Ctl(Of T)(f As Control, name As String) As T
        Return CType(CObj(f.Controls.Find(name, True)(0)), T)
    End Function

    Public Sub Raise(target As Object, method As String, arg As Object)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {arg.GetType()}, Nothing).Invoke(target, {arg})
    End Sub

    ''' <summary>Clicks a cell of a DataGridViewEX, types text into it and presses Enter there (or, without enter, just ends the edit).</summary>
    Public Sub EnterCell(g As DataGridView, row As Integer, col As String, text As String, Optional enter As Boolean = True)
        MouseCell(g, row, col)
        g.BeginEdit(True)
        g.EditingControl.Text = text
        If enter Then Raise(g, "ProcessDialogKey", Keys.Enter) Else g.EndEdit()
    End Sub

    ''' <summary>Clicks (or, with dbl, double-clicks) a cell with the mouse: makes it current and raises what the grid raises.</summary>
    Public Sub ClickCell(g As DataGridView, row As Integer, col As String, Optional dbl As Boolean = False)
        g.CurrentCell = g.Rows(row).Cells(col)
        Dim c = g.Columns(col).Index
        If dbl Then
            Raise(g, "OnCellMouseDoubleClick", New DataGridViewCellMouseEventArgs(c, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0)))
        Else
            Raise(g, "OnCellClick", New DataGridViewCellEventArgs(c, row))
            Raise(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(c, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
        End If
    End Sub

    ''' <summary>A real click on a cell: the grid's mouse down, up and click over the middle of the cell's content
    ''' (scrolled into view first), then a repaint, as the user's mouse gives them.</summary>
    Public Sub MouseCell(g As DataGridView, row As Integer, col As String)
        Dim c = g.Columns(col).Index
        If g.GetCellDisplayRectangle(c, row, False).IsEmpty Then g.CurrentCell = g(c, row) ' scrolled to by the user
        Dim r = g.GetCellDisplayRectangle(c, row, False), b = g(c, row).ContentBounds
        Dim a As New MouseEventArgs(MouseButtons.Left, 1, r.X + If(b.IsEmpty, r.Width \ 2, b.X + b.Width \ 2), r.Y + If(b.IsEmpty, r.Height \ 2, b.Y + b.Height \ 2), 0)
        Raise(g, "OnMouseDown", a) : Raise(g, "OnMouseUp", a) : Raise(g, "OnMouseClick", a)
        g.Refresh()
    End Sub

    Public Function Column(g As DataGridView, col As String) As List(Of String)
        Return (From r As DataGridViewRow In g.Rows Where Not r.IsNewRow Select CStr(r.Cells(col).FormattedValue)).ToList()
    End Function

    ''' <summary>The grid row whose cell col shows v (Nothing when none), made the current row.</summary>
    Public Function RowOf(g As DataGridView, col As String, v As Object) As DataGridViewRow
        For Each r As DataGridViewRow In g.Rows
            If Not r.IsNewRow AndAlso CStr(If(r.Cells(col).Value, "").ToString) = CStr(v) Then
                g.CurrentCell = r.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                Return r
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>TestDialogs.Answer whose dialog handler runs from the dialog's own message loop, so the
    ''' message boxes it causes are answered too.</summary>
    Public Function Dialog(act As Action, onDialog As Action(Of Form), Optional reply As DialogResult = DialogResult.OK) As List(Of String)
        Return TestDialogs.Answer(act, reply, Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                         Try
                                                                                             onDialog(f)
                                                                                         Catch
                                                                                             f.Close()   ' so the test fails instead of hanging
                                                                                         End Try
                                                                                     End Sub)))
    End Function

    Public Function Scalar(sql As String) As Object
        Return BzSQL.GetDataScalar(sql)
    End Function

    ''' <summary>What the report-engine stand-in wrote for template tid (the file is removed).</summary>
    Public Function PrintOut(tid As Integer) As String
        Dim p = IO.Path.Combine(Application.StartupPath, "Template", "RPT" & tid & ".txt")
        If Not IO.File.Exists(p) Then p = Application.StartupPath & "\Template\RPT" & tid & ".txt"
        Dim s = IO.File.ReadAllText(p)
        IO.File.Delete(p)
        Return s
    End Function
End Module
