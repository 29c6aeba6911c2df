' Wraps a Windows Forms ListView that it creates on a parent control, adding striped rows, CSV
' load and save, typed column sorting, a row clipboard and a context menu. The constructor builds
' the list in Details view and hooks its native events, which are raised again as this class's
' events with a {wrapper, event name} array as sender. Stripe colors live in Color1 and Color2:
' ZeileEinfaerben colors one appended row, AllesEinfaerben restripes all, and GridLines or View
' can override both. Header clicks and sorting cast each header to _ColHeader, so columns must
' come from AddColumn. itemBuffer carries clones from Cut or Copy to Paste.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports System.Reflection

''' <summary>
''' Implements IDisposable so the owner can release the wrapped ListView through Dispose.
''' </summary>
Public Class Listview
    Implements IDisposable

    '===============================================
    '-----------------ListviewControl---------------
    '===============================================
    '		-eigenen Listview-Control ableiten
    '		-Bsp.: 
    '		   Dim LV As New talleVex.Listview(Form1, 10, 10, 130, 100)
    '
    '		   LV.AddColumn("Column", 100, 0, True, "nText")
    '		   For i = 0 To 8
    '		      LV.AddRow("Row 0:" & i, "Row 1:" & i)
    '		   Next
    '
    ' 	Version: 1.0.7.5

    '###############################################
    '--------------- Member Variables --------------
    '###############################################

    ' Instance of the ListView.
    Private WithEvents LV As System.Windows.Forms.ListView

    ''' <summary>
    ''' Raised only while at least one row is selected; the sender is eventClickObject and the
    ''' EventArgs is Nothing, as for the other events here.
    ''' </summary>
    Public Event SelectionChanged As EventHandler
    Public Event ColumnClick As EventHandler
    ''' <summary>
    ''' Sender payloads: each holds this wrapper and the event's name, built once in the
    ''' constructor, so one shared handler can tell which wrapper and which event fired.
    ''' </summary>
    Private eventClickObject() As Object
    Private eventColumnClick() As Object
    ''' <summary>
    ''' Index of the row treated as selected; updated by selection changes, SelectRow, RemoveRow,
    ''' Clear and RemoveAllRows, and read back through SelectedRow.
    ''' </summary>
    Private selecteditem As Integer
    ''' <summary>
    ''' Column index of the last click on a sortable header, read through SelectedColumn.
    ''' </summary>
    Private ColumnClicked As Integer

    ''' <summary>
    ''' Stripe colors: ZeileEinfaerben alternates between them for an appended row, and
    ''' AllesEinfaerben uses them for every row when gridlines are off.
    ''' </summary>
    Private Color1 As Color
    Private Color2 As Color

    Public Event DoubleClick As EventHandler
    Private eventDoubleClick() As Object

    Public Event Focused As EventHandler
    Private eventFocused() As Object

    ''' <summary>
    ''' Sender payload for ContextClick.
    ''' </summary>
    Private ContextMenuClick() As Object
    ' Instance of the ContextMenu.
    Private WithEvents ContextMenu1 As ContextMenu
    Public Event ContextClick As EventHandler
    ''' <summary>
    ''' Text and position of the last clicked context menu item, set in CMenuClick before
    ''' ContextClick is raised.
    ''' </summary>
    Private ContextMenuText As String
    Private ContextMenuIndex As Integer

    ''' <summary>
    ''' Public copies of the View values, filled in the constructor, so callers can pass a view
    ''' through these fields instead of the enum.
    ''' </summary>
    Public ViewAsDetails, ViewAsSmallIcon, ViewAsLargeIcon, ViewAsList As View

    '--------------Member Variables-----------------
    Private itemBuffer() As ListViewItem
    '-----------------------------------------------
    '###############################################

    '###############################################
    '--------------- Property Variables ------------
    '###############################################

    Public DockStyleBottom, DockStyleFill, DockStyleRight, DockStyleTop, DockStyleLeft, DockStyleNone As DockStyle

    ' GridLines style property.
    Private Const LVS_EX_GRIDLINES As Int32 = &H1

    ''' <summary>
    ''' Backing value for GridLines; the native gridline bit is changed only through that property's
    ''' setter.
    ''' </summary>
    Private m_gridLines As Boolean = False

    ''' <summary>
    ''' Extended-style messages that SetStyle uses to read and write the list's extended style
    ''' flags.
    ''' </summary>
    Private Const LVM_FIRST As Int32 = &H1000
    Private Const LVM_SETEXTENDEDLISTVIEWSTYLE As Int32 = LVM_FIRST + 54
    Private Const LVM_GETEXTENDEDLISTVIEWSTYLE As Int32 = LVM_FIRST + 55

    ' Property variables.
    Private Const GWL_STYLE As Integer = -16
    Private Const LVS_SINGLESEL As Int32 = &H4 ' Allows only one selection at a time

    ''' <summary>
    ''' Native window-style functions from coredll; the MultiSelect setter uses them to flip the
    ''' single-selection bit in the window style.
    ''' </summary>
    Private Declare Function GetWindowLong Lib "coredll" Alias _
        "GetWindowLong" (ByVal hWnd As IntPtr, _
            ByVal nIndex As Int32) As Integer

    ''' <summary>
    ''' Raw message send from coredll; SetStyle passes the extended-style get and set messages
    ''' through it.
    ''' </summary>
    Private Declare Function SendMessage Lib "coredll.dll" Alias "SendMessage" ( _
        ByVal hwnd As IntPtr, _
        ByVal msg As IntPtr, _
        ByVal wparam As IntPtr, _
        ByVal lparam As IntPtr) _
            As Integer

    Private Declare Function SetWindowLong Lib "coredll" Alias "SetWindowLong" ( _
        ByVal hWnd As IntPtr, _
        ByVal nIndex As Int32, _
        ByVal dwNewLong As Int32) _
            As Integer

    '###############################################
    '-------------- Properties -------------------
    '###############################################
    Public Sub New(ByVal FormName As Control, ByVal Left As Integer, _
   ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)
        ' The list starts in Details view at the given position and size, measured inside the
        ' parent control it is added to below.
        LV = New System.Windows.Forms.ListView
        With LV
            .View = View.Details
            .Left = Left
            .Top = Top
            .Width = Width
            .Height = Height
        End With

        ' Going through the MultiSelect property rather than LV.MultiSelect also sets the native
        ' single-selection style bit, and reading LV.Handle there creates the window handle before
        ' the list is shown.
        Me.MultiSelect = False

        ' An empty buffer has UBound -1, which PasteSelectedRow treats as nothing to paste.
        ReDim itemBuffer(-1)

        ' Both stripe colors start White, so rows look unstriped until SetRowColor is called.
        SetRowColor(Color.White, Color.White)

        FormName.Controls.Add(LV)

        eventClickObject = New Object() {Me, "SelectionChanged"}

        eventDoubleClick = New Object() {Me, "DoubleClick"}

        eventFocused = New Object() {Me, "Focused"}

        ' The context menu starts empty; AddContextMenu fills it.
        ContextMenu1 = New ContextMenu
        LV.ContextMenu = ContextMenu1

        ContextMenuClick = New Object() {Me, "ContextClick"}

        eventColumnClick = New Object() {Me, "ColumnClick"}


        ViewAsDetails = View.Details
        ViewAsSmallIcon = View.SmallIcon
        ViewAsLargeIcon = View.LargeIcon
        ViewAsList = View.List

        DockStyleBottom = DockStyle.Bottom
        DockStyleFill = DockStyle.Fill
        DockStyleRight = DockStyle.Right
        DockStyleTop = DockStyle.Top
        DockStyleLeft = DockStyle.Left
        DockStyleNone = DockStyle.None

    End Sub
    '###############################################
    Public Function SelectedIndicesCount() As Integer
        ' Number of selected rows, read live from the list each call.
        Dim sIndCol As System.Windows.Forms.ListView.SelectedIndexCollection
        sIndCol = LV.SelectedIndices
        Return sIndCol.Count
    End Function

    ''' <summary>
    ''' Returns the row index of the Item-th selected row, or -1 when Item is outside 0 to count-1;
    ''' e.g. with selected indices {2, 5}, Item 1 gives 5 and Item 2 gives -1.
    ''' </summary>
    Public Function SelectedIndicesItem(ByVal Item As Integer) As Integer
        Dim sIndCol As System.Windows.Forms.ListView.SelectedIndexCollection
        sIndCol = LV.SelectedIndices

        If (Item >= 0 And Item < sIndCol.Count) Then

            Return sIndCol.Item(Item)
        End If
        Return -1

    End Function


    ''' <summary>
    ''' No range check; an index outside the rows throws from the items indexer.
    ''' </summary>
    Public Function CheckedRow(ByVal RowNumber As Integer) As Boolean
        Return LV.Items.Item(RowNumber).Checked
    End Function
    ''' <summary>
    ''' Finds the column by header text through ColNumber; an unknown name gives -1, which the
    ''' subitem indexer rejects with an exception, as it does for a row with fewer subitems than the
    ''' column's position.
    ''' </summary>
    Public Function Cellget(ByVal ColName As String, ByVal RowNumber As Integer) As String
        Dim i As New ListViewItem

        i = LV.Items.Item(RowNumber)
        Return i.SubItems.Item(Me.ColNumber(ColName)).Text
    End Function
    ''' <summary>
    ''' Same lookup as Cellget; the cell must already exist as a subitem, this does not add one.
    ''' </summary>
    Public Sub Cellset(ByVal ColName As String, ByVal RowNumber As Integer, ByVal Celle As String)
        Dim i As New ListViewItem

        i = LV.Items.Item(RowNumber)
        i.SubItems.Item(Me.ColNumber(ColName)).Text = Celle
    End Sub
    Public Function ColWidthget(ByVal ColName As String) As Integer
        Return LV.Columns.Item(Me.ColNumber(ColName)).Width
    End Function
    ''' <summary>
    ''' Case-insensitive match on header text via UCase; the first matching column wins and -1 means
    ''' no header matched, e.g. "name" finds a column titled "NAME".
    ''' </summary>
    Private Function ColNumber(ByVal ColName As String) As Integer
        Dim colNum As Integer = -1


        For i As Integer = 0 To Me.LV.Columns.Count - 1
            If UCase(LV.Columns.Item(i).Text) = UCase(ColName) Then
                colNum = i
                Exit For
            End If
        Next
        Return colNum

    End Function
    ''' <summary>
    ''' An index past the last column gives ""; a negative index goes to the column indexer
    ''' unchecked.
    ''' </summary>
    Public Function ColName(ByVal Index As Integer) As String
        Dim RetName As String = ""

        If Index <= LV.Columns.Count - 1 Then
            RetName = LV.Columns(Index).Text
        End If
        Return RetName
    End Function
    ''' <summary>
    ''' Four-part version string of the assembly this class is compiled into.
    ''' </summary>
    Public Function DLLVersion() As String
        Return Assembly.GetExecutingAssembly.GetName.Version.ToString(4)
    End Function
    ''' <summary>
    ''' A new random GUID in the default hyphenated text form.
    ''' </summary>
    Public Function NewGuid() As String
        Dim i As String
        i = Guid.NewGuid.ToString
        Return i
    End Function

    ''' <summary>
    ''' Adds an item unless one with the same text, ignoring case, already exists; every item added
    ''' here shares CMenuClick as its click handler.
    ''' </summary>
    Public Sub AddContextMenu(ByVal Menue As String)
        Dim kc As New MenuItem

        If Not ExistContextMenu(Menue) Then
            kc.Text = Menue
            ContextMenu1.MenuItems.Add(kc)

            AddHandler kc.Click, AddressOf CMenuClick
        End If
    End Sub
    ''' <summary>
    ''' "-" always counts as absent, so separators can be added more than once.
    ''' </summary>
    Private Function ExistContextMenu(ByVal cMenu As String) As Boolean
        If cMenu <> "-" Then
            For i As Short = 0 To ContextMenu1.MenuItems.Count - 1
                If UCase(ContextMenu1.MenuItems.Item(i).Text) = UCase(cMenu) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Records the clicked item's text and position before raising ContextClick, so handlers read
    ''' them through SelectedContextText and SelectedContextIndex.
    ''' </summary>
    Private Sub CMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim activeItem As MenuItem = CType(sender, MenuItem)
        ContextMenuText = activeItem.Text

        ContextMenuIndex = ContextMenu1.MenuItems.IndexOf(activeItem)

        RaiseEvent ContextClick(ContextMenuClick, Nothing)
    End Sub

    Public ReadOnly Property SelectedContextText() As String
        Get
            Return ContextMenuText
        End Get

    End Property

    ''' <summary>
    ''' The Integer index is returned converted to a string; it reads "0" until an item has been
    ''' clicked.
    ''' </summary>
    Public ReadOnly Property SelectedContextIndex() As String
        Get
            Return ContextMenuIndex
        End Get

    End Property

    Private Sub LV_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LV.ColumnClick
        '===============================
        ' Click on column header
        '===============================

        Dim oCHD As _ColHeader

        ' The cast needs each header to be a _ColHeader, as AddColumn creates; only columns added
        ' as sortable report the click, and the actual sort is left to the ColumnClick handler,
        ' e.g. by calling SortColumn with SelectedColumn.
        oCHD = LV.Columns.Item(e.Column)

        If oCHD.Sortierbar = True Then
            ColumnClicked = e.Column
            RaiseEvent ColumnClick(eventColumnClick, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Bound to ItemActivate rather than the control's DoubleClick, so the event follows the list's
    ''' item activation.
    ''' </summary>
    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.ItemActivate
        '===============================
        ' Abfangen Doppelclick
        '===============================

        RaiseEvent DoubleClick(eventDoubleClick, Nothing)
    End Sub
    Private Sub Lv_Focused(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.GotFocus
        '===============================
        ' Abfangen onFocused
        '===============================
        RaiseEvent Focused(eventFocused, Nothing)

    End Sub


    Private Sub LV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.SelectedIndexChanged
        '===============================
        ' Abfangen SelectedIndexChanged
        '===============================

        If Me.SelectedIndicesCount > 0 Then
            ' Only the first selected index is kept; when the selection becomes empty no event is
            ' raised and selecteditem keeps its previous value.
            selecteditem = Me.SelectedIndicesItem(0)
            RaiseEvent SelectionChanged(eventClickObject, Nothing)
        End If

    End Sub
    Private Sub LV_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.VisibleChanged
        ' LV's handle is made before its window shows (MultiSelect), so lay it out again to show the header.
        LV.BeginUpdate()
        LV.EndUpdate()
    End Sub
    ''' <summary>
    ''' Reads the whole file into memory as UTF-8; the first line fixes the column count and each
    ''' later line is split into that many fields. Lines must end in CR LF: fields are cut at the CR
    ''' and the character after it is skipped as the LF.
    ''' </summary>
    Public Sub LoadCSV(ByVal fileName As String, ByVal sep As Char, _
       ByVal headerExist As Boolean, ByVal createColumns As Boolean)

        CursorBusy(True)
        LV.BeginUpdate()

        Try
            Using sr As New StreamReader(fileName, System.Text.Encoding.UTF8)
                Dim ch() As Char
                Dim sb As New StringBuilder
                ch = New Char(4095) {}
                Dim end1 As Integer = 0
                Dim data As String
                Dim wordList As ArrayList
                Dim m As Integer
                Dim isnumber() As Boolean
                Dim nCol As Integer
                Dim words() As Object
                Dim itm As ListViewItem
                Dim i, j As Integer

                ' Reads in 4096-character blocks until the end of the stream, building the
                ' complete text in sb.
                While Not sr.EndOfStream
                    end1 = sr.Read(ch, 0, 4096)
                    sb.Append(ch, 0, end1)
                End While

                ' Makes the last row end with a line break so the parsers below always find a CR;
                ' an empty file has no last character and throws here, and the Finally block still
                ' runs.
                If sb.Chars(sb.Length - 1) <> ControlChars.Lf Then
                    ' End of last datarow
                    data = sb.ToString & vbNewLine

                Else
                    data = sb.ToString
                End If
                ' First pass splits only the first line into wordList and leaves end1 at the start
                ' of the second line; e.g. with sep ";" and data "a;b" CR LF "1;2" CR LF it yields
                ' "a" and "b" and stops with end1 = 5, on the "1".
                end1 = 0
                wordList = New ArrayList()
                Do While end1 < data.Length
                    ' Quoted field: search for the closing quote, skipping each doubled quote
                    ' pair; the field is stored with its doubled quotes left in.
                    If data.Chars(end1) = """"c Then
                        m = data.IndexOf("""", end1 + 1)
                        Do While m < data.Length AndAlso m > -1
                            If m = data.Length - 1 Then Exit Do
                            If data.Chars(m + 1) <> """"c Then Exit Do
                            m = data.IndexOf("""", m + 2)
                        Loop

                        wordList.Add(data.Substring(end1 + 1, m - end1 - 1))
                        ' Skips the closing quote and the separator after it; when a CR follows
                        ' instead, one more step skips the LF and the line is done.
                        end1 = m + 2
                        If data.Chars(m + 1) = ControlChars.Cr Then
                            end1 += 1
                            Exit Do
                        End If
                    Else
                        ' An unquoted field ends at whichever comes first, the next separator or
                        ' the CR; at the CR it is the line's last field and end1 jumps past CR LF.
                        m = data.IndexOf(sep, end1)

                        Dim r As Integer = data.IndexOf(ControlChars.Cr, end1)
                        If r < m OrElse m = -1 Then
                            wordList.Add(data.Substring(end1, r - end1))
                            end1 = r + 2
                            Exit Do
                        Else
                            wordList.Add(data.Substring(end1, m - end1))
                            end1 = m + 1
                        End If
                    End If
                Loop
                ' One flag per column; where a flag is True that column's cells are stored as
                ' Double, otherwise as strings.
                isnumber = New Boolean(wordList.Count - 1) {}
                nCol = wordList.Count
                words = New Object(nCol - 1) {}
                ' With a header, end1 stays past the first line, which becomes columns only when
                ' createColumns is True and is otherwise just skipped.
                If headerExist Then
                    If createColumns Then
                        For i = 0 To nCol - 1
                            AddColumn(wordList(i).ToString, -3, 0, False, "ntext")

                        Next i
                    End If
                Else
                    ' Without a header the first line is a data row
                    end1 = 0
                End If

                ' Stops once only the final LF is left; continuing the example, "1;2" is read as
                ' "1" (end1 7) and "2" (end1 9), the LF step makes end1 10, and 10 < 9 ends the
                ' loop.
                Do While end1 < data.Length - 1
                    For i = 0 To nCol - 2
                        If isnumber(i) Then
                            words(i) = Double.Parse(ReadWord(data, end1, sep))
                        Else
                            words(i) = ReadWord(data, end1, sep)
                        End If
                    Next
                    ' After the For loop i equals nCol - 1, so this reads the last field, which
                    ' ends at the CR instead of a separator.
                    If isnumber(i) Then
                        words(i) = Double.Parse(ReadWord(data, end1, ControlChars.Cr))
                    Else
                        words(i) = ReadWord(data, end1, ControlChars.Cr)
                    End If
                    ' ReadWord leaves end1 on the LF after the CR; this steps over it to the next
                    ' line.
                    end1 += 1
                    ' The first field becomes the row text and the rest subitems, so each row gets
                    ' nCol cells however many fields its line held.
                    itm = LV.Items.Add(New ListViewItem(words(0).ToString))
                    For j = 1 To nCol - 1
                        Call itm.SubItems.Add(words(j).ToString)
                    Next j
                Loop
            End Using


        Finally
            ' The list is redrawn and the cursor reset even when parsing throws; restriping below
            ' runs only after a successful load.
            LV.EndUpdate()
            CursorBusy(False)
        End Try

        Call AllesEinfaerben(Color1, Color2)
    End Sub

    ''' <summary>
    ''' Reads one field starting at i and moves i past it and its terminator. data is ByRef because
    ''' a quoted field has each doubled quote collapsed by removing one quote from data itself,
    ''' shifting later positions. A quoted field leaves i two past the closing quote; for an
    ''' unquoted one, if sep is not found the word stays "" and i does not move.
    ''' </summary>
    Private Function ReadWord(ByRef data As String, ByRef i As Integer, ByVal sep As Char) As String
        Dim word As String = ""

        If data.Chars(i) = """"c Then

            Dim j As Integer
            j = data.IndexOf("""", i + 1)
            Do While j < data.Length AndAlso j > -1
                If j = data.Length - 1 Then Exit Do
                If data.Chars(j + 1) <> """"c Then Exit Do
                data = data.Remove(j + 1, 1)
                j = data.IndexOf("""", j + 1)
            Loop
            If j > 0 Then
                word = data.Substring(i + 1, j - i - 1)
                i = j + 2
            End If
        Else
            Dim j As Integer = data.IndexOf(sep, i)
            If j > 0 Then
                word = data.Substring(i, j - i)
                i = j + 1
            End If
        End If
        Return word
    End Function


    ''' <summary>
    ''' Encodes one value for SaveCSV: a value containing a quote, CR, LF or sep is wrapped in
    ''' quotes with each inner quote doubled, and sep is always appended; e.g. a"b becomes "a""b"
    ''' followed by sep.
    ''' </summary>
    Private Function Word(ByVal Text As String, ByVal problemChars() As Char, _
       ByVal sep As Char) As String
        If Text.IndexOfAny(problemChars) > -1 Then
            Text = """" & Text & """"
            ' Searching from 1 skips the opening quote and the loop stops before the closing one;
            ' after each insert, i + 2 jumps past the new pair.
            Dim i As Integer = Text.IndexOf(""""c, 1)
            Do While i > -1 AndAlso i < Text.Length - 1
                Text = Text.Insert(i, """")
                i = Text.IndexOf("""", i + 2)
            Loop
        End If
        Return Text & sep

    End Function

    ''' <summary>
    ''' Writes header and rows as sep-separated lines ending in CR LF, the form LoadCSV parses,
    ''' built in one StringBuilder and written to the overwritten UTF-8 file in a single call. Each
    ''' row needs at least ColCount subitems.
    ''' </summary>
    Public Sub SaveCSV(ByVal fileName As String, ByVal sep As Char, ByVal includeHeader As Boolean)
        Dim nRows As Integer, nCol As Integer
        Dim i As Integer, j As Integer

        nRows = Me.RowCount
        nCol = Me.ColCount

        Dim sb As New StringBuilder()

        ' Characters that force a value into quotes; the separator is among them so it can appear
        ' inside a value.
        Dim problemChars As Char() = (""""c & Microsoft.VisualBasic.vbCr & vbLf + sep).ToCharArray()

        Using sw As New StreamWriter(fileName _
           , False, System.Text.Encoding.UTF8)
            For j = 0 To nCol - 1
                If includeHeader Then
                    sb.Append(Word(LV.Columns.Item(j).Text, problemChars, sep))
                End If
            Next j
            If includeHeader Then
                ' Replaces the separator Word appended after the last header cell with CR, then LF
                ' ends the line.
                sb(sb.Length - 1) = ControlChars.Cr
                sb.Append(ControlChars.Lf)
            End If

            For Each itm As ListViewItem In LV.Items
                For j = 0 To nCol - 1
                    sb.Append(Word(itm.SubItems(j).Text, problemChars, sep))
                Next
                ' Same line ending for each data row, so every line ends CR LF.
                sb(sb.Length - 1) = ControlChars.Cr
                sb.Append(ControlChars.Lf)
            Next
            sw.Write(sb)
        End Using 'sw
    End Sub 'Save

    ''' <summary>
    ''' Color.Empty, which is what Nothing becomes for a Color, leaves that color unchanged;
    ''' existing rows are not restriped here, only by later adds, removals, sorts and loads.
    ''' </summary>
    Public Sub SetRowColor(ByVal RowColor1 As Color, ByVal RowColor2 As Color)
        If RowColor1 <> Nothing Then Color1 = RowColor1
        If RowColor2 <> Nothing Then Color2 = RowColor2
    End Sub

    Public Sub AddColumn(ByVal Text As String, Optional ByVal ColumnWidth As Integer = -3, _
       Optional ByVal TextAlignment As Integer = 0, Optional ByVal ClickSort As Boolean = False, _
       Optional ByVal ColType As String = "ntext")


        '	TextAlignment:	0 = left, 1 = right, 2 = center
        'colType = nchar, nvarchar, filesize, datetime
        '		  datetime ist zur Zeit nur YYYY-MM-DD (mehr ist nicht nötig?)

        If TextAlignment = 0 Then
            ' TextAlignment values other than 0, 1 or 2 add no column at all; headers are built as
            ' _ColHeader so header clicks and sorting can read their sort flag and type.
            LV.Columns.Add(New _ColHeader(Text, ColumnWidth, HorizontalAlignment.Left, ClickSort, ColType))

        ElseIf TextAlignment = 1 Then
            LV.Columns.Add(New _ColHeader(Text, ColumnWidth, HorizontalAlignment.Right, ClickSort, ColType))

        ElseIf TextAlignment = 2 Then
            LV.Columns.Add(New _ColHeader(Text, ColumnWidth, HorizontalAlignment.Center, ClickSort, ColType))

        End If

    End Sub


    ''' <summary>
    ''' Colors only the new last row, relative to the row before it.
    ''' </summary>
    Public Sub AddItem(ByVal Item As ListViewItem)
        '	Item = Items

        LV.Items.Add(Item)

        Call ZeileEinfaerben()
    End Sub

    Public Sub AddRow(ByVal ParamArray Celle() As String)
        '===============================
        ' Add a new Row
        '	value = Items a Row
        '===============================

        Dim i As Integer = 0

        ' A call with no values adds nothing; otherwise the first value is the row text and the
        ' rest become subitems.
        If UBound(Celle) >= 0 Then
            LV.Items.Add(New ListViewItem(Celle))

            ZeileEinfaerben()
        End If

    End Sub


    Public Sub RemoveRow(ByVal Index As Integer)
        '===============================
        ' Remove a Row
        '	value = Row Number
        '===============================

        If Index >= 0 And Index < LV.Items.Count Then

            ' After removal selecteditem points at the row before the removed one, or 0, and every
            ' row is restriped because each later row changed parity.
            LV.Items.RemoveAt(Index)

            If Index > 0 Then
                selecteditem = Index - 1
            Else
                selecteditem = 0
            End If
            AllesEinfaerben(Color1, Color2)
        End If

    End Sub
    ''' <summary>
    ''' ListView.Clear removes the columns as well as the rows; RemoveAllRows keeps the columns.
    ''' </summary>
    Public Sub Clear()
        LV.Clear()
        selecteditem = 0
    End Sub

    Public Sub Refresh()
        LV.Refresh()
    End Sub

    Public Sub RemoveAllRows()
        '===============================
        ' Remove All Rows
        '===============================

        LV.Items.Clear()
        selecteditem = 0

    End Sub

    Public Sub RemoveCheckedRows()
        '===============================
        ' Remove checked Row(s)
        '===============================
        Dim i As Integer

        ' An empty list exits here before the loop, which would otherwise start at index -1.
        If LV.Items.Count = 0 Then Exit Sub

        ' Walks from the last row down so removing a row never shifts rows that are still to be
        ' checked.
        i = LV.Items.Count
        Do
            i = i - 1
            If LV.Items(i).Checked Then
                RemoveRow(i)
            End If
        Loop Until i = 0

        AllesEinfaerben(Color1, Color2)
    End Sub

    Public Sub ColWidthSet(ByVal ColName As String, ByVal ColWidth As Integer)
        LV.Columns.Item(Me.ColNumber(ColName)).Width = ColWidth

    End Sub

    Public Sub Focus()
        LV.Focus()
    End Sub

    ''' <summary>
    ''' Does nothing unless checkboxes are on and Index is a valid row.
    ''' </summary>
    Public Sub CheckRow(ByVal Index As Integer)

        If LV.CheckBoxes = True Then
            If Index >= 0 And Index < LV.Items.Count Then
                LV.Items(Index).Checked = True
            End If
        End If
    End Sub
    Public Sub UnCheckRow(ByVal Index As Integer)

        If LV.CheckBoxes = True Then
            If Index >= 0 And Index < LV.Items.Count Then
                LV.Items(Index).Checked = False
            End If
        End If
    End Sub

    Public Sub SelectAllRows()
        Dim i As Integer
        ' BeginUpdate and EndUpdate hold repainting until every row is set.
        LV.BeginUpdate()

        For i = 0 To LV.Items.Count - 1
            LV.Items(i).Selected = True
        Next

        LV.EndUpdate()
    End Sub
    Public Sub UnSelectAllRows()
        Dim i As Integer
        LV.BeginUpdate()

        For i = 0 To LV.Items.Count - 1
            LV.Items(i).Selected = False
        Next

        LV.EndUpdate()
    End Sub

    Public Sub CheckAllRows()
        Call CheckUnCheckRow(True)
    End Sub
    Public Sub UnCheckAllRows()
        Call CheckUnCheckRow(False)
    End Sub

    Private Sub CheckUnCheckRow(ByVal check As Boolean)
        Dim i As Integer

        ' Like CheckRow, this does nothing while CheckBoxes is off.
        If LV.CheckBoxes = True Then
            For i = 0 To LV.Items.Count - 1
                LV.Items(i).Checked = check
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives the row the image with the same number as the row, e.g. row 3 shows image 3 of the
    ''' current image list.
    ''' </summary>
    Public Sub ImageIndex(ByVal Index As Integer)

        Dim zeile As ListViewItem

        zeile = LV.Items(Index)
        zeile.ImageIndex = Index
    End Sub


    '#######################################
    '############# Table - Sort ############
    '#######################################

    '-------------------------------------------
    ' Sortierung
    ' Aufruf: ColName mit " ASC" oder " DESC"
    ' z.B. : Listview1.TableSort(Name & " DESC")
    '-------------------------------------------

    Public Sub TableSort(ByVal ColName As String)
        Dim split() As String

        Dim b As Boolean
        Dim CName As String

        ' Expects "name ASC" or "name DESC" with one space, so column names containing spaces
        ' can't be used and a missing order word throws at split(1); only the exact,
        ' case-sensitive "ASC" sorts ascending. An unknown name gives -1, which SortColumn
        ' ignores.
        split = ColName.Split(" ")

        CName = split(0)
        If split(1) = "ASC" Then
            b = True
        Else
            b = False
        End If

        SortColumn(ColNumber(CName), b)
    End Sub


    '############################################
    '-------- Row-Selection ----------------
    '############################################
    Public Sub SelectRow(ByVal Row As Integer)
        Dim newSelIndex As Integer = 0

        newSelIndex = Row

        ' Rows past the end are clamped to the last row, e.g. 12 with 5 rows selects row 4; a
        ' negative row or an empty list selects nothing, yet the value is still stored in
        ' selecteditem below.
        If newSelIndex >= 0 AndAlso LV.Items.Count > 0 Then

            If newSelIndex >= LV.Items.Count Then
                newSelIndex = LV.Items.Count - 1
            End If

            ' Deselect the previously focused item, where it is a row.
            If selecteditem >= 0 AndAlso selecteditem < LV.Items.Count Then LV.Items.Item(selecteditem).Selected = False

            ' Select the current item.
            LV.Items.Item(newSelIndex).Selected = True

            ' Scrolls the list so the newly selected row is on screen.
            LV.EnsureVisible(newSelIndex)

        End If

        selecteditem = newSelIndex
        Me.Focus()

    End Sub

    ''' <summary>
    ''' Shows DLLVersion in an information message box.
    ''' </summary>
    Public Sub About()
        MsgBox("Version: " & DLLVersion() & vbCr & "(Freeware-Version)" & vbCr & _
           vbCr & "Control für Basic4ppc" & vbCr & "(www.basic4ppc.com)" & vbCr & vbCr & _
           "Copyright © Velviro 2007-2008" & vbCr & "author@mail.example", _
           MsgBoxStyle.Information, "ListView")

    End Sub

    Public Sub MoveSelectedRow(Optional ByVal Down As Boolean = False)
        '===========================
        'Versetzen der Row mit Focus
        'Down = true    ...moves the focused row down
        'Down = false   ...moves the focused row up
        '===========================
        Dim itm As ListViewItem
        Dim backColor1, backColor2 As System.Drawing.Color
        Dim i, iselected As Integer

        ' Each selected row swaps with its neighbour, and the block moves only if it is not
        ' already at the end in that direction; the two positions' back colors are put back after
        ' each swap, so the stripes stay tied to positions rather than rows.
        If Me.SelectedIndicesCount > 0 Then
            LV.BeginUpdate()

            If Down = True Then
                ' Walks selected rows from the bottom up so each moves into a slot already vacated
                ' below it, e.g. moving rows 2 and 3 down swaps 3 with 4 first, then 2 with 3.
                If Me.SelectedIndicesItem(Me.SelectedIndicesCount - 1) < (LV.Items.Count - 1) Then
                    For i = (Me.SelectedIndicesCount - 1) To 0 Step -1
                        iselected = Me.SelectedIndicesItem(i)
                        itm = LV.Items.Item(iselected + 1)
                        backColor1 = itm.BackColor
                        backColor2 = LV.Items.Item(iselected).BackColor

                        ' The moving row goes in as a clone because the original item still sits
                        ' in the list at iselected until the next line replaces it.
                        LV.Items.Item(iselected + 1) = LV.Items.Item(iselected).Clone()
                        LV.Items.Item(iselected) = itm

                        LV.Items.Item(iselected + 1).Selected = True
                        LV.Items.Item(iselected + 1).BackColor = backColor1
                        LV.Items.Item(iselected).BackColor = backColor2
                    Next
                End If

            Else

                ' Upward moves start from the top selected row, for the same reason as the
                ' downward order.
                If Me.SelectedIndicesItem(0) > 0 Then

                    For i = 0 To Me.SelectedIndicesCount - 1
                        iselected = Me.SelectedIndicesItem(i)
                        itm = LV.Items.Item(iselected - 1)
                        backColor1 = itm.BackColor
                        backColor2 = LV.Items.Item(iselected).BackColor

                        LV.Items.Item(iselected - 1) = LV.Items.Item(iselected).Clone()
                        LV.Items.Item(iselected) = itm

                        ' Deselects the row that moved down into the old slot, so only the moved
                        ' rows stay selected.
                        LV.Items.Item(iselected).Selected = False
                        LV.Items.Item(iselected - 1).Selected = True
                        LV.Items.Item(iselected - 1).BackColor = backColor1
                        LV.Items.Item(iselected).BackColor = backColor2
                    Next i
                End If

            End If

            LV.EndUpdate()
            LV.Focus()
        End If
    End Sub

    Public Sub DuplicateSelectedRow()
        '===============================
        ' Make a copy of selected Row(s)
        '===============================

        Dim itm As ListViewItem
        Dim i, iselected As Integer

        If Me.SelectedIndicesCount > 0 Then
            LV.BeginUpdate()

            For i = 0 To Me.SelectedIndicesCount - 1
                iselected = Me.SelectedIndicesItem(i)
                ' Copies are appended at the end: a blank item is added first and then replaced by
                ' a clone of the selected row, and each new last row gets its stripe color.
                itm = New ListViewItem()
                LV.Items.Add(itm)
                LV.Items.Item(LV.Items.Count - 1) = LV.Items.Item(iselected).Clone()
                ZeileEinfaerben()
            Next i

            LV.EndUpdate()
            LV.Focus()
        End If
    End Sub

    Public Function CutSelectedRow() As Integer
        '===============================
        ' Cut selected Row(s)
        '   Remove + store to itemBuffer
        '===============================

        Dim i, iselected, icut As Integer

        If Me.SelectedIndicesCount > 0 Then

            ' The buffer replaces any earlier cut or copy. Reading from the last selected index
            ' means each RemoveRow drops only rows after those still to be read, so
            ' SelectedIndicesItem(i) stays valid and the buffer keeps selection order; the return
            ' value is the number of rows cut, 0 with no selection.
            ReDim itemBuffer(Me.SelectedIndicesCount - 1)
            For i = (Me.SelectedIndicesCount - 1) To 0 Step -1
                iselected = Me.SelectedIndicesItem(i)

                itemBuffer(i) = New ListViewItem

                itemBuffer(i) = LV.Items.Item(iselected).Clone()

                RemoveRow(iselected)
                icut += 1

            Next i
        End If

        Return icut
    End Function

    Public Function CopySelectedRow() As Integer
        '===============================
        ' Copy selected Row(s)
        '   Store Selection to itemBuffer
        '===============================

        Dim i, iselected As Integer

        If Me.SelectedIndicesCount > 0 Then
            ReDim itemBuffer(Me.SelectedIndicesCount - 1)

            For i = 0 To (Me.SelectedIndicesCount - 1)
                iselected = Me.SelectedIndicesItem(i)

                itemBuffer(i) = New ListViewItem()

                itemBuffer(i) = LV.Items.Item(iselected).Clone()

            Next i
        End If

        ' After the For loop i equals the selection count, e.g. 3 for three selected rows; with no
        ' selection it stays 0.
        Return i
    End Function

    Public Sub PasteSelectedRow()
        '===============================
        ' Paste Cut/Copy-Row(s)
        '   Insert itemBuffer to Listview
        '===============================

        Dim itemPaste As ListViewItem

        ' Buffered clones are appended at the end in buffer order and striped one by one; the
        ' buffer is then emptied, so a second paste adds nothing until the next cut or copy.
        If UBound(itemBuffer) >= 0 Then

            For Each itemPaste In itemBuffer
                LV.Items.Add(itemPaste)
                ZeileEinfaerben()
            Next

            ReDim itemBuffer(-1)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Release the Listview; it will clean up.
        If Not (LV Is Nothing) Then
            LV.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Pairs a row with the column index to sort on, so the comparer can reach the cell text.
    ''' </summary>
    Private Class _SortWrapper
        ' Allows any column of a ListView to be sorted
        Friend sortItem As ListViewItem
        Friend sortColumn As Integer

        Private ReadOnly Property Text() As String
            Get
                Return sortItem.SubItems(sortColumn).Text
            End Get
        End Property 'Text


        Public Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)
            sortItem = Item
            sortColumn = iColumn
        End Sub 'New

        Public Class _SortComparer
            Implements IComparer
            ' Compares two sort wrappers using the specified column type
            ' and sort order.
            Private ascending As Boolean
            ''' <summary>
            ''' Sort direction and column type come from the clicked header when SortColumn builds
            ''' the comparer.
            ''' </summary>
            Private ColType As String

            Public Sub New(ByVal asc As Boolean, ByVal ColType As String)
                ascending = asc
                Me.ColType = ColType
            End Sub 'New

            ''' <summary>
            ''' A cell that cannot be read as a date or number, an empty one included, sorts before
            ''' every date or number. Any other exception while converting is swallowed, and
            ''' compResult stays 0. The result is multiplied by -1 for descending order.
            ''' </summary>
            Private Function Compare(ByVal x As Object, _
                   ByVal y As Object) As Integer _
                   Implements IComparer.Compare
                Dim compResult As Integer
                Dim item1 As _SortWrapper
                Dim item2 As _SortWrapper
                Dim text1 As String
                Dim text2 As String
                Dim tmpDouble1, tmpDouble2 As Double

                Dim intResult As Integer = 0

                Dim concol As ColumnType


                concol = New ColumnType
                item1 = CType(x, _SortWrapper)
                ' A row with fewer subitems than the sort column compares as "".
                text1 = If(item1.sortColumn < item1.sortItem.SubItems.Count, item1.sortItem.SubItems(item1.sortColumn).Text, "")

                item2 = CType(y, _SortWrapper)
                text2 = If(item2.sortColumn < item2.sortItem.SubItems.Count, item2.sortItem.SubItems(item2.sortColumn).Text, "")


                Try
                    Select Case ColType
                        ' ColType arrives lowercased from _ColHeader; the "nchar" and "nvarchar"
                        ' literals take the same culture-sensitive string comparison as text
                        ' columns.
                        Case concol.cDateTime
                            compResult = (If(IsDate(text1), CDate(text1), Date.MinValue).CompareTo(If(IsDate(text2), CDate(text2), Date.MinValue))) * _
                               IIf(ascending, 1, -1)

                        Case concol.NText, _
                           "nchar", _
                           "nvarchar"
                            compResult = text1.CompareTo(text2) * _
                               IIf(ascending, 1, -1)

                        ' Units are decimal: "2K" is 2000 and "1M" is 1000000, so "2K" sorts
                        ' before "1M"; a value whose last letter is none of B, K, M or G leaves
                        ' its number at 0.
                        Case concol.Filesize

                            Dim lSize1 As String
                            Dim lSize2 As String

                            lSize1 = text1.ToUpper
                            lSize2 = text2.ToUpper

                            Select Case Right(lSize1, 1)
                                Case "B"
                                    tmpDouble1 = CDbl(lSize1.Replace("B", ""))
                                Case "K"
                                    tmpDouble1 = CDbl(lSize1.Replace("K", "")) * 1000
                                Case "M"
                                    tmpDouble1 = CDbl(lSize1.Replace("M", "")) * 1000000
                                Case "G"
                                    tmpDouble1 = CDbl(lSize1.Replace("G", "")) * 1000000000
                            End Select
                            Select Case Right(lSize2, 1)
                                Case "B"
                                    tmpDouble2 = CDbl(lSize2.Replace("B", ""))
                                Case "K"
                                    tmpDouble2 = CDbl(lSize2.Replace("K", "")) * 1000
                                Case "M"
                                    tmpDouble2 = CDbl(lSize2.Replace("M", "")) * 1000000
                                Case "G"
                                    tmpDouble2 = CDbl(lSize2.Replace("G", "")) * 1000000000
                            End Select
                            If tmpDouble1 > tmpDouble2 Then
                                intResult = 1
                            ElseIf tmpDouble1 < tmpDouble2 Then
                                intResult = -1
                            End If
                            compResult = intResult * _
                               IIf(ascending, 1, -1)

                        ' Any type not matched above sorts numerically, so "10" comes after "9",
                        ' unlike in the text branch.
                        Case Else
                            tmpDouble1 = If(IsNumeric(text1), CDbl(text1), Double.NegativeInfinity)
                            tmpDouble2 = If(IsNumeric(text2), CDbl(text2), Double.NegativeInfinity)

                            If tmpDouble1 > tmpDouble2 Then
                                intResult = 1
                            ElseIf tmpDouble1 < tmpDouble2 Then
                                intResult = -1
                            End If
                            compResult = intResult * _
                               IIf(ascending, 1, -1)

                    End Select

                Catch exError As Exception
                End Try
                Return compResult
            End Function   'Compare
        End Class '_SortComparer
    End Class '_SortWrapper

    ''' <summary>
    ''' Column header carrying sort settings: Sortierbar decides whether clicks are reported,
    ''' ascending holds the direction SortColumn last used, and ColType and MaxLengh come from the
    ''' type string.
    ''' </summary>
    Private Class _ColHeader
        Inherits ColumnHeader

        Public ascending As Boolean
        Public ColType As String
        Public MaxLengh As Integer
        Public Sortierbar As Boolean

        Public Sub New(ByVal headerText As String, ByVal headerWidth As Integer, ByVal align As HorizontalAlignment, _
           ByVal Sortierbar As Boolean, ByVal Columntype As String)
            Me.Text = headerText
            Me.Width = headerWidth
            Me.TextAlign = align
            ' ascending starts as the Sortierbar value until SortColumn overwrites it.
            Me.ascending = Sortierbar
            Me.Sortierbar = Sortierbar

            ' A type with a length such as "nvarchar(50)" splits into ColType "nvarchar" and
            ' MaxLengh 50; without parentheses MaxLengh is 0.
            If InStr(Columntype, "(") Then
                Dim s() As String
                s = Columntype.Split("(")
                ColType = s(0).ToLower
                MaxLengh = CInt(s(1).Replace(")", ""))
            Else
                ColType = Columntype.ToLower
                MaxLengh = 0
            End If
        End Sub
    End Class

    Public Sub SortColumn(ByVal Column As Integer, ByVal Ascending As Boolean)
        ' This subroutine sorts items based on the
        ' list view column that was clicked.
        Dim currentHeader As _ColHeader
        Dim x As Integer, y As Integer

        ' An invalid column index, or a header that is not a _ColHeader, makes this throw, and the
        ' sort is skipped without notice.
        Try
            currentHeader = LV.Columns(Column)

            currentHeader.ascending = Ascending

        Catch exError As Exception
            Return
        End Try

        y = LV.Items.Count
        CursorBusy(True)

        LV.BeginUpdate()

        ' The same item objects are wrapped, sorted and re-added after Clear, so tags, checks and
        ' subitems travel with their rows; ArrayList.Sort is not stable, so rows with equal keys
        ' may change order.
        Dim arrWrap As New ArrayList
        For x = 0 To y - 1
            arrWrap.Add(New _SortWrapper(LV.Items(x), Column))
        Next
        arrWrap.Sort(0, arrWrap.Count, _
           New _SortWrapper._SortComparer(currentHeader.ascending, currentHeader.ColType))

        LV.Items.Clear()

        For x = 0 To y - 1
            LV.Items.Add(CType(arrWrap.Item(x), _SortWrapper).sortItem)
        Next

        LV.EndUpdate()

        ' Restriping is skipped only when both stripe colors are White.
        If Not (Color1 = Color2) Or _
           Not (Color1 = Color.White And Color2 = Color.White) Then
            Call AllesEinfaerben(Color1, Color2)
        End If
        CursorBusy(False)

        ' selecteditem keeps its index, which after sorting may belong to a different row.
        If selecteditem > 0 Then
            selecteditem = selecteditem
        Else
            selecteditem = 0
        End If
    End Sub

    ''' <summary>
    ''' Lets callers batch many AddRow calls without repainting; each call must be paired with
    ''' EndUpdate.
    ''' </summary>
    Public Sub BeginUpdate()
        LV.BeginUpdate()
    End Sub
    Public Sub EndUpdate()
        LV.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sets the application wait cursor; LoadCSV and SortColumn pair it with CursorBusy(False).
    ''' </summary>
    Private Sub CursorBusy(ByVal Start As Boolean)

        If Start = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Restripes every row: with switchColor starting False, row 0 gets Farbe2, row 1 Farbe1, row 2
    ''' Farbe2 and so on. With GridLines on both arguments are ignored and each row takes the
    ''' control's BackColor.
    ''' </summary>
    Private Sub AllesEinfaerben(ByVal Farbe1 As Color, ByVal Farbe2 As Color)

        Dim switchColor As Boolean
        Dim item As ListViewItem = New ListViewItem()
        Dim FBack1, FBack2 As Color

        If Me.GridLines Then
            FBack1 = Me.BackColor
            FBack2 = Me.BackColor
        Else
            FBack1 = Farbe1
            FBack2 = Farbe2
        End If

        For Each item In LV.Items
            If switchColor Then
                item.BackColor = FBack1
                switchColor = False
            Else
                item.BackColor = FBack2
                switchColor = True
            End If

        Next
    End Sub

    ''' <summary>
    ''' Colors only the last row: Color2 when the row before it has Color1, else Color1, so a lone
    ''' first row gets Color1. It must be called with at least one row present.
    ''' </summary>
    Private Sub ZeileEinfaerben()
        Dim lastlineColor, newColor As Color

        If LV.Items.Count > 1 Then
            lastlineColor = LV.Items.Item(LV.Items.Count - 2).BackColor
        End If

        newColor = Color1
        If lastlineColor = Color1 Then newColor = Color2
        If Me.GridLines Then newColor = Me.BackColor

        LV.Items.Item(LV.Items.Count - 1).BackColor = newColor
    End Sub

    ''' <summary>
    ''' Reads the current extended style and writes it back with only the given bit set or cleared,
    ''' leaving the other extended flags as they were; LV.Handle creates the window handle if it
    ''' does not exist yet.
    ''' </summary>
    Private Sub SetStyle(ByVal style As Int32, ByVal enable As Boolean)

        ' Retrieve the current ListView style.
        Dim ovrStyle As Int32 = SendMessage(LV.Handle, _
            LVM_GETEXTENDEDLISTVIEWSTYLE, 0, 0)

        If enable Then
            ' Enable the indicated style.
            SendMessage(LV.Handle, LVM_SETEXTENDEDLISTVIEWSTYLE, 0, ovrStyle Or style)
        Else
            ' Disable the indicated style.
            SendMessage(LV.Handle, LVM_SETEXTENDEDLISTVIEWSTYLE, 0, ovrStyle And Not style)
        End If

    End Sub

    Public Property GridLines() As Boolean
        Get
            Return Me.m_gridLines
        End Get
        Set(ByVal Value As Boolean)
            Me.m_gridLines = Value
            SetStyle(LVS_EX_GRIDLINES, m_gridLines)
            ' With gridlines on, rows take the control background so stripes and lines don't mix;
            ' turning them off restores the Color1 and Color2 stripes.
            If m_gridLines Then
                Call AllesEinfaerben(Me.BackColor, Me.BackColor)
            Else
                Call AllesEinfaerben(Color1, Color2)
            End If
        End Set
    End Property


    Public Function ItemTagGet(ByVal index As Integer) As String
        Return CType(LV.Items.Item(index).Tag, String)
    End Function
    Public Sub ItemTagSet(ByVal Value As String, ByVal index As Integer)
        LV.Items.Item(index).Tag = Value
    End Sub
    ''' <summary>
    ''' Default property, so wrapper(3) reads or writes row 3's Tag as a string, the same as
    ''' ItemTagGet and ItemTagSet.
    ''' </summary>
    Default Public Property Tag(ByVal index As Integer) As String
        Get
            Return CType(LV.Items.Item(index).Tag, String)
        End Get
        Set(ByVal Value As String)
            LV.Items.Item(index).Tag = Value

        End Set
    End Property

    '-------------------------------------
    ' Listview-General-Properties
    '-------------------------------------

    '   Dock Provides
    Public Property Dock() As DockStyle
        Get
            Return LV.Dock
        End Get
        Set(ByVal Value As DockStyle)
            LV.Dock = Value
        End Set
    End Property

    '   MultiSelect Provides 
    Public Property MultiSelect() As Boolean
        Get
            Return LV.MultiSelect
        End Get
        Set(ByVal Value As Boolean)
            ' Sets the managed property, then edits the native style: GetWindowLong reads the
            ' current style bits and SetWindowLong writes them back with only the single-selection
            ' bit changed.
            Dim hWnd As IntPtr
            Dim ovrStyle As Int32
            LV.MultiSelect = Value
            hWnd = LV.Handle

            ovrStyle = GetWindowLong(hWnd, GWL_STYLE)
            ' The single-selection bit is cleared for multi-selection and set for single selection.
            SetWindowLong(hWnd, GWL_STYLE, If(Value, ovrStyle And Not LVS_SINGLESEL, ovrStyle Or LVS_SINGLESEL))
        End Set
    End Property

    Public ReadOnly Property Columns(ByVal Index As Integer) As ColumnHeader
        Get
            ' Headers added through AddColumn come back as _ColHeader instances behind this
            ' ColumnHeader type.
            Return LV.Columns(Index)
        End Get
    End Property

    Public ReadOnly Property ColCount() As Integer
        Get
            Return LV.Columns.Count
        End Get

    End Property

    Public Property Left() As Integer
        Get
            Return LV.Left
        End Get
        Set(ByVal Value As Integer)
            LV.Left = Value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return LV.Top
        End Get
        Set(ByVal Value As Integer)
            LV.Top = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return LV.Width
        End Get
        Set(ByVal Value As Integer)
            LV.Width = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return LV.Height
        End Get
        Set(ByVal Value As Integer)
            LV.Height = Value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return LV.Enabled
        End Get
        Set(ByVal Value As Boolean)
            LV.Enabled = Value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return LV.Visible
        End Get
        Set(ByVal Value As Boolean)
            LV.Visible = Value
        End Set
    End Property

    Public Property FullRowSelect() As Boolean
        Get
            Return LV.FullRowSelect
        End Get
        Set(ByVal Value As Boolean)
            LV.FullRowSelect = Value
        End Set
    End Property

    Public Property View() As View
        Get
            Return LV.View
        End Get
        Set(ByVal Value As View)
            LV.View = Value
            ' Color1 and Color2 are kept, so switching back to Details or SmallIcon brings the
            ' stripes back.
            If Value = View.List Or Value = View.LargeIcon Then
                'Spaltengrenzen ausblenden
                AllesEinfaerben(Color.White, Color.White)
            Else
                AllesEinfaerben(Color1, Color2)
            End If

        End Set
    End Property

    Public Property BackColor() As Color
        Get
            Return LV.BackColor
        End Get
        Set(ByVal Value As Color)
            LV.BackColor = Value
        End Set
    End Property

    Public Property FontColor() As Color
        Get
            Return LV.ForeColor
        End Get
        Set(ByVal Value As Color)
            LV.ForeColor = Value
        End Set
    End Property
    Public Property FontSize() As Integer
        '==================
        'Zeichengr. in Punkt
        '==================
        Get
            ' Font size is a Single, so the getter rounds it to an Integer.
            Return LV.Font.Size
        End Get
        Set(ByVal Value As Integer)
            ' Clamps to at least 1 point; the new font always has Regular style, dropping bold or
            ' italic.
            If Value < 1 Then Value = 1
            LV.Font = New Font(LV.Font.Name, Value, FontStyle.Regular)
        End Set
    End Property

    '   CheckBoxes Provides 
    Public Property CheckBoxes() As Boolean
        Get
            Return LV.CheckBoxes
        End Get
        Set(ByVal Value As Boolean)
            LV.CheckBoxes = Value
            ' Refresh repaints so the checkboxes appear or vanish at once.
            LV.Refresh()
        End Set
    End Property
    '   ImageListLarge Provides 
    Public Property ImageListLarge() As ImageList
        Get
            Return LV.LargeImageList
        End Get
        Set(ByVal Value As ImageList)
            LV.LargeImageList = Value
        End Set
    End Property
    '   ImageListSmall Provides 
    Public Property ImageListSmall() As ImageList
        Get
            Return LV.SmallImageList
        End Get
        Set(ByVal Value As ImageList)
            LV.SmallImageList = Value
        End Set
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return LV.Items.Count
        End Get

    End Property

    ''' <summary>
    ''' Keeps its last value when the selection becomes empty.
    ''' </summary>
    Public ReadOnly Property SelectedRow() As Integer
        Get
            '' 0-based index of selected row
            Return selecteditem

        End Get
    End Property
    ''' <summary>
    ''' 0 until a sortable header has been clicked.
    ''' </summary>
    Public ReadOnly Property SelectedColumn() As Integer
        Get
            '' 0-based index of selected column
            Return ColumnClicked
        End Get
    End Property

    ''' <summary>
    ''' Raw access to the inner ListView; changes made through it skip this wrapper's restriping and
    ''' selecteditem tracking.
    ''' </summary>
    Public ReadOnly Property ControlRef() As System.Windows.Forms.ListView
        Get
            'Reference to Control
            Return LV

        End Get
    End Property

End Class
