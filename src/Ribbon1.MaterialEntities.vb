' Rewrites DXF drawings, read as pairs of lines (a group code, then its value), and collects
' material entries into the active worksheet. ChangeofColors copies sPath to sWPath and replaces
' non-negative colour numbers in the LAYER table and in entities with one given value, leaving the
' DEFPOINTS layer and its entities alone. CompEnt8_Mat and CompEntJ_Mat read the file at sWPath
' and copy it to sAnsPath. For each TEXT or MTEXT entity whose text GetMat splits into entries,
' they set the colour to 256 and move the entity onto a layer whose name ends in IDXF, then write
' those entries to the sheet one row per entity after iRowMatOut. All of these methods use the
' shared Buff1 and Buff2 as line buffers, and the two material methods differ mainly in file
' encoding.
Option Strict Off
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1

    Inherits RibbonBase

    ''' <summary>
    ''' Needs sWPath, sAnsPath and the target sheet set up beforehand, and uses UTF-8 reader and
    ''' writer defaults. It works in memory in three steps: it buffers the whole ENTITIES section,
    ''' cuts it into entities at each group 0, then rewrites each entity in turn. Material rows
    ''' collect in sMatTable and reach the sheet only after both files are closed.
    ''' </summary>
    Private Sub CompEnt8_Mat()

        Dim i, j, j1, j4, k As Integer
        Dim iGy, iEntCount, iLineMax, iEntMax, i1, i1Mat As Integer
        Dim sDefGrade As String
        Dim sEntText As String
        Dim Sh1 As Excel.Worksheet
        Dim SS As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter
        Dim sIn() As String
        Dim sInVal() As String
        Dim iEntStart() As Integer
        Dim iEntEnd() As Integer
        Dim sItem(10) As String
        Dim sMatTable(,) As String
        Dim iMatMax As Integer

        ' These are starting capacities. When full, sIn and sInVal grow by 10000, the entity
        ' bounds by 1000 and sMatTable by 100. Index 0 is left unused in each, and counting starts
        ' at 1.
        iMatMax = 1000
        ReDim sMatTable(11, 1000)
        iLineMax = 100000 : iEntMax = 10000
        ReDim sIn(0 To 100000)
        ReDim sInVal(0 To 100000)
        ReDim iEntStart(0 To 10000)
        ReDim iEntEnd(0 To 10000)

        ' The sheet that is active now receives the rows at the end, even though the files are
        ' processed in between.
        Sh1 = Globals.ThisWorkbook.Application.ActiveSheet 'ActiveSheet

        ' sDefGrade starts empty, so when no note qualifies, padded PL rows get an empty slot 7.
        i1Mat = 0
        sDefGrade = ""
        SS = New System.IO.StreamReader(sWPath)
        SW = New System.IO.StreamWriter(sAnsPath, False)
        ' The file is read as pairs of lines, a group code and then its value. Everything up to
        ' the ENTITIES section name is copied unchanged; a file without one is an error.
        Do
            Buff1 = SS.ReadLine
            Buff2 = SS.ReadLine
            If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
            SW.WriteLine(Buff1)
            SW.WriteLine(Buff2)
        Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"
        ' Each iteration stores one group-code/value pair at index i1. The ENDSEC pair is stored
        ' too, so i1 ends pointing at it.
        i1 = 0
        Do
            i1 = i1 + 1
            If i1 > iLineMax Then
                iLineMax = iLineMax + 10000
                ReDim Preserve sIn(0 To iLineMax), sInVal(0 To iLineMax)
            End If
            sIn(i1) = SS.ReadLine()
            sInVal(i1) = SS.ReadLine()
        Loop Until sIn(i1) = "  0" And sInVal(i1) = "ENDSEC"
        ' Each entity runs from its group 0 pair at j1 to the pair before the next group 0.
        ' Because the ENDSEC pair at i1 is itself a group 0, the last entity ends at i1 - 1 and
        ' the loop stops with j1 = i1. Example: group 0 at 1, 5 and 9 (ENDSEC) gives entities 1..4
        ' and 5..8.
        iEntCount = 0
        j1 = 1
        Do
            For i = j1 + 1 To i1
                If sIn(i) = "  0" Then
                    j4 = i - 1
                    Exit For
                End If
            Next
            iEntCount = iEntCount + 1
            If iEntCount > iEntMax Then
                iEntMax = iEntMax + 1000
                ReDim Preserve iEntStart(0 To iEntMax), iEntEnd(0 To iEntMax)
            End If
            iEntStart(iEntCount) = j1
            iEntEnd(iEntCount) = j4
            j1 = j4 + 1
        Loop Until j1 >= i1
        For i = 1 To iEntCount
            j1 = iEntStart(i)
            j4 = iEntEnd(i)
            ' Group 1 and group 3 values are joined in the order they appear, so the chunks of a
            ' long MTEXT form one string for the keyword tests and for GetMat.
            If sInVal(j1) = "TEXT" Or sInVal(j1) = "MTEXT" Then
                sEntText = ""
                For k = j1 To j4
                    If sIn(k) = "  3" Or sIn(k) = "  1" Then
                        sEntText = sEntText & sInVal(k)
                    End If
                Next
                ' Each qualifying note overwrites sDefGrade, so the grade from the last such note
                ' in the file goes to every PL row written below. Within one note, SMA400AW wins
                ' over SM400A, which wins over SS400.
                If InStr(sEntText, "特記") <> 0 AndAlso (InStr(sEntText, "無") <> 0 Or InStr(sEntText, "な") <> 0) AndAlso InStr(sEntText, "材質") <> 0 Then
                    If InStr(sEntText, "SS400") <> 0 Then
                        sDefGrade = "SS400"
                    End If
                    If InStr(sEntText, "SM400A") <> 0 Then
                        sDefGrade = "SM400A"
                    End If
                    If InStr(sEntText, "SMA400AW") <> 0 Then
                        sDefGrade = "SMA400AW"
                    End If
                End If
                ' iGy is the count of entries GetMat placed in sItem(1..iGy). Zero means the
                ' text entity is copied unchanged.
                GetMat(sEntText, iGy, sItem)
                If iGy = 0 Then
                    For k = j1 To j4
                        SW.WriteLine(sIn(k))
                        SW.WriteLine(sInVal(k))
                    Next
                Else
                    ' Only an existing group 62 is changed to 256; an entity without a colour
                    ' group gets none added. The group 8 layer name is first cut by TrimLayerName
                    ' so that it stays within the length limit after IDXF is appended.
                    For k = j1 To j4
                        If sIn(k) = " 62" Then
                            sInVal(k) = "   256"
                        ElseIf sIn(k) = "  8" Then
                            TrimLayerName(sInVal(k))
                            sInVal(k) += "IDXF"
                        End If
                        SW.WriteLine(sIn(k))
                        SW.WriteLine(sInVal(k))
                    Next
                    ' Each matched entity gets one sMatTable row: slot 0 holds the entry count
                    ' (kept as a string under Option Strict Off) and slots 1..iGy hold the
                    ' entries.
                    i1Mat = i1Mat + 1
                    If i1Mat > iMatMax Then
                        iMatMax = iMatMax + 100
                        ' ReDim Preserve can only change the last dimension, so the row index of
                        ' sMatTable is the second subscript.
                        ReDim Preserve sMatTable(11, iMatMax)
                    End If
                    sMatTable(0, i1Mat) = iGy
                    For j = 1 To iGy
                        sMatTable(j, i1Mat) = sItem(j)
                    Next
                End If
            Else
                ' All other entity types are copied unchanged.
                For k = j1 To j4
                    SW.WriteLine(sIn(k))
                    SW.WriteLine(sInVal(k))
                Next
            End If
        Next
        ' The ENDSEC pair lies outside every entity range, so it is written here; the embedded
        ' vbCrLf makes it two lines.
        SW.WriteLine("  0" + vbCrLf + "ENDSEC")
        ' Copies the remaining sections. And binds tighter than Or, so the loop ends at the EOF
        ' pair or when the reader is exhausted.
        Do
            Buff1 = SS.ReadLine()
            Buff2 = SS.ReadLine()
            SW.WriteLine(Buff1)
            SW.WriteLine(Buff2)
        Loop Until Buff1 = "  0" And Buff2 = "EOF" Or SS.EndOfStream
        SS.Close()
        SW.Close()

        ' iRowMatOut is not reset here, so these rows follow any written before. Each matched
        ' entity takes exactly one row, and entry j goes to column 2 + j, which is column C
        ' onward.
        For i = 1 To i1Mat
            iRowMatOut = iRowMatOut + 1
            ' For a PL row, entries from slot 2 onward move one slot right, slot 2 becomes empty
            ' and the count rises by one. A row shorter than 7 is then padded to 7 with sDefGrade
            ' in slot 7. Example: count 4 holding A, PL, B, C becomes A, empty, PL, B, C, empty,
            ' sDefGrade with count 7, filling columns C to I.
            If sMatTable(2, i) = "PL" Then
                ' The entries are copied out first because the upward shift overwrites slot 3
                ' before it is read as the source for slot 4.
                iGy = sMatTable(0, i)
                For j = 1 To iGy
                    sItem(j) = sMatTable(j, i)
                Next
                For j = 3 To iGy + 1
                    sMatTable(j, i) = sItem(j - 1)
                Next
                sMatTable(0, i) = iGy + 1 : sMatTable(2, i) = ""
                If sMatTable(0, i) < 7 Then
                    sMatTable(7, i) = sDefGrade
                    sMatTable(0, i) = 7
                End If
            End If
            For j = 1 To sMatTable(0, i)
                Sh1.Cells(iRowMatOut, 2 + j).Value = sMatTable(j, i)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as CompEnt8_Mat, but both files are read and written as Shift_JIS.
    ''' Its header copy loop ends only on the ENTITIES pair, and its trailing copy loop only on the
    ''' EOF pair.
    ''' </summary>
    Private Sub CompEntJ_Mat() '全角

        Dim i, j, j1, j4, k As Integer
        Dim iGy, iEntCount, iLineMax, iEntMax, i1, i1Mat As Integer
        Dim sDefGrade As String
        Dim sEntText As String
        Dim Sh1 As Excel.Worksheet
        Dim SS As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter
        Dim sIn() As String
        Dim sInVal() As String
        Dim iEntStart() As Integer
        Dim iEntEnd() As Integer
        Dim sItem(10) As String
        Dim sMatTable(,) As String
        Dim iMatMax As Integer

        iMatMax = 1000
        ReDim sMatTable(11, 1000)
        ' Starts with twice the line capacity of CompEnt8_Mat; the growth steps are the same.
        iLineMax = 200000 : iEntMax = 10000
        ReDim sIn(200000)
        ReDim sInVal(200000)
        ReDim iEntStart(10000)
        ReDim iEntEnd(10000)

        Sh1 = Globals.ThisWorkbook.Application.ActiveSheet 'ActiveSheet

        i1Mat = 0
        sDefGrade = ""
        SS = New System.IO.StreamReader(sWPath, System.Text.Encoding.GetEncoding("shift_jis"))
        SW = New System.IO.StreamWriter(sAnsPath, False, System.Text.Encoding.GetEncoding("shift_jis"))
        Do
            Buff1 = SS.ReadLine
            Buff2 = SS.ReadLine
            SW.WriteLine(Buff1)
            SW.WriteLine(Buff2)
        Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"
        i1 = 0
        Do
            i1 = i1 + 1
            If i1 > iLineMax Then
                iLineMax = iLineMax + 10000
                ReDim Preserve sIn(iLineMax), sInVal(iLineMax)
            End If
            sIn(i1) = SS.ReadLine()
            sInVal(i1) = SS.ReadLine()
        Loop Until sIn(i1) = "  0" And sInVal(i1) = "ENDSEC"
        iEntCount = 0
        j1 = 1
        Do
            For i = j1 + 1 To i1
                If sIn(i) = "  0" Then
                    j4 = i - 1
                    Exit For
                End If
            Next
            iEntCount = iEntCount + 1
            If iEntCount > iEntMax Then
                iEntMax = iEntMax + 1000
                ReDim Preserve iEntStart(iEntMax), iEntEnd(iEntMax)
            End If
            iEntStart(iEntCount) = j1
            iEntEnd(iEntCount) = j4
            j1 = j4 + 1
        Loop Until j1 >= i1
        For i = 1 To iEntCount
            j1 = iEntStart(i)
            j4 = iEntEnd(i)
            If sInVal(j1) = "TEXT" Or sInVal(j1) = "MTEXT" Then
                sEntText = ""
                For k = j1 To j4
                    If sIn(k) = "  3" Or sIn(k) = "  1" Then
                        sEntText = sEntText & sInVal(k)
                    End If
                Next
                ' As in CompEnt8_Mat, the last qualifying note sets the default grade used for
                ' every PL row below.
                If InStr(sEntText, "特記") <> 0 AndAlso (InStr(sEntText, "無") <> 0 Or InStr(sEntText, "な") <> 0) AndAlso InStr(sEntText, "材質") <> 0 Then
                    If InStr(sEntText, "SS400") <> 0 Then
                        sDefGrade = "SS400"
                    End If
                    If InStr(sEntText, "SM400A") <> 0 Then
                        sDefGrade = "SM400A"
                    End If
                    If InStr(sEntText, "SMA400AW") <> 0 Then
                        sDefGrade = "SMA400AW"
                    End If
                End If
                GetMat(sEntText, iGy, sItem)
                If iGy = 0 Then
                    For k = j1 To j4
                        SW.WriteLine(sIn(k))
                        SW.WriteLine(sInVal(k))
                    Next
                Else
                    For k = j1 To j4
                        If sIn(k) = " 62" Then
                            sInVal(k) = "   256"
                        ElseIf sIn(k) = "  8" Then
                            TrimLayerName(sInVal(k))
                            sInVal(k) += "IDXF"
                        End If
                        SW.WriteLine(sIn(k))
                        SW.WriteLine(sInVal(k))
                    Next
                    i1Mat = i1Mat + 1
                    If i1Mat > iMatMax Then
                        iMatMax = iMatMax + 100
                        ReDim Preserve sMatTable(11, iMatMax)
                    End If
                    sMatTable(0, i1Mat) = iGy
                    For j = 1 To iGy
                        sMatTable(j, i1Mat) = sItem(j)
                    Next
                End If
            Else
                For k = j1 To j4
                    SW.WriteLine(sIn(k))
                    SW.WriteLine(sInVal(k))
                Next
            End If
        Next
        SW.WriteLine("  0" + vbCrLf + "ENDSEC")
        Do
            Buff1 = SS.ReadLine()
            Buff2 = SS.ReadLine()
            SW.WriteLine(Buff1)
            SW.WriteLine(Buff2)
        Loop Until Buff1 = "  0" And Buff2 = "EOF"
        SS.Close()
        SW.Close()

        ' Applies the same PL reshaping and sheet output as CompEnt8_Mat, continuing from the
        ' shared iRowMatOut.
        For i = 1 To i1Mat
            iRowMatOut = iRowMatOut + 1
            If sMatTable(2, i) = "PL" Then
                iGy = sMatTable(0, i)
                For j = 1 To iGy
                    sItem(j) = sMatTable(j, i)
                Next
                For j = 3 To iGy + 1
                    sMatTable(j, i) = sItem(j - 1)
                Next
                sMatTable(0, i) = iGy + 1 : sMatTable(2, i) = ""
                If sMatTable(0, i) < 7 Then
                    sMatTable(7, i) = sDefGrade
                    sMatTable(0, i) = 7
                End If
            End If
            For j = 1 To sMatTable(0, i)
                Sh1.Cells(iRowMatOut, 2 + j).Value = sMatTable(j, i)
            Next
        Next
    End Sub


    ''' <summary>
    ''' Layer names longer than 27 characters (251 when ACADVER is not 1009) are cut to 27 (or
    ''' 251), so that the 4-character suffix added by the caller ends them at 31 (or 255) at most.
    ''' Example: a 40-character name under 1009 becomes 27 + 4 = 31.
    ''' </summary>
    Private Sub TrimLayerName(ByRef Bf2 As String)

        ' Bf2 is ByRef, so the cut applies to the caller's array element in place; Len and Left
        ' count characters, not bytes.
        If ACADVER = 1009 Then
            If Len(Bf2) > 27 Then
                Bf2 = Left(Bf2, 27)
            End If
        Else
            If Len(Bf2) > 251 Then
                Bf2 = Left(Bf2, 251)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies sPath to sWPath and replaces every non-negative group 62 colour with sColor, both in
    ''' the LAYER table and in ENTITIES, except on the DEFPOINTS layer. ACADVER chooses the
    ''' encoding: UTF-8 defaults from 1021 up, Shift_JIS for 1009, 1015 and 1018. Any other value
    ''' only increments iErr, and this call writes no file.
    ''' </summary>
    Private Sub ChangeofColors(sColor As String)

        ' Holds 1 while inside the DEFPOINTS layer record or an entity on DEFPOINTS. It carries
        ' over from the table pass into the entity pass until the first group 8 is read.
        Dim iWithinDEP As Integer

        If ACADVER >= 1021 Then
            Using SR As New System.IO.StreamReader(sPath), SW As New System.IO.StreamWriter(sWPath, False)

                ' A file without a LAYER table or an ENTITIES section stops the job for this file
                ' with an error; the copy to EOF ends at the end of the file too.
                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  2" And Buff2 = "LAYER"

                ' In the LAYER table each group 2 value names a new layer, so the flag switches
                ' per layer; the UCase compare makes Defpoints and DEFPOINTS match alike. Negative
                ' colours, which DXF uses for layers that are off, fail the test and are kept.
                ' Example: 62 = -7 stays, while 62 = 3 becomes sColor.
                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 = "  2" And UCase(Buff2) = "DEFPOINTS" Then
                        iWithinDEP = 1
                    End If
                    If Buff1 = "  2" And UCase(Buff2) <> "DEFPOINTS" Then
                        iWithinDEP = 0
                    End If
                    If iWithinDEP = 0 And Buff1 = " 62" Then
                        If Val(Trim$(Buff2)) >= 0 Then
                            Buff2 = sColor
                        End If
                    End If
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  0" And Buff2 = "ENDTAB"

                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"

                ' Applies the same replacement to entities, taking the layer from group 8. A
                ' colour of 256 also passes the test and is replaced.
                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 = "  8" And UCase(Buff2) = "DEFPOINTS" Then
                        iWithinDEP = 1
                    End If
                    If Buff1 = "  8" And UCase(Buff2) <> "DEFPOINTS" Then
                        iWithinDEP = 0
                    End If
                    If iWithinDEP = 0 And Buff1 = " 62" Then
                        If Val(Trim$(Buff2)) >= 0 Then
                            Buff2 = sColor
                        End If
                    End If
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  0" And Buff2 = "ENDSEC"

                ' Copies the rest of the file up to the EOF pair or the end of input.
                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  0" And Buff2 = "EOF" Or SR.EndOfStream

                SR.Close()
                SW.Close()
            End Using
        ElseIf ACADVER = 1018 Or ACADVER = 1015 Or ACADVER = 1009 Then
            ' Runs the same four passes as the branch above, with both files in Shift_JIS.
            Using SR As New System.IO.StreamReader(sPath, System.Text.Encoding.GetEncoding("shift_jis")),
                  SW As New System.IO.StreamWriter(sWPath, False, System.Text.Encoding.GetEncoding("shift_jis"))

                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  2" And Buff2 = "LAYER"

                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 = "  2" And UCase(Buff2) = "DEFPOINTS" Then
                        iWithinDEP = 1
                    End If
                    If Buff1 = "  2" And UCase(Buff2) <> "DEFPOINTS" Then
                        iWithinDEP = 0
                    End If
                    If iWithinDEP = 0 And Buff1 = " 62" Then
                        If Val(Trim$(Buff2)) >= 0 Then
                            Buff2 = sColor
                        End If
                    End If
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  0" And Buff2 = "ENDTAB"

                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"

                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    If Buff1 = "  8" And UCase(Buff2) = "DEFPOINTS" Then
                        iWithinDEP = 1
                    End If
                    If Buff1 = "  8" And UCase(Buff2) <> "DEFPOINTS" Then
                        iWithinDEP = 0
                    End If
                    If iWithinDEP = 0 And Buff1 = " 62" Then
                        If Val(Trim$(Buff2)) >= 0 Then
                            Buff2 = sColor
                        End If
                    End If
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  0" And Buff2 = "ENDSEC"

                Do
                    Buff1 = SR.ReadLine
                    Buff2 = SR.ReadLine
                    SW.WriteLine(Buff1)
                    SW.WriteLine(Buff2)
                Loop Until Buff1 = "  0" And Buff2 = "EOF" Or SR.EndOfStream

                SR.Close()
                SW.Close()
            End Using
        Else
            ' An unsupported ACADVER only counts an error, and sWPath is not touched by this call.
            iErr = iErr + 1
            Exit Sub
        End If

    End Sub

End Class
