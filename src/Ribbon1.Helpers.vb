' Small helpers for the ribbon's checks: one marks a failing row on the active sheet, and two fill
' a string or integer array with a single value.
Imports Office = Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Adds one to iErr, writes "NG " plus Msg into column kCol of row iRow on the active sheet,
    ''' and turns that cell and the column jCol cell dark red; for example (5, 2, 7, "empty") writes
    ''' "NG empty" to G5 and colours B5 and G5.
    ''' </summary>
    Private Sub OutCellErr(ByVal iRow As Integer, ByVal jCol As Integer, ByVal kCol As Integer, ByVal Msg As String)
        Dim ws As Excel.Worksheet = Globals.ThisWorkbook.Application.ActiveSheet
        iErr = iErr + 1
        ws.Cells(iRow, kCol).Value = "NG " & Msg
        ws.Cells(iRow, jCol).Font.color = RGB(192, 0, 0)
        ws.Cells(iRow, kCol).Font.color = RGB(192, 0, 0)
    End Sub
    ''' <summary>
    ''' Fills indices 1 through iE and leaves index 0 alone. An iE below 1 changes nothing, and an
    ''' iE past the upper bound throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub ClaS1(ByRef sArray() As String, ByVal iE As Integer, ByVal sVal As String)
        Dim i As Integer
        For i = 1 To iE
            sArray(i) = sVal
        Next
    End Sub
    ''' <summary>
    ''' Works like ClaS1 for Integer arrays, over the same 1-based range.
    ''' </summary>
    Private Sub ClaI1(ByRef iArray() As Integer, ByVal iE As Integer, ByVal iVal As Integer)
        Dim i As Integer
        For i = 1 To iE
            iArray(i) = iVal
        Next
    End Sub

End Class
