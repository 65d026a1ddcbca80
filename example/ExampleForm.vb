Imports ValbeRel.CustomControl
Imports ValbeRel.CustomControl.DataGridFormat

''' <summary>
''' The library's one short example: an activity bar, a status bar with a coloured panel, and a
''' grid of orders through the four column styles, on one form as a calling program puts them.
''' </summary>
Public Class ExampleForm
    Inherits Form

    ''' <summary>
    ''' Bar is a field so OnFormClosing can stop it. It is started only at the end of the
    ''' constructor, once it is on the form.
    ''' </summary>
    Private ReadOnly Bar As New ActivityBar()
    ''' <summary>
    ''' Orders is a field because both format handlers look up a row in it by the grid row number
    ''' they are given.
    ''' </summary>
    Private ReadOnly Orders As New DataTable("Orders")

    Public Sub New()
        Text = "ValbeRel example"
        ClientSize = New Size(520, 290)

        Dim status As New StatusBar()
        status.ShowPanels = True
        ' The panel is built with its status bar and then added to that bar's Panels. ShowPanels
        ' must be True, otherwise a WinForms StatusBar draws only its own Text and no panels.
        Dim panel As New ColorPanel(status)
        panel.Text = "2 orders late"
        panel.Width = 200
        panel.BackColor = Color.DarkRed
        panel.ForeColor = Color.White
        panel.Font = New Font(Font, FontStyle.Bold)
        status.Panels.Add(panel)

        Orders.Columns.Add("Id", GetType(Integer))
        Orders.Columns.Add("Item", GetType(String))
        Orders.Columns.Add("Late", GetType(Boolean))
        Orders.Columns.Add("Paid", GetType(Boolean))
        Orders.Rows.Add(1, "Paper", False, False)
        Orders.Rows.Add(2, "Ink", True, False)
        Orders.Rows.Add(3, "Stapler", False, True)
        Orders.Rows.Add(4, "Toner", True, True)

        Dim id As New DataGridUnSelectableTextBoxColumn()
        id.MappingName = "Id"
        id.HeaderText = "Id"
        Dim item As New DataGridFormattableTextBoxColumn(1)
        item.MappingName = "Item"
        item.HeaderText = "Item"
        item.Width = 150
        AddHandler item.SetCellFormat, AddressOf ColourLateRows
        Dim late As New DataGridFormattableImageColumn(2)
        late.MappingName = "Late"
        late.HeaderText = "Late"
        ' Image index 0 is the green square for rows that are on time, and index 1 is the
        ' orange-red square for late rows. PickLateImage chooses between the two.
        late.ImageList.Add(Square(Color.SeaGreen))
        late.ImageList.Add(Square(Color.OrangeRed))
        AddHandler late.SetCellImageFormat, AddressOf PickLateImage
        Dim paid As New DataGridUnSelectableBoolColumn()
        paid.MappingName = "Paid"
        paid.HeaderText = "Paid"

        Dim style As New DataGridTableStyle()
        style.MappingName = "Orders"
        style.GridColumnStyles.AddRange(New DataGridColumnStyle() {id, item, late, paid})
        Dim grid As New DataGrid()
        grid.SetBounds(10, 45, 500, 200)
        grid.TableStyles.Add(style)
        ' With AllowNew off, the grid shows no empty append row. That row would sit at index 4,
        ' which Orders.Rows(e.Row) in the handlers could not look up.
        Orders.DefaultView.AllowNew = False
        grid.DataSource = Orders

        Bar.Location = New Point(10, 10)
        Controls.AddRange(New Control() {Bar, grid, status})
        Bar.Start()
    End Sub

    Private Sub ColourLateRows(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
        ' e.Row is used directly as an index into Orders.Rows. For example, row 1 (Ink) is late
        ' and gets a rose back and dark red text, while rows 0 and 2 keep the grid's colours.
        If CBool(Orders.Rows(e.Row)("Late")) Then
            e.BackBrush = Brushes.MistyRose
            e.ForeBrush = Brushes.DarkRed
        End If
    End Sub

    Private Sub PickLateImage(ByVal sender As Object, ByVal e As DataGridFormatImageCellEventArgs)
        ' Rows 1 and 3 (Ink, Toner) are late and get index 1, the orange-red square. Rows 0 and 2
        ' get index 0, the green one.
        e.ImageIndex = If(CBool(Orders.Rows(e.Row)("Late")), 1, 0)
    End Sub

    Private Shared Function Square(ByVal fill As Color) As Bitmap
        Dim image As New Bitmap(16, 16)
        ' Clear fills the whole 16 by 16 bitmap with one colour, so the image is a plain square.
        Graphics.FromImage(image).Clear(fill)
        Return image
    End Function

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' The activity started in the constructor is stopped before the base class goes on with
        ' closing.
        Bar.StopActivity()
        MyBase.OnFormClosing(e)
    End Sub
End Class

Public Module Program
    ''' <summary>
    ''' WinForms needs its UI thread to be a single-threaded apartment, which STAThread gives Main.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        Application.Run(New ExampleForm())
    End Sub
End Module
