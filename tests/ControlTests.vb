Imports ValbeRel.CustomControl
Imports ValbeRel.CustomControl.DataGridFormat

Public Class ControlTests
    Implements IDisposable

    Private Owner As Form
    Private ReadOnly Table As New DataTable("Items")
    ''' <summary>
    ''' Grid is a ClickableGrid so the tests can click cells through its protected mouse handlers.
    ''' </summary>
    Private ReadOnly Grid As New ClickableGrid()

    Public Sub New()
        Table.Columns.Add("Name", GetType(String))
        Table.Columns.Add("Done", GetType(Boolean))
        For row As Integer = 0 To 3
            ' Done is True for the even rows 0 and 2 and False for rows 1 and 3, so row 1 starts
            ' unchecked.
            Table.Rows.Add("Item " & row, row Mod 2 = 0)
        Next
        Grid.Size = New Size(500, 200)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Owner.Close()
    End Sub

    ''' <summary>Binds the grid to the table through a table style of the given columns, and shows it.</summary>
    Private Sub ShowGrid(ByVal ParamArray columns() As DataGridColumnStyle)
        Dim style As New DataGridTableStyle()
        style.MappingName = "Items"
        For Each column As DataGridColumnStyle In columns
            column.Width = 120
            style.GridColumnStyles.Add(column)
        Next
        Grid.TableStyles.Add(style)
        Grid.DataSource = Table
        ' The style's MappingName matches the DataTable's name, so the grid uses these column
        ' styles instead of generating its own.
        Owner = Shown(Grid)
    End Sub

    ''' <summary>The colour of a cell to the right of its text.</summary>
    Private Function CellColor(ByVal image As Bitmap, ByVal row As Integer, ByVal column As Integer) As Integer
        Dim cell As Rectangle = Grid.GetCellBounds(row, column)
        ' The probe point is three quarters across and halfway down the cell. For a 120-pixel-wide
        ' cell at x, 360 \ 4 gives x + 90, to the right of short left-aligned text.
        Return image.GetPixel(cell.X + cell.Width * 3 \ 4, cell.Y + cell.Height \ 2).ToArgb()
    End Function

    Private Function DarkPixels(ByVal image As Bitmap, ByVal row As Integer, ByVal column As Integer) As Integer
        Dim cell As Rectangle = Grid.GetCellBounds(row, column)
        Dim count As Integer = 0
        For x As Integer = cell.Left + 1 To cell.Right - 2
            For y As Integer = cell.Top + 1 To cell.Bottom - 2
                ' Only the inside of the cell is counted, one pixel in from each edge, so grid
                ' lines are left out. A pixel counts as dark when its brightness is below 0.5.
                If image.GetPixel(x, y).GetBrightness() < 0.5 Then count += 1
            Next
        Next
        Return count
    End Function

    <Fact>
    Public Sub ColorPanelPaintsItsOwnColoursAndFontElseTheBars()
        Dim bar As New StatusBar()
        bar.ShowPanels = True
        Dim own As New ColorPanel(bar)
        Dim plain As New ColorPanel(bar)
        own.Text = "WWW"
        plain.Text = "WWW"
        own.Width = 150
        plain.Width = 150
        bar.Panels.AddRange(New StatusBarPanel() {own, plain})
        Owner = Shown(bar)
        own.BackColor = Color.Red
        own.ForeColor = Color.White
        own.Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)

        Dim image As Bitmap = Snapshot(bar)
        Dim middle As Integer = bar.Height \ 2
        ' Pixel 140 lies inside the first 150-pixel panel and pixel 290 inside the second. The
        ' second panel must keep the bar's own back colour.
        Assert.Equal(Color.Red.ToArgb(), image.GetPixel(140, middle).ToArgb())
        Assert.Equal(bar.BackColor.ToArgb(), image.GetPixel(290, middle).ToArgb())
        Dim ownText As Integer = 0
        Dim plainText As Integer = 0
        For x As Integer = 0 To 149
            For y As Integer = 0 To bar.Height - 1
                If image.GetPixel(x, y).ToArgb() = Color.White.ToArgb() Then ownText += 1
                If image.GetPixel(x + 152, y).ToArgb() = bar.ForeColor.ToArgb() Then plainText += 1
            Next
        Next
        Assert.InRange(plainText, 1, ownText - 1)
    End Sub

    <Fact>
    Public Sub FormattableTextColumnPaintsWithTheHandlersBrushes()
        Dim text As New DataGridFormattableTextBoxColumn(0)
        text.MappingName = "Name"
        Dim cells As New List(Of String)
        AddHandler text.SetCellFormat,
            Sub(sender As Object, e As DataGridFormatCellEventArgs)
                cells.Add(e.Row & "," & e.Column)
                e.BackBrush = Brushes.Red
                ' Row 2 asks for the base class's drawing, so its cell is not red while row 1's
                ' is. The "3,0" entry shows the handler also ran for the last row.
                e.UseBaseClassDrawing = (e.Row = 2)
            End Sub
        ShowGrid(text)

        Dim image As Bitmap = Snapshot(Grid)
        Assert.Equal(Color.Red.ToArgb(), CellColor(image, 1, 0))
        Assert.NotEqual(Color.Red.ToArgb(), CellColor(image, 2, 0))
        Assert.Contains("3,0", cells)
        Grid.ClickCell(1, 0)
        Assert.False(text.TextBox.Visible)
    End Sub

    <Fact>
    Public Sub FormattableImageColumnDrawsTheChosenBitmapOverTheCell()
        Dim column As New DataGridFormattableImageColumn(1)
        column.MappingName = "Name"
        For Each fill As Color In New Color() {Color.Green, Color.Blue}
            Dim bitmap As New Bitmap(8, 8)
            Graphics.FromImage(bitmap).Clear(fill)
            column.ImageList.Add(bitmap)
        Next
        Dim rows As New List(Of Integer)
        AddHandler column.SetCellImageFormat,
            Sub(sender As Object, e As DataGridFormatImageCellEventArgs)
                rows.Add(e.Row)
                ' Even rows pick image 0 (green) and odd rows image 1 (blue), so row 0 must read
                ' green and row 1 blue.
                e.ImageIndex = e.Row Mod 2
            End Sub
        ShowGrid(column)

        Dim image As Bitmap = Snapshot(Grid)
        Assert.Equal(Color.Green.ToArgb(), CellColor(image, 0, 0))
        Assert.Equal(Color.Blue.ToArgb(), CellColor(image, 1, 0))
        Assert.Contains(3, rows)
    End Sub

    <Fact>
    Public Sub UnSelectableColumnsPaintButNeverEdit()
        Dim text As New DataGridUnSelectableTextBoxColumn()
        text.MappingName = "Name"
        Dim done As New DataGridUnSelectableBoolColumn()
        done.MappingName = "Done"
        ShowGrid(text, done)

        ' Rows other than 0: Mono's bool column keeps row 0 as its editing row when Edit never runs.
        Grid.ClickCell(1, 0)
        Assert.False(text.TextBox.Visible)
        ' Row 1's Done starts False. If it is still False after these clicks and the move to row
        ' 2, the bool column took no edit.
        Grid.ClickCell(1, 1)
        Grid.ClickCell(1, 1)
        Grid.ClickCell(2, 0)
        Assert.False(CBool(Table.Rows(1)("Done")))
        Assert.Equal("Item 1", Table.Rows(1)("Name"))
        Dim image As Bitmap = Snapshot(Grid)
        Assert.NotEqual(0, DarkPixels(image, 1, 0))
        ' The unchecked box in row 1 must have fewer dark pixels than the checked box in row 2.
        ' This shows the check mark is still painted even though the column cannot be edited.
        Assert.InRange(DarkPixels(image, 1, 1), 0, DarkPixels(image, 2, 1) - 1)
    End Sub

    ''' <summary>A DataGrid that takes a left click in the middle of a cell, as a user's would.</summary>
    Private Class ClickableGrid
        Inherits DataGrid

        Public Sub ClickCell(ByVal row As Integer, ByVal column As Integer)
            Dim cell As Rectangle = GetCellBounds(row, column)
            ' The click lands in the middle of the cell, at x + 60 for a 120-pixel-wide cell. Down
            ' and up are sent directly, and then messages are pumped so the grid reacts and
            ' repaints.
            Dim click As New MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2, 0)
            OnMouseDown(click)
            OnMouseUp(click)
            Application.DoEvents()
        End Sub
    End Class
End Class
