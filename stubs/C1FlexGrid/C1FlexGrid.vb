' Stand-in for ComponentOne's C1FlexGrid: a small drawn grid, written from BackupUtility's calls.
Imports System.ComponentModel

''' <summary>
''' What the grid does with Enter on its own (the KeyDown event is raised first either way).
''' </summary>
Public Enum KeyActionEnum
    ''' <summary>
    ''' C1FlexGrid's KeyActionEnum has further members such as MoveAcross; this stub has only these
    ''' two.
    ''' </summary>
    None = 0
    MoveDown = 1
End Enum

''' <summary>
''' A grid of cells whose row 0 is the header row showing the column captions. Typing or F2 edits
''' the current cell in a text box, or in a list when its column has a ComboList; Enter, F2 and
''' Delete pressed in the editor end the edit and then reach the grid's KeyDown as well.
''' </summary>
Public Class C1FlexGrid
    Inherits Control
    Implements ISupportInitialize

    Private ReadOnly __lstCells As New List(Of List(Of Object))
    Private ReadOnly __objRows As RowCollection
    Private ReadOnly __objCols As ColumnCollection
    Private __intRow As Integer = -1
    Private __intCol As Integer = -1
    Private __intTopRow As Integer = 1
    Private __intEditCol As Integer = -1
    Private WithEvents __txtEditor As New TextBox With {.Visible = False, .BorderStyle = BorderStyle.None}
    Private WithEvents __cmbEditor As New ComboBox With {.Visible = False, .DropDownStyle = ComboBoxStyle.DropDownList}

    ''' <summary>
    ''' Stored but never read in this stub; in C1FlexGrid, True lets the Delete key remove the
    ''' selected rows.
    ''' </summary>
    Public Property AllowDelete As Boolean
    Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
    ''' <summary>Kept as set: this grid takes its columns from Cols and its looks from the control.</summary>
    Public Property ColumnInfo As String = ""
    ''' <summary>Kept as set, like ColumnInfo.</summary>
    Public Property StyleInfo As String = ""

    Public Sub New()
        __objRows = New RowCollection(Me)
        __objCols = New ColumnCollection(Me)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        Controls.Add(__txtEditor)
        Controls.Add(__cmbEditor)
        __objRows.Count = 1
    End Sub

    Public ReadOnly Property Rows As RowCollection
        Get
            Return __objRows
        End Get
    End Property

    Public ReadOnly Property Cols As ColumnCollection
        Get
            Return __objCols
        End Get
    End Property

    ''' <summary>The current row; -1 for none.</summary>
    Public Property Row As Integer
        Get
            Return __intRow
        End Get
        Set(value As Integer)
            If value < -1 OrElse value >= __lstCells.Count Then Throw New ArgumentOutOfRangeException("Row")
            __FinishEditing(True)
            ' Moving the current cell raises no BeforeRowColChange or AfterRowColChange event
            ' here, unlike C1FlexGrid.
            __intRow = value
            If __intRow > 0 AndAlso __intRow < __intTopRow Then __intTopRow = __intRow
            While __intRow > 0 AndAlso __intRow >= __intTopRow + __VisibleRows() AndAlso __intTopRow < __intRow
                __intTopRow += 1
            End While
            Invalidate()
        End Set
    End Property

    ''' <summary>The current column; -1 for none.</summary>
    Public Property Col As Integer
        Get
            Return __intCol
        End Get
        Set(value As Integer)
            If value < -1 OrElse value >= __objCols.Count Then Throw New ArgumentOutOfRangeException("Col")
            __FinishEditing(True)
            __intCol = value
            Invalidate()
        End Set
    End Property

    ''' <summary>A cell by row and column name; row 0 holds the captions.</summary>
    Default Public Property Item(row As Integer, colName As String) As Object
        Get
            Return Item(row, __ColumnIndex(colName))
        End Get
        Set(value As Object)
            Item(row, __ColumnIndex(colName)) = value
        End Set
    End Property

    ''' <summary>
    ''' Column 0 is an ordinary data column here. In C1FlexGrid the default Cols.Fixed of 1 makes
    ''' column 0 a header column, but this stub has no fixed columns.
    ''' </summary>
    Default Public Property Item(row As Integer, col As Integer) As Object
        Get
            If row = 0 Then Return __objCols(col).Caption
            Return __lstCells(row)(col)
        End Get
        Set(value As Object)
            If row = 0 Then
                __objCols(col).Caption = CStr(value)
            Else
                __lstCells(row)(col) = value
            End If
            Invalidate()
        End Set
    End Property

    Private Function __ColumnIndex(colName As String) As Integer
        Dim objColumn As Column = __objCols(colName)
        If objColumn Is Nothing Then Throw New ArgumentException("No column named " & colName, "colName")
        Return objColumn.Index
    End Function

#Region "Rows and columns"

    Friend Sub SetRowCount(value As Integer)
        If value < 1 Then Throw New ArgumentOutOfRangeException("Count")
        __FinishEditing(True)
        While __lstCells.Count > value
            __lstCells.RemoveAt(__lstCells.Count - 1)
        End While
        While __lstCells.Count < value
            __lstCells.Add(New List(Of Object)(New Object(__objCols.Count - 1) {}))
        End While
        __FixCurrentCell()
    End Sub

    Friend Sub RemoveRow(index As Integer)
        If index < 1 OrElse index >= __lstCells.Count Then Throw New ArgumentOutOfRangeException("index")
        __FinishEditing(True)
        __lstCells.RemoveAt(index)
        __FixCurrentCell()
    End Sub

    Friend Sub SetColCount(value As Integer)
        __FinishEditing(True)
        For Each lstRow As List(Of Object) In __lstCells
            While lstRow.Count > value
                lstRow.RemoveAt(lstRow.Count - 1)
            End While
            While lstRow.Count < value
                lstRow.Add(Nothing)
            End While
        Next
        __FixCurrentCell()
    End Sub

    ''' <summary>Keeps the current cell inside the grid, on the first data cell when there was none.</summary>
    Private Sub __FixCurrentCell()
        __intRow = If(__lstCells.Count > 1, Math.Min(Math.Max(__intRow, 1), __lstCells.Count - 1), -1)
        __intCol = If(__objCols.Count > 0, Math.Min(Math.Max(__intCol, 0), __objCols.Count - 1), -1)
        __intTopRow = Math.Max(1, Math.Min(__intTopRow, __lstCells.Count - 1))
        Invalidate()
    End Sub

    Friend ReadOnly Property RowCount As Integer
        Get
            Return __lstCells.Count
        End Get
    End Property

#End Region

#Region "Drawing"

    ''' <summary>
    ''' Unlike C1FlexGrid, this grid draws no scroll bars. Rows beyond the window are reached only
    ''' by the mouse wheel or by moving the current row, which shifts __intTopRow.
    ''' </summary>
    Private Function __VisibleRows() As Integer
        Return Math.Max(1, ClientSize.Height \ __objRows.DefaultSize - 1)
    End Function

    ''' <summary>The cell's rectangle on screen; empty when the row is scrolled out of view.</summary>
    Private Function __CellBounds(row As Integer, col As Integer) As Rectangle
        Dim intX As Integer = 0
        For i As Integer = 0 To col - 1
            intX += __objCols(i).Width
        Next
        Dim intLine As Integer = If(row = 0, 0, row - __intTopRow + 1)
        If row > 0 AndAlso (row < __intTopRow OrElse intLine > __VisibleRows()) Then Return Rectangle.Empty
        Return New Rectangle(intX, intLine * __objRows.DefaultSize, __objCols(col).Width, __objRows.DefaultSize)
    End Function

    Private Sub __HitTest(pt As Point, ByRef row As Integer, ByRef col As Integer)
        row = -1 : col = -1
        For r As Integer = 0 To __lstCells.Count - 1
            For c As Integer = 0 To __objCols.Count - 1
                If __CellBounds(r, c).Contains(pt) Then row = r : col = c : Return
            Next
        Next
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.Clear(BackColor)
        For r As Integer = 0 To __lstCells.Count - 1
            For c As Integer = 0 To __objCols.Count - 1
                Dim rect As Rectangle = __CellBounds(r, c)
                If rect.IsEmpty Then Continue For
                Dim clrBack As Color = BackColor, clrFore As Color = ForeColor
                If r = 0 Then
                    clrBack = SystemColors.Control
                ElseIf r = __intRow AndAlso c = __intCol Then
                    clrBack = SystemColors.Highlight : clrFore = SystemColors.HighlightText
                End If
                Using br As New SolidBrush(clrBack)
                    g.FillRectangle(br, rect)
                End Using
                g.DrawRectangle(SystemPens.ControlDark, rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
                TextRenderer.DrawText(g, Convert.ToString(Item(r, c)), Font, rect, clrFore, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            Next
        Next
    End Sub

#End Region

#Region "Keys, mouse and editing"

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.Enter, Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Escape
                Return True
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function

    ''' <summary>
    ''' Raises KeyDown first (taking the focus back, as Windows does, when a handler's dialog took
    ''' it); what the handlers leave unhandled moves or edits.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        Dim blnFocused As Boolean = Focused
        MyBase.OnKeyDown(e)
        If blnFocused AndAlso Not Focused AndAlso __intEditCol < 0 AndAlso Visible Then Focus()
        If e.Handled OrElse __intRow < 1 OrElse __intCol < 0 Then Return
        Select Case e.KeyCode
            Case Keys.Up : If __intRow > 1 Then Row = __intRow - 1
            Case Keys.Down : If __intRow < __lstCells.Count - 1 Then Row = __intRow + 1
            Case Keys.Left : If __intCol > 0 Then Col = __intCol - 1
            Case Keys.Right : If __intCol < __objCols.Count - 1 Then Col = __intCol + 1
            Case Keys.F2 : __StartEditing(Nothing)
            Case Keys.Enter : If KeyActionEnter = KeyActionEnum.MoveDown AndAlso __intRow < __lstCells.Count - 1 Then Row = __intRow + 1
        End Select
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If Not e.Handled AndAlso Not Char.IsControl(e.KeyChar) Then __StartEditing(e.KeyChar)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        Dim intRow, intCol As Integer
        __HitTest(e.Location, intRow, intCol)
        If intRow < 1 Then Return
        Dim blnSameCell As Boolean = (intRow = __intRow AndAlso intCol = __intCol)
        Row = intRow
        Col = intCol
        If blnSameCell OrElse __objCols(intCol).ComboList <> "" Then __StartEditing(Nothing)
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        __intTopRow = Math.Max(1, Math.Min(__lstCells.Count - 1, __intTopRow - Math.Sign(e.Delta)))
        __FinishEditing(True)
        Invalidate()
    End Sub

    ''' <summary>Opens the editor on the current cell when its column allows editing.</summary>
    Private Sub __StartEditing(chTyped As Char?)
        ' Unlike C1FlexGrid, no BeforeEdit, StartEdit or SetupEditor event is raised here, so
        ' handlers cannot cancel or adjust an edit before the editor opens.
        If __intEditCol >= 0 OrElse __intRow < 1 OrElse __intCol < 0 OrElse Not __objCols(__intCol).AllowEditing Then Return
        Dim rect As Rectangle = __CellBounds(__intRow, __intCol)
        If rect.IsEmpty Then Return
        Dim strValue As String = Convert.ToString(Item(__intRow, __intCol))
        __intEditCol = __intCol
        If __objCols(__intCol).ComboList <> "" Then
            __cmbEditor.Items.Clear()
            ' Every "|"-separated entry becomes a fixed choice in a drop-down list. C1FlexGrid
            ' treats a leading "|" as an editable combo and "..." as an ellipsis button; this stub
            ' shows both as plain items, the first as an empty entry.
            __cmbEditor.Items.AddRange(__objCols(__intCol).ComboList.Split("|"c))
            __cmbEditor.SelectedIndex = __cmbEditor.Items.IndexOf(strValue)
            If chTyped.HasValue Then
                For i As Integer = 0 To __cmbEditor.Items.Count - 1
                    If CStr(__cmbEditor.Items(i)).StartsWith(chTyped.Value.ToString(), StringComparison.OrdinalIgnoreCase) Then __cmbEditor.SelectedIndex = i : Exit For
                Next
            End If
            __cmbEditor.Font = Font
            __cmbEditor.SetBounds(rect.X, rect.Y, rect.Width, rect.Height)
            __cmbEditor.Visible = True
            __cmbEditor.Focus()
            If Not chTyped.HasValue Then __cmbEditor.DroppedDown = True
        Else
            __txtEditor.Font = Font
            __txtEditor.Text = If(chTyped.HasValue, chTyped.Value.ToString(), strValue)
            __txtEditor.SetBounds(rect.X + 2, rect.Y + 2, rect.Width - 4, rect.Height - 4)
            __txtEditor.Visible = True
            __txtEditor.Focus()
            __txtEditor.SelectionStart = __txtEditor.Text.Length
        End If
    End Sub

    ''' <summary>Closes the editor, writing its value into the cell when asked to.</summary>
    Private Sub __FinishEditing(blnCommit As Boolean)
        ' A commit writes straight into the cell with no ValidateEdit or AfterEdit event, both of
        ' which C1FlexGrid raises around a commit.
        If __intEditCol < 0 Then Return
        Dim intCol As Integer = __intEditCol
        __intEditCol = -1
        If blnCommit AndAlso __intRow > 0 AndAlso intCol < __objCols.Count Then
            If __txtEditor.Visible Then
                __lstCells(__intRow)(intCol) = __txtEditor.Text
            ElseIf __cmbEditor.SelectedIndex >= 0 Then
                __lstCells(__intRow)(intCol) = __cmbEditor.SelectedItem
            End If
        End If
        Dim blnHadFocus As Boolean = __txtEditor.Focused OrElse __cmbEditor.Focused
        __txtEditor.Visible = False
        __cmbEditor.Visible = False
        If blnHadFocus Then Focus()
        Invalidate()
    End Sub

    Private Sub __Editor_KeyDown(sender As Object, e As KeyEventArgs) Handles __txtEditor.KeyDown, __cmbEditor.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                __FinishEditing(False)
                e.Handled = True
            Case Keys.Enter, Keys.F2, Keys.Delete
                If sender Is __cmbEditor AndAlso __cmbEditor.DroppedDown AndAlso e.KeyCode = Keys.Enter Then __cmbEditor.DroppedDown = False
                __FinishEditing(True)
                e.Handled = True
                OnKeyDown(e)
        End Select
    End Sub

    Private Sub __Editor_Leave(sender As Object, e As EventArgs) Handles __txtEditor.Leave, __cmbEditor.Leave
        __FinishEditing(True)
    End Sub

    Private Sub __cmbEditor_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles __cmbEditor.SelectionChangeCommitted
        If __intEditCol >= 0 AndAlso __cmbEditor.SelectedIndex >= 0 Then __lstCells(__intRow)(__intEditCol) = __cmbEditor.SelectedItem
        Invalidate()
    End Sub

#End Region

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        SuspendLayout()
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ResumeLayout()
        Invalidate()
    End Sub

End Class

''' <summary>The grid's rows; row 0 is the header row and counts.</summary>
Public Class RowCollection
    Private ReadOnly __objGrid As C1FlexGrid
    Private __intDefaultSize As Integer = 20

    Friend Sub New(grid As C1FlexGrid)
        __objGrid = grid
    End Sub

    Public Property Count As Integer
        Get
            Return __objGrid.RowCount
        End Get
        Set(value As Integer)
            __objGrid.SetRowCount(value)
        End Set
    End Property

    ''' <summary>Row height in pixels.</summary>
    Public Property DefaultSize As Integer
        Get
            Return __intDefaultSize
        End Get
        Set(value As Integer)
            __intDefaultSize = Math.Max(1, value)
            __objGrid.Invalidate()
        End Set
    End Property

    Public Sub Remove(index As Integer)
        __objGrid.RemoveRow(index)
    End Sub
End Class

''' <summary>The grid's columns, by index or by name.</summary>
Public Class ColumnCollection
    Private ReadOnly __objGrid As C1FlexGrid
    Private ReadOnly __lstCols As New List(Of Column)

    Friend Sub New(grid As C1FlexGrid)
        __objGrid = grid
    End Sub

    Public Property Count As Integer
        Get
            Return __lstCols.Count
        End Get
        Set(value As Integer)
            If value < 0 Then Throw New ArgumentOutOfRangeException("Count")
            While __lstCols.Count > value
                __lstCols.RemoveAt(__lstCols.Count - 1)
            End While
            While __lstCols.Count < value
                __lstCols.Add(New Column(Me))
            End While
            __objGrid.SetColCount(value)
        End Set
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Column
        Get
            Return __lstCols(index)
        End Get
    End Property

    ''' <summary>The column with this Name; Nothing when there is none.</summary>
    Default Public ReadOnly Property Item(name As String) As Column
        Get
            Return __lstCols.Find(Function(c) c.Name = name)
        End Get
    End Property

    Friend Function IndexOf(col As Column) As Integer
        Return __lstCols.IndexOf(col)
    End Function

    Friend Sub Changed()
        __objGrid.Invalidate()
    End Sub
End Class

Public Class Column
    Private ReadOnly __objOwner As ColumnCollection
    Private __strCaption As String = ""
    Private __intWidth As Integer = 100

    Friend Sub New(owner As ColumnCollection)
        __objOwner = owner
    End Sub

    Public Property Name As String = ""
    ''' <summary>Choices offered when the cell is edited, separated by "|"; "" for free text.</summary>
    Public Property ComboList As String = ""
    Public Property AllowEditing As Boolean = True

    Public Property Caption As String
        Get
            Return __strCaption
        End Get
        Set(value As String)
            __strCaption = value
            __objOwner.Changed()
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return __intWidth
        End Get
        Set(value As Integer)
            __intWidth = value
            __objOwner.Changed()
        End Set
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return __objOwner.IndexOf(Me)
        End Get
    End Property
End Class
