' Stand-in for Excel's Office runtime as the host of a document-level customization: it opens
' the workbook document, creates the host items and ribbons of the customization's assembly,
' runs their start-up and, for a user, shows one window with the ribbon tab and the sheets.
Imports System.Reflection
Imports ClosedXML.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports InteropExcel = Microsoft.Office.Interop.Excel

Namespace OfficeStandIn

    Public Class Host
        Public ReadOnly Property Application As InteropExcel.Application
        Public ReadOnly Property Items As New List(Of HostItemBase)
        Private _factory As Factory

        ''' <summary>The ribbons, as the factory keeps them.</summary>
        Public ReadOnly Property Ribbons As List(Of RibbonBase)
            Get
                Return _factory.GetRibbonFactory().Ribbons
            End Get
        End Property

        ''' <summary>Opens the document as Excel does and starts the customization in it.</summary>
        Public Shared Function Open(ByVal customization As Assembly, ByVal document As String) As Host
            Dim h As New Host(New InteropExcel.Application(New XLWorkbook(document)))
            Dim factory As New Factory(h.Application)
            h._factory = factory
            Dim startup = From t In customization.GetTypes()
                          Let a = t.GetCustomAttribute(Of StartupObjectAttribute)()
                          Where a IsNot Nothing Order By a.Order Select t
            For Each t As Type In startup
                h.Items.Add(CType(Activator.CreateInstance(t, factory, CType(Nothing, IServiceProvider)), HostItemBase))
            Next
            h.Items.ForEach(Sub(i) i.RunInitialize())
            h.Items.ForEach(Sub(i) i.RunDataBindings())
            h.Items.ForEach(Sub(i) i.RunFinish())
            For Each t As Type In customization.GetTypes().Where(Function(x) GetType(RibbonBase).IsAssignableFrom(x) AndAlso Not x.IsAbstract)
                Activator.CreateInstance(t)
            Next
            h.Ribbons.ForEach(Sub(r) r.RaiseLoad())
            Return h
        End Function

        ''' <summary>The sheet whose tab carries this name.</summary>
        Public Function Sheet(ByVal name As String) As InteropExcel.Worksheet
            Return Application.Sheets.Single(Function(s) s.Name = name)
        End Function

        Private Sub New(ByVal application As InteropExcel.Application)
            Me.Application = application
        End Sub

        ''' <summary>Opens the document and shows the window until the user closes it.</summary>
        Public Shared Sub Run(ByVal customization As Assembly, ByVal document As String)
            System.Windows.Forms.Application.EnableVisualStyles()
            Dim h As Host = Open(customization, document)
            System.Windows.Forms.Application.Run(New HostWindow(h, document))
        End Sub

        Friend Sub Shutdown()
            Items.ForEach(Sub(i) i.RaiseShutdown())
        End Sub
    End Class

    Friend Class HostWindow
        Inherits Form
        Private ReadOnly _host As Host
        Private ReadOnly _pages As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly _grids As New List(Of DataGridView)

        Public Sub New(ByVal host As Host, ByVal document As String)
            _host = host
            Text = IO.Path.GetFileName(document) & " - Excel"
            Size = New Size(1400, 850)
            Dim ribbon As New TabControl With {.Dock = DockStyle.Top, .Height = 130}
            For Each r As RibbonBase In host.Ribbons
                For Each t As RibbonTab In r.Tabs
                    Dim page As New TabPage(t.Label)
                    Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
                    For Each g As RibbonGroup In t.Groups
                        bar.Controls.Add(GroupBox(g))
                    Next
                    page.Controls.Add(bar)
                    ribbon.TabPages.Add(page)
                Next
            Next
            For Each s As InteropExcel.Worksheet In host.Application.Sheets
                _pages.TabPages.Add(SheetPage(s))
            Next
            Controls.Add(_pages)
            Controls.Add(ribbon)
            ShowActive()
            AddHandler host.Application.ActiveSheetChanged, Sub() ShowActive()
            AddHandler _pages.SelectedIndexChanged, Sub() host.Application.ActiveSheet = host.Application.Sheets(_pages.SelectedIndex)
            AddHandler FormClosed, Sub() host.Shutdown()
            ' Code behind the sheets' own controls changes cells too: the grid shows them as they stand.
            Dim repaint As New Timer With {.Interval = 500, .Enabled = True}
            AddHandler repaint.Tick, Sub() _grids(_pages.SelectedIndex).Invalidate()
        End Sub

        Private Sub ShowActive()
            _pages.SelectedIndex = _host.Application.Sheets.IndexOf(CType(_host.Application.ActiveSheet, InteropExcel.Worksheet))
        End Sub

        Private Function GroupBox(ByVal g As RibbonGroup) As Control
            Dim box As New GroupBox With {.Text = g.Label}
            Dim items As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
            For Each item As RibbonControl In g.Items
                Dim b As RibbonButton = TryCast(item, RibbonButton)
                If b Is Nothing Then
                    ' Any group item that is not a button, a separator or any other kind, is drawn
                    ' as a thin sunken bar, whereas Office draws each kind of ribbon control as
                    ' itself.
                    items.Controls.Add(New Label With {.Width = 2, .Height = 80, .BorderStyle = BorderStyle.Fixed3D})
                    Continue For
                End If
                Dim large As Boolean = b.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
                Dim button As New Button With {.Text = b.Label, .Image = If(b.ShowImage, b.Image, Nothing), .AutoSize = True,
                    .TextImageRelation = If(large, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText),
                    .MinimumSize = New Size(70, If(large, 80, 30))}
                AddHandler button.Click, Sub() b.PerformClick()
                items.Controls.Add(button)
            Next
            box.Controls.Add(items)
            box.Size = New Size(items.PreferredSize.Width + 10, 105)
            Return box
        End Function

        ''' <summary>The sheet's cells in an editable grid, and the sheet's own controls beside it.</summary>
        Private Function SheetPage(ByVal s As InteropExcel.Worksheet) As TabPage
            Dim page As New TabPage(s.Name)
            ' The grid covers only columns A to Z and rows 1 to 100, while an Excel sheet runs to
            ' column XFD and row 1,048,576, so code can set cells outside this range that are
            ' never shown or editable here.
            Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .VirtualMode = True, .AllowUserToAddRows = False,
                .ColumnCount = 26, .RowCount = 100}
            For c As Integer = 1 To grid.ColumnCount
                grid.Columns(c - 1).HeaderText = XLHelper.GetColumnLetterFromNumber(c)
                grid.Columns(c - 1).Width = CInt(Math.Max(30, s.Xl.Column(c).Width * 7))
                grid.Columns(c - 1).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            For r As Integer = 1 To grid.RowCount
                grid.Rows(r - 1).HeaderCell.Value = CStr(r)
            Next
            grid.RowHeadersWidth = 50
            AddHandler grid.CellValueNeeded, Sub(o, e) e.Value = s.Xl.Cell(e.RowIndex + 1, e.ColumnIndex + 1).GetFormattedString()
            AddHandler grid.CellValuePushed, Sub(o, e) s.Cells(e.RowIndex + 1, e.ColumnIndex + 1).Value = e.Value
            AddHandler grid.CellFormatting,
                Sub(o, e)
                    Dim bgr As Integer = CInt(s.Cells(e.RowIndex + 1, e.ColumnIndex + 1).Font.Color)
                    e.CellStyle.ForeColor = Color.FromArgb(bgr And 255, (bgr >> 8) And 255, (bgr >> 16) And 255)
                End Sub
            _grids.Add(grid)
            page.Controls.Add(grid)
            Dim item = _host.Items.OfType(Of WorksheetBase)().FirstOrDefault(Function(w) w.Sheet Is s)
            If item IsNot Nothing AndAlso item.Controls.Count > 0 Then
                Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Left, .Width = 460, .FlowDirection = FlowDirection.TopDown,
                    .WrapContents = False, .AutoScroll = True}
                ' The sheet's controls are stacked top to bottom in a left panel at fixed widths,
                ' not placed over the cells at their own positions as Excel does.
                For Each c As Control In item.Controls
                    If TypeOf c Is Label Then
                        c.AutoSize = True
                        c.MaximumSize = New Size(430, 0)
                    ElseIf Not TypeOf c Is PictureBox Then
                        c.Width = 430
                    End If
                    panel.Controls.Add(c)
                Next
                page.Controls.Add(panel)
            End If
            Return page
        End Function
    End Class

End Namespace
