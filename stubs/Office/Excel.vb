' Stand-in for Microsoft.Office.Interop.Excel (Excel's object model): only the members that
' iDXF Org calls. Cells, values, font colours, sizes and pictures are held by ClosedXML.
Imports ClosedXML.Excel
Imports ClosedXML.Excel.Drawings

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlPasteType
        xlPasteAll = -4104
    End Enum

    Public Enum XlPasteSpecialOperation
        xlPasteSpecialOperationNone = -4142
    End Enum

    ''' <summary>The running Excel: its open workbook's sheets, the one on top and the clipboard.</summary>
    Public Class Application
        Friend ReadOnly Book As XLWorkbook
        Friend ReadOnly Sheets As New List(Of Worksheet)
        Friend Clipboard As Object
        Private _active As Worksheet
        Friend Event ActiveSheetChanged As EventHandler

        Friend Sub New(ByVal book As XLWorkbook)
            Me.Book = book
            For Each ws As IXLWorksheet In book.Worksheets
                Sheets.Add(New Worksheet(Me, ws))
            Next
            _active = If(Sheets.Find(Function(s) s.Xl.TabActive), Sheets(0))
        End Sub

        Public Property ActiveSheet As Object
            Get
                Return _active
            End Get
            Friend Set(ByVal value As Object)
                If value Is _active Then Return
                _active = value
                RaiseEvent ActiveSheetChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class Workbook
    End Class

    Public Class Worksheet
        Friend ReadOnly App As Application
        Friend ReadOnly Xl As IXLWorksheet

        Friend Sub New(ByVal app As Application, ByVal xl As IXLWorksheet)
            Me.App = app
            Me.Xl = xl
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Xl.Name
            End Get
        End Property

        Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Range
            Get
                Return New Range(Me, Xl.Range(row, column, row, column))
            End Get
        End Property

        ''' <summary>An address such as "A1:L40"; spaces in it are passed over, as Excel does.</summary>
        Public ReadOnly Property Range(ByVal address As String) As Range
            Get
                Return New Range(Me, Xl.Range(address.Replace(" ", "")))
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        ''' <summary>Pastes the picture on the clipboard onto this sheet.</summary>
        Public Sub Paste()
            Dim source As Shape = TryCast(App.Clipboard, Shape)
            If source Is Nothing Then Throw New InvalidOperationException("Nothing to paste.")
            Dim name As String = source.Name
            Dim n As Integer = 1
            While Xl.Pictures.Contains(name)
                n += 1
                name = source.Name & " " & n
            End While
            Dim copy As IXLPicture = Xl.AddPicture(New IO.MemoryStream(source.Picture.ImageStream.ToArray()), source.Picture.Format, name)
            ' The copy is placed at the source picture's own position in this stub, whereas
            ' Excel's Worksheet.Paste puts it at the current selection.
            copy.MoveTo(source.Picture.Left, source.Picture.Top)
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Xl As IXLRange

        Friend Sub New(ByVal sheet As Worksheet, ByVal xl As IXLRange)
            Me.Sheet = sheet
            Me.Xl = xl
        End Sub

        ''' <summary>A single cell's value (Nothing when blank); setting it sets every cell.</summary>
        Public Property Value As Object
            Get
                ' Only the first cell is read in this stub, while Excel gives a two-dimensional
                ' array for a multi-cell range.
                Dim cell As IXLCell = Xl.FirstCell()
                If cell.IsEmpty() Then Return Nothing
                Return cell.Value
            End Get
            Set(ByVal v As Object)
                For Each cell As IXLCell In Xl.Cells(False)
                    cell.Value = If(v, "")
                Next
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Xl)
            End Get
        End Property

        Public Property ColumnWidth As Double
            Get
                Return Xl.FirstColumn().WorksheetColumn().Width
            End Get
            Set(ByVal v As Double)
                Sheet.Xl.Columns(Xl.RangeAddress.FirstAddress.ColumnNumber, Xl.RangeAddress.LastAddress.ColumnNumber).Width = v
            End Set
        End Property

        Public Property RowHeight As Double
            Get
                Return Xl.FirstRow().WorksheetRow().Height
            End Get
            Set(ByVal v As Double)
                Sheet.Xl.Rows(Xl.RangeAddress.FirstAddress.RowNumber, Xl.RangeAddress.LastAddress.RowNumber).Height = v
            End Set
        End Property

        ''' <summary>Clears the cells' values and formats; no cell moves and no picture goes.</summary>
        Public Sub Clear()
            Xl.Clear()
        End Sub

        Public Sub Copy()
            Sheet.App.Clipboard = Me
        End Sub

        ''' <summary>Pastes the copied range's values and formats here (xlPasteAll).</summary>
        Public Sub PasteSpecial(ByVal paste As XlPasteType, ByVal operation As XlPasteSpecialOperation)
            Dim source As Range = TryCast(Sheet.App.Clipboard, Range)
            If source Is Nothing Then Throw New InvalidOperationException("Nothing to paste.")
            ' Both arguments are ignored in this stub, and values and formats are always pasted.
            source.Xl.CopyTo(Xl.FirstCell())
        End Sub

        Public Sub [Select]()
            ' Selecting activates the range's sheet in this stub, whereas Excel fails on Select
            ' for a range on a sheet that is not active.
            Sheet.App.ActiveSheet = Sheet
            Xl.Select()
        End Sub
    End Class

    ''' <summary>Font colour as Excel gives it: red + green * 256 + blue * 65536.</summary>
    Public Class Font
        Private ReadOnly Xl As IXLRange

        Friend Sub New(ByVal xl As IXLRange)
            Me.Xl = xl
        End Sub

        Public Property Color As Object
            Get
                Dim c As XLColor = Xl.FirstCell().Style.Font.FontColor
                If c.ColorType <> XLColorType.Color Then Return 0
                Return c.Color.R + c.Color.G * 256 + c.Color.B * 65536
            End Get
            Set(ByVal v As Object)
                Dim bgr As Integer = CInt(v)
                Xl.Style.Font.FontColor = XLColor.FromArgb(bgr And 255, (bgr >> 8) And 255, (bgr >> 16) And 255)
            End Set
        End Property
    End Class

    Public Class Shapes
        Implements IEnumerable(Of Shape)
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(ByVal sheet As Worksheet)
            Me.Sheet = sheet
        End Sub

        ''' <summary>Walks a snapshot, so shapes may be deleted on the way.</summary>
        Public Function GetEnumerator() As IEnumerator(Of Shape) Implements IEnumerable(Of Shape).GetEnumerator
            ' Only pictures are listed in this stub, while Excel's Shapes also holds other kinds
            ' of shape.
            Return Sheet.Xl.Pictures.Select(Function(p) New Shape(Sheet, p)).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A picture on a sheet; Left and Top in points.</summary>
    Public Class Shape
        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Picture As IXLPicture

        Friend Sub New(ByVal sheet As Worksheet, ByVal picture As IXLPicture)
            Me.Sheet = sheet
            Me.Picture = picture
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Picture.Name
            End Get
        End Property

        Public Property Left As Single
            Get
                Return Picture.Left * 0.75F
            End Get
            Set(ByVal v As Single)
                ' Positions are rounded to whole units in this stub, so setting Left to 10 stores
                ' 13 and reads back 9.75, unlike Excel, which keeps fractional points.
                Picture.MoveTo(CInt(v / 0.75F), Picture.Top)
            End Set
        End Property

        Public Property Top As Single
            Get
                Return Picture.Top * 0.75F
            End Get
            Set(ByVal v As Single)
                Picture.MoveTo(Picture.Left, CInt(v / 0.75F))
            End Set
        End Property

        Public Sub Copy()
            Sheet.App.Clipboard = Me
        End Sub

        Public Sub Delete()
            Picture.Delete()
        End Sub
    End Class

End Namespace
