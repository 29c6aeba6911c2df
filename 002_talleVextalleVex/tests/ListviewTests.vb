''' <summary>
''' The Listview as a calling program uses it: made on a form, filled and read back.
''' </summary>
Public Class ListviewTests

    ''' <summary>
    ''' A list with a text, a number, a date and a file size column and the rows b, a, c.
    ''' </summary>
    Private Shared Function Planets() As talleVex.talleVex.Listview
        ' Rows go in out of name order (b, a, c), so each sort below visibly changes the order,
        ' and the four type strings give every sort rule its own column.
        Dim lv = NewList()
        lv.AddColumn("Name", 60, 0, True, "nvarchar(20)")
        lv.AddColumn("Size", 40, 1, True, "int")
        lv.AddColumn("Day", 60, 0, True, "datetime")
        ' The fourth argument False makes this the one column whose header click raises no
        ' ColumnClick in SortsByColumnType, though SortColumn(3, ...) still sorts it.
        lv.AddColumn("File", 40, 1, False, "filesize")
        ' The sizes carry B, K and M suffixes, so the filesize sort orders 900B, 1.5K, 2M, while a
        ' text sort would put 1.5K first.
        lv.AddRow("b", "10", "2008-03-01", "2M")
        lv.AddRow("a", "9", "2007-12-31", "1.5K")
        lv.AddRow("c", "100", "2008-01-15", "900B")
        Return lv
    End Function

    Private Shared Function NewList() As talleVex.talleVex.Listview
        ' Each list gets a new parent form that is never shown, which is enough for every test but
        ' the one that samples the screen.
        Return New talleVex.talleVex.Listview(New Form, 0, 0, 200, 100)
    End Function

    Private Shared Function Column(lv As talleVex.talleVex.Listview, name As String) As String()
        ' Reads one column by header name over all rows in display order, so after a sort the
        ' array shows the new order.
        Return Enumerable.Range(0, lv.RowCount).Select(Function(i) lv.Cellget(name, i)).ToArray()
    End Function

    <Fact>
    Public Sub BuildsAListWithStripedRows()
        Dim lv = NewList()
        lv.SetRowColor(Color.Black, Color.Gray)
        lv.AddColumn("Name", 100, 0, True, "nvarchar(50)")
        lv.AddColumn("Size", 50, 1)
        ' Alignment 3 is expected to add no column: ColCount stays 2 below.
        lv.AddColumn("Ignored", 50, 3)
        lv.AddRow("a", "1")
        ' AddRow with no cells is expected to add no row, since the Name column reads a, b, c.
        lv.AddRow()
        Dim item As New talleVex.talleVex.talleVexItem("b")
        item.SubItem("2")
        ' The item built outside the list becomes the second row, between the two AddRow calls.
        lv.AddItem(item.ControlRef())
        lv.AddRow("c", "3")
        Assert.Equal(2, lv.ColCount)
        ' Alignment 1 maps to right alignment.
        Assert.Equal(HorizontalAlignment.Right, lv.Columns(1).TextAlign)
        Assert.Equal({"a", "b", "c"}, Column(lv, "Name"))
        Assert.Equal("2", lv.Cellget("Size", 1))
        ' Colours alternate by row index: rows 0 and 2 take the first colour, row 1 the second.
        Assert.Equal({Color.Black, Color.Gray, Color.Black}, lv.ControlRef.Items.Cast(Of ListViewItem).Select(Function(i) i.BackColor).ToArray())
    End Sub

    <Fact>
    Public Sub ReadsAndWritesCellsTagsAndColumnsByName()
        Dim lv = Planets()
        ' Column names match without regard to case, as "size" and "SIZE" show.
        lv.Cellset("size", 1, "20")
        Assert.Equal("20", lv.Cellget("SIZE", 1))
        ' An unknown column name throws, while the out-of-range index on the next lines yields an
        ' empty string.
        Assert.ThrowsAny(Of Exception)(Function() lv.Cellget("Mass", 1))
        Assert.Equal("Day", lv.ColName(2))
        Assert.Equal("", lv.ColName(4))
        lv.ColWidthSet("day", 80)
        Assert.Equal(80, lv.ColWidthget("Day"))
        lv.ItemTagSet("first", 0)
        ' The default indexer reads and writes the same row tag as ItemTagSet and ItemTagGet.
        lv(2) = "last"
        Assert.Equal("first", lv(0))
        Assert.Equal("last", lv.ItemTagGet(2))
        Assert.Equal(4, lv.ColCount)
        Assert.Equal(3, lv.RowCount)
    End Sub

    <Fact>
    Public Sub SavesAndLoadsCsvWithQuotedFields()
        Dim file = Path.GetTempFileName()
        Try
            Dim lv = NewList()
            lv.AddColumn("Name")
            lv.AddColumn("Note, short")
            lv.AddRow("plain", "one")
            lv.AddRow("with,comma", "say ""hi""")
            lv.AddRow("two" & vbCrLf & "lines", "")
            lv.SaveCSV(file, ","c, True)
            ' The header line comes from the column names; a field with the delimiter, a quote or
            ' a line break is quoted and its quotes doubled, so say "hi" becomes "say ""hi""", and
            ' the empty last field leaves a trailing comma.
            Assert.Equal("Name,""Note, short""" & vbCrLf & "plain,one" & vbCrLf & """with,comma"",""say """"hi""""""" & vbCrLf &
                         """two" & vbCrLf & "lines""," & vbCrLf, IO.File.ReadAllText(file))

            Dim back = NewList()
            back.LoadCSV(file, ","c, True, True)
            Assert.Equal({"Name", "Note, short"}, {back.ColName(0), back.ColName(1)})
            Assert.Equal({"plain", "with,comma", "two" & vbCrLf & "lines"}, Column(back, "Name"))
            Assert.Equal({"one", "say ""hi""", ""}, Column(back, "Note, short"))

            ' Without a header the first line is a row; without createColumns no column is made.
            Dim rows = NewList()
            ' The file has five physical lines but one quoted field holds a line break, so four
            ' rows are expected: the parser keeps a quoted CRLF inside its field.
            rows.LoadCSV(file, ","c, False, False)
            Assert.Equal(0, rows.ColCount)
            Assert.Equal(4, rows.RowCount)
            ' With no columns the first field becomes the row's item text.
            Assert.Equal("Name", rows.ControlRef.Items(0).Text)

            ' A file that is not there leaves the list working and the cursor as it was.
            Assert.ThrowsAny(Of IOException)(Sub() rows.LoadCSV(file & ".none", ","c, True, True))
            Assert.Equal(Cursors.Default, Cursor.Current)
        Finally
            ' The temp file is deleted even when an assertion fails.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub SortsByColumnType()
        Dim lv = Planets()
        lv.SortColumn(1, True)
        ' int sorts by value: as text the order would be 10, 100, 9.
        Assert.Equal({"9", "10", "100"}, Column(lv, "Size"))
        ' False sorts descending, here by parsed date.
        lv.SortColumn(2, False)
        Assert.Equal({"2008-03-01", "2008-01-15", "2007-12-31"}, Column(lv, "Day"))
        lv.SortColumn(3, True)
        Assert.Equal({"900B", "1.5K", "2M"}, Column(lv, "File"))
        ' TableSort takes a column name and direction as one expression.
        lv.TableSort("Name DESC")
        Assert.Equal({"c", "b", "a"}, Column(lv, "Name"))
        ' An out-of-range column index leaves the order as it was.
        lv.SortColumn(9, True)
        Assert.Equal({"c", "b", "a"}, Column(lv, "Name"))
        ' A row with fewer cells sorts as if the missing ones were empty.
        lv.AddRow("d")
        lv.SortColumn(3, True)
        ' d has no File cell and comes first; then 900B (c), 1.5K (a), 2M (b).
        Assert.Equal({"d", "c", "a", "b"}, Column(lv, "Name"))

        ' Only sortable columns raise ColumnClick.
        Dim clicked As Object() = Nothing
        AddHandler lv.ColumnClick, Sub(sender, e) clicked = sender
        ' OnColumnClick is called through reflection to stand in for a header click without
        ' showing the window.
        Dim click = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        click.Invoke(lv.ControlRef, {New ColumnClickEventArgs(3)})
        Assert.Null(clicked)
        click.Invoke(lv.ControlRef, {New ColumnClickEventArgs(2)})
        ' The sender is an array of the Listview and the event name, not the control.
        Assert.Equal({lv, "ColumnClick"}, clicked)
        ' SelectedColumn keeps the clicked index, the value the example form passes to SortColumn.
        Assert.Equal(2, lv.SelectedColumn)
    End Sub

    <Fact>
    Public Sub ShowsItsColumnHeaderOnceItsWindowOpens()
        ' Manual placement at the screen origin puts the header on screen to be sampled.
        Dim window As New Form With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
        Dim lv = New talleVex.talleVex.Listview(window, 0, 0, 200, 100)
        lv.AddColumn("Name", 200, 0, True, "nvarchar(20)")
        lv.AddRow("a")
        window.Show()
        ' About half a second of message pumping lets the window paint before its pixel is read.
        For i = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(25)
        Next
        ' The header's blank right part, not the items' white behind it.
        Using shot As New Bitmap(1, 1)
            ' Copies a single screen pixel at control point (150, 8), so the window has to be
            ' visible and uncovered.
            Graphics.FromImage(shot).CopyFromScreen(lv.ControlRef.PointToScreen(New Point(150, 8)), Point.Empty, shot.Size)
            Assert.NotEqual(lv.ControlRef.BackColor.ToArgb(), shot.GetPixel(0, 0).ToArgb())
        End Using
        ' Closing the window keeps it from lingering into other tests.
        window.Close()
    End Sub

    <Fact>
    Public Sub SelectsRowsAndRaisesItsEvents()
        Dim lv = Planets()
        Dim events As New List(Of String)
        ' Each handler records the event name, the second element of the sender array.
        AddHandler lv.SelectionChanged, Sub(sender, e) events.Add(CType(sender, Object())(1))
        AddHandler lv.DoubleClick, Sub(sender, e) events.Add(CType(sender, Object())(1))
        lv.SelectRow(1)
        Assert.Equal(1, lv.SelectedRow)
        Assert.Equal(1, lv.SelectedIndicesCount)
        Assert.Equal(1, lv.SelectedIndicesItem(0))
        ' An index past the selected count yields -1.
        Assert.Equal(-1, lv.SelectedIndicesItem(1))
        Assert.Contains("SelectionChanged", events)
        ' A row index past the end selects the last row, index 2.
        lv.SelectRow(9)
        Assert.Equal(2, lv.SelectedRow)
        Assert.Equal(2, lv.SelectedIndicesItem(0))
        lv.SelectRow(-1)
        lv.SelectRow(0)
        Assert.Equal(0, lv.SelectedRow)
        ' The list starts with single selection.
        Assert.False(lv.MultiSelect)
        ' With MultiSelect off only one row stays selected.
        lv.SelectAllRows()
        Assert.Equal(1, lv.SelectedIndicesCount)
        lv.MultiSelect = True
        lv.SelectAllRows()
        Assert.Equal(3, lv.SelectedIndicesCount)
        lv.UnSelectAllRows()
        Assert.Equal(0, lv.SelectedIndicesCount)
        ' Item activation through reflection is reported as DoubleClick.
        GetType(ListView).GetMethod("OnItemActivate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv.ControlRef, {EventArgs.Empty})
        Assert.Equal("DoubleClick", events.Last())
    End Sub

    <Fact>
    Public Sub ChecksRowsOnlyWithCheckBoxes()
        Dim lv = Planets()
        lv.CheckRow(0)
        ' CheckRow has no effect while CheckBoxes is off.
        Assert.False(lv.CheckedRow(0))
        lv.CheckBoxes = True
        lv.CheckAllRows()
        Assert.True(lv.CheckedRow(1))
        lv.UnCheckAllRows()
        Assert.False(lv.CheckedRow(1))
        lv.CheckRow(0)
        lv.CheckRow(2)
        lv.UnCheckRow(2)
        lv.CheckRow(1)
        ' Rows 0 (b) and 1 (a) are checked, as 2 was unchecked again, so only c remains.
        lv.RemoveCheckedRows()
        Assert.Equal({"c"}, Column(lv, "Name"))
    End Sub

    <Fact>
    Public Sub MovesCopiesAndRemovesRows()
        Dim lv = Planets()
        lv.SelectRow(0)
        ' True moves the selected row down one place and the selection follows it, so False moves
        ' b back up.
        lv.MoveSelectedRow(True)
        Assert.Equal({"a", "b", "c"}, Column(lv, "Name"))
        lv.MoveSelectedRow(False)
        Assert.Equal({"b", "a", "c"}, Column(lv, "Name"))
        ' The copy is appended at the end.
        lv.DuplicateSelectedRow()
        Assert.Equal({"b", "a", "c", "b"}, Column(lv, "Name"))
        lv.UnSelectAllRows()
        lv.SelectRow(0)
        Assert.Equal(1, lv.CopySelectedRow())
        lv.PasteSelectedRow()
        ' Two pastes add only one b, so the second is expected to add nothing.
        lv.PasteSelectedRow()
        Assert.Equal({"b", "a", "c", "b", "b"}, Column(lv, "Name"))
        lv.UnSelectAllRows()
        ' Selects through the underlying item, bypassing SelectRow.
        lv.ControlRef.Items(1).Selected = True
        Assert.Equal(1, lv.CutSelectedRow())
        lv.PasteSelectedRow()
        ' Cut takes a out of index 1 and the paste appends it at the end.
        Assert.Equal({"b", "c", "b", "b", "a"}, Column(lv, "Name"))
        ' An out-of-range index removes nothing.
        lv.RemoveRow(9)
        lv.RemoveRow(1)
        Assert.Equal({"b", "b", "b", "a"}, Column(lv, "Name"))
        lv.RemoveAllRows()
        Assert.Equal(0, lv.RowCount)
        Assert.Equal(4, lv.ColCount)
        ' RemoveAllRows kept the four columns; Clear also removes them.
        lv.Clear()
        Assert.Equal(0, lv.ColCount)
    End Sub

    <Fact>
    Public Sub ContextMenuReportsTheChosenItem()
        Dim lv = Planets()
        lv.AddContextMenu("Copy")
        lv.AddContextMenu("copy")
        lv.AddContextMenu("-")
        lv.AddContextMenu("-")
        lv.AddContextMenu("Paste")
        Dim menu = lv.ControlRef.ContextMenu.MenuItems
        ' The second "Copy" is dropped as a case-insensitive duplicate, while repeated "-"
        ' separators are kept.
        Assert.Equal({"Copy", "-", "-", "Paste"}, menu.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
        Dim clicked As Object() = Nothing
        AddHandler lv.ContextClick, Sub(sender, e) clicked = sender
        menu(3).PerformClick()
        Assert.Equal({lv, "ContextClick"}, clicked)
        Assert.Equal("Paste", lv.SelectedContextText)
        ' The index comes back as a string.
        Assert.Equal("3", lv.SelectedContextIndex)
    End Sub

    <Fact>
    Public Sub GridLinesViewAndFontSizeChangeTheLook()
        Dim lv = Planets()
        lv.SetRowColor(Color.Black, Color.Gray)
        lv.BackColor = Color.Navy
        lv.MultiSelect = True
        Assert.True(lv.MultiSelect)
        lv.GridLines = True
        Assert.True(lv.GridLines)
        ' With grid lines on, every row takes the list's BackColor instead of the stripes.
        Assert.All(lv.ControlRef.Items.Cast(Of ListViewItem), Sub(i) Assert.Equal(Color.Navy, i.BackColor))
        lv.GridLines = False
        Assert.Equal(Color.Gray, lv.ControlRef.Items(0).BackColor)
        ' List view shows all rows white; details view brings the two row colours back.
        lv.View = lv.ViewAsList
        Assert.All(lv.ControlRef.Items.Cast(Of ListViewItem), Sub(i) Assert.Equal(Color.White, i.BackColor))
        lv.View = lv.ViewAsDetails
        Assert.Equal(Color.Black, lv.ControlRef.Items(1).BackColor)
        lv.FontSize = 0
        ' A font size below 1 is raised to 1.
        Assert.Equal(1, lv.FontSize)
        lv.ImageIndex(2)
        Assert.Equal(2, lv.ControlRef.Items(2).ImageIndex)
    End Sub

    <Fact>
    Public Sub AboutVersionGuidAndDispose()
        Dim lv = Planets()
        Assert.Matches("^\d+\.\d+\.\d+\.\d+$", lv.DLLVersion())
        Assert.NotEqual(Guid.Empty, Guid.Parse(lv.NewGuid()))
        Dim shown As String = Nothing
        Dim answer As New Timer With {.Interval = 50}
        ' Tick runs on the UI thread while About's modal box blocks; it reads the box's private
        ' text field through reflection and closes it with OK so About returns.
        AddHandler answer.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
                                        shown = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                                        box.DialogResult = DialogResult.OK
                                    Next
                                End Sub
        answer.Start()
        lv.About()
        answer.Dispose()
        ' The message is expected to begin with "Version: " and the DLLVersion string.
        Assert.StartsWith("Version: " & lv.DLLVersion(), shown)
        lv.Dispose()
        ' Dispose also disposes the underlying ListView.
        Assert.True(lv.ControlRef.IsDisposed)
    End Sub

End Class
