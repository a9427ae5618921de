' Adds numbered length labels to a DXF drawing and handles the per-row file work for the
' worksheet. CompEnt8_Dis reads the ENTITIES section of the work file into paired code/value
' arrays and splits it into entities. For each LINE, ARC or LWPOLYLINE on a layer listed in
' sNdLay, it writes TEXT entities that carry a running number at each segment's midpoint, and it
' logs the number, type and scaled length to the active sheet. The entity output goes to sW2Path
' and the header, with an updated $HANDSEED, goes to sW1Path; mergeFile_8 then joins them into
' sAnsPath. ExecInp runs the setup and licence checks and then calls AnsPath_Inp for each row,
' which derives the work paths, checks the version, runs the passes, merges and deletes the work
' files.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop


Partial Public Class Ribbon1


    Inherits RibbonBase


#Region "åvêîíuä∑ï∂éö ÉÅÉCÉì"

#Region "10.8.2 ê}å`Ç™LINEÅAARCÅALWPOLYLINEÇÃåvêîíuä∑ï∂éö"
    ''' <summary>
    ''' Reads sWPath twice: once for the entities and once for the header. It relies on the shared
    ''' fields HANDSEED, DIMLFAC, TEXTSIZE, Htd, sNdLay/ndLay and iRowDisOut, and it updates
    ''' HANDSEED and iRowDisOut as it goes.
    ''' </summary>
    Private Sub CompEnt8_Dis()

        Dim suu1 As Double
        Dim suu2 As Double
        Dim kado As Double
        Dim kado2 As Double
        Dim i, j1, j2, jj1, jjn As Integer

        Dim View_line As Integer                'Kukan Naibu Ichiretu Kazu
        Dim Wrk_Motokukan_Naibu_Jo As Integer   'Motokukan no kukan naibu ichiretu
        Dim Wrk_Motokukan_Naibu_Ju As Integer   'Motokukan no kukan naibu ichiretu
        ' Vertex coordinates indexed from 1. A LINE uses slots 1 and 2, an ARC uses slot 1 as its
        ' centre, and an LWPOLYLINE uses up to NWRKMAX slots, which are regrown per polyline.
        Dim Gx(1000) As Double
        Dim Gy(1000) As Double
        Dim NWRKMAX As Integer = 1000       'Maximum index
        ' Set to 1 when the entity's group 8 layer equals any entry of sNdLay(1..ndLay). Only such
        ' entities get labels.
        Dim SAMEFLG As Integer              '=1 îíàÍì_Ç†ÇË

        Dim wrksuu_no_s_Ln As Integer

        Dim NSAIDAI As Integer          'Maximum quantity of data
        Const NSTEP As Integer = 10000
        Dim MMAXid As Integer
        Const MSTEP As Integer = 1000

        Dim DXFDATIdx() As String
        Dim DXFDATVal() As String
        Dim INAMST() As Integer
        Dim INAMED() As Integer

        Dim objWorksheet As Excel.Worksheet

        ' Starting capacities; index 0 is never used. When these are exceeded, the arrays grow by
        ' NSTEP or MSTEP with ReDim Preserve.
        NSAIDAI = 200000
        MMAXid = 10000
        ReDim DXFDATIdx(NSAIDAI)
        ReDim DXFDATVal(NSAIDAI)

        ReDim INAMST(MMAXid)
        ReDim INAMED(MMAXid)

        objWorksheet = Globals.ThisWorkbook.Application.ActiveSheet

        Dim LineR As String
        Dim srcFileReader As IO.StreamReader
        Dim srcFileWriter As IO.StreamWriter
        Dim srcFileReader_N As IO.StreamReader
        Dim srcFileWriter_N As IO.StreamWriter


        srcFileReader = New System.IO.StreamReader(sWPath)
        srcFileWriter = New System.IO.StreamWriter(sW2Path, False)

        'Kiroku No Bangou Hikitsugi Shori
        iRowDisOut = iRowDisOut + 1
        ' The source path goes in column 2 of a new row. Each label adds one row below it with its
        ' number, type and length.
        objWorksheet.Cells(iRowDisOut, 2).Value = sPath

        'Zw/\_[
        Dim NVASMAX As Integer
        Dim ZU_KEI As Integer

        Dim LWPKAISMAX As Integer

        View_line = 0

        LineR = ""
        Dim LineUnused As String = ""
        Dim LineX As String = ""
        Dim LineT As String = ""
        Dim LineY As String = ""
        Dim LineL As String = ""

        ' Zero means use this drawing's TEXTSIZE. The field keeps the sheet's value, so each file
        ' takes its own height.
        Dim HtdNow As Double = Htd
        If HtdNow = 0 Then
            HtdNow = TEXTSIZE
        End If

        ' The text height is formatted once into LineT and reused as group 40 of every TEXT
        ' written. The second result is not needed.
        Call ConvertStringD(HtdNow, 1.0, LineT, LineUnused)

        ' Skips code/value pairs until the "  2"/"ENTITIES" pair. Two lines are read per pass, so
        ' codes and values must stay in step. Nothing is written here, because the header is
        ' copied in the second pass.
        Do
            Buff1 = srcFileReader.ReadLine
            Buff2 = srcFileReader.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"

        NVASMAX = 0

        ' Stores every pair of the section from index 1. The closing "  0"/"ENDSEC" pair is stored
        ' too, at NVASMAX.
        Do
            NVASMAX = NVASMAX + 1
            If NVASMAX > NSAIDAI Then
                NSAIDAI = NSAIDAI + NSTEP
                ReDim Preserve DXFDATIdx(NSAIDAI)
                ReDim Preserve DXFDATVal(NSAIDAI)
            End If
            DXFDATIdx(NVASMAX) = srcFileReader.ReadLine
            DXFDATVal(NVASMAX) = srcFileReader.ReadLine

        Loop Until DXFDATIdx(NVASMAX) = "  0" And DXFDATVal(NVASMAX) = "ENDSEC"

        'Kukan Kensaku
        Dim NENT_No As Integer      '1 To NENTMAX

        '  Gyou_Wakare
        NENT_No = 0
        ' Index 1 holds the "  0" pair that opens the first entity.
        Wrk_Motokukan_Naibu_Jo = 1

        ' Splits the pairs into entities: each one runs from a "  0" pair up to the pair just
        ' before the next "  0". For example, "  0" codes at 1, 8 and 15 give the ranges 1–7 and
        ' 8–14. The loop stops once the start reaches NVASMAX, so ENDSEC never counts as an
        ' entity.
        Do
            For i = Wrk_Motokukan_Naibu_Jo + 1 To NVASMAX
                If DXFDATIdx(i) = "  0" Then
                    Wrk_Motokukan_Naibu_Ju = i - 1
                    Exit For
                End If
            Next
            NENT_No = NENT_No + 1
            If NENT_No > MMAXid Then
                MMAXid = MMAXid + MSTEP

                ReDim Preserve INAMST(MMAXid)
                ReDim Preserve INAMED(MMAXid)
            End If
            INAMST(NENT_No) = Wrk_Motokukan_Naibu_Jo
            INAMED(NENT_No) = Wrk_Motokukan_Naibu_Ju
            Wrk_Motokukan_Naibu_Jo = Wrk_Motokukan_Naibu_Ju + 1
        Loop While Wrk_Motokukan_Naibu_Jo < NVASMAX

        For wrksuu_no_s_Ln = 1 To NENT_No    '

            Wrk_Motokukan_Naibu_Jo = INAMST(wrksuu_no_s_Ln)
            Wrk_Motokukan_Naibu_Ju = INAMED(wrksuu_no_s_Ln)

            SAMEFLG = 0
            LineR = DXFDATVal(Wrk_Motokukan_Naibu_Jo)

            ' Only these three types are checked against the layer list. Every other type keeps
            ' SAMEFLG at 0 and is copied unchanged.
            If LineR = "LINE" Or LineR = "ARC" Or LineR = "LWPOLYLINE" Then
                'Naibu_Asarabe  Namai no naibu ichiran(NAMAIJ)
                For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                    If DXFDATIdx(jj1) = "  8" Then
                        For jjn = 1 To ndLay
                            If DXFDATVal(jj1) = sNdLay(jjn) Then
                                SAMEFLG = 1
                                Exit For
                            End If
                        Next
                        If SAMEFLG = 1 Then Exit For
                    End If
                Next
            End If

            If SAMEFLG = 0 Then
                For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                    srcFileWriter.WriteLine(DXFDATIdx(jj1))
                    srcFileWriter.WriteLine(DXFDATVal(jj1))
                Next
            Else

                'Ring Kei Shori
                If LineR = "LINE" Then

                    'Kazu_No_UP
                    View_line = View_line + 1

                    ' The layer name is trimmed and given the suffix "IDXF". The label and the
                    ' rewritten LINE both use this new layer. Groups 10/20 hold the start point
                    ' and 11/21 the end point.
                    For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                        If DXFDATIdx(jj1) = "  8" Then
                            Call TrimLayerName(DXFDATVal(jj1))
                            DXFDATVal(jj1) = DXFDATVal(jj1) & "IDXF"
                            LineL = DXFDATVal(jj1)
                        ElseIf DXFDATIdx(jj1) = " 10" Then
                            Gx(1) = Val(DXFDATVal(jj1))
                        ElseIf DXFDATIdx(jj1) = " 11" Then
                            Gx(2) = Val(DXFDATVal(jj1))
                        ElseIf DXFDATIdx(jj1) = " 20" Then
                            Gy(1) = Val(DXFDATVal(jj1))
                        ElseIf DXFDATIdx(jj1) = " 21" Then
                            Gy(2) = Val(DXFDATVal(jj1))
                        End If
                    Next

                    HANDSEED = HANDSEED + 1
                    ' The length is the Euclidean distance scaled by DIMLFAC. For example, (0,0)
                    ' to (3,4) with DIMLFAC 1 gives 5, and the label sits at the midpoint (1.5,
                    ' 2).
                    suu2 = Math.Sqrt((((Gx(2)) - (Gx(1))) ^ 2) + (((Gy(2)) - (Gy(1))) ^ 2)) * DIMLFAC

                    Call ConvertStringD((Gx(1) + Gx(2)) / 2.0, (Gy(1) + Gy(2)) / 2.0, LineX, LineY)

                    ' Each WriteLine that contains vbCrLf emits a group code line and then its
                    ' value. The handle is the hex of the incremented HANDSEED, colour 256 means
                    ' BYLAYER, and group 1 is the running number View_line.
                    srcFileWriter.WriteLine("  0" & vbCrLf & "TEXT")
                    srcFileWriter.WriteLine("  5" & vbCrLf & Hex(HANDSEED))
                    srcFileWriter.WriteLine("100" & vbCrLf & "AcDbEntity")
                    srcFileWriter.WriteLine("  8")
                    srcFileWriter.WriteLine(LineL)
                    srcFileWriter.WriteLine("100" & vbCrLf & "AcDbText")
                    srcFileWriter.WriteLine(" 62" & vbCrLf & "  256")
                    srcFileWriter.WriteLine(" 10" & vbCrLf & LineX)
                    srcFileWriter.WriteLine(" 20" & vbCrLf & LineY)
                    srcFileWriter.WriteLine(" 30" & vbCrLf & "0.0")
                    srcFileWriter.WriteLine(" 40" & vbCrLf & LineT)
                    srcFileWriter.WriteLine("  1" & vbCrLf & Trim(Str(View_line)))
                    srcFileWriter.WriteLine("100" & vbCrLf & "AcDbText")

                    'SANSYOUNNNO  GRID Display
                    iRowDisOut = iRowDisOut + 1
                    ' Column 3 gets the label number, column 4 the entity type and column 5 the
                    ' scaled length.
                    objWorksheet.Cells(iRowDisOut, 3).Value = View_line
                    objWorksheet.Cells(iRowDisOut, 4).Value = LineR
                    objWorksheet.Cells(iRowDisOut, 5).Value = suu2

                ElseIf LineR = "ARC" Then

                    'Kazu_No_UP
                    View_line = View_line + 1

                    ' For an ARC, groups 10/20 hold the centre, 40 the radius, and 50/51 the start
                    ' and end angles in degrees.
                    For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                        If DXFDATIdx(jj1) = "  8" Then
                            Call TrimLayerName(DXFDATVal(jj1))
                            DXFDATVal(jj1) = DXFDATVal(jj1) & "IDXF"
                            LineL = DXFDATVal(jj1)
                        ElseIf DXFDATIdx(jj1) = " 10" Then
                            Gx(1) = Val(DXFDATVal(jj1))
                        ElseIf DXFDATIdx(jj1) = " 20" Then
                            Gy(1) = Val(DXFDATVal(jj1))
                        ElseIf DXFDATIdx(jj1) = " 40" Then
                            suu1 = Val(DXFDATVal(jj1))      'HANKEI
                        ElseIf DXFDATIdx(jj1) = " 50" Then
                            kado = Val(DXFDATVal(jj1))          'Start KAKUDO
                        ElseIf DXFDATIdx(jj1) = " 51" Then
                            kado2 = Val(DXFDATVal(jj1))         'END_KAKUDO
                        End If
                    Next



                    ' Negative angles are first moved into 0–360. If the start still exceeds the
                    ' end, the start is moved down by 360 so the counterclockwise sweep is
                    ' positive. For example, start 350 and end 10 become -10 and 10, a 20° sweep.
                    If kado < 0 Then
                        kado = kado + 360
                    End If

                    If kado2 < 0 Then
                        kado2 = kado2 + 360
                    End If

                    If kado > kado2 Then
                        kado = kado - 360
                    End If

                    kado = kado * Pi / 180
                    kado2 = kado2 * Pi / 180

                    HANDSEED = HANDSEED + 1
                    ' The arc length is radius × sweep in radians × DIMLFAC. For example, radius
                    ' 10 and a 90° sweep give 10·π/2 ≈ 15.708.
                    suu2 = suu1 * (kado2 - kado) * DIMLFAC

                    Dim TH As Double
                    Dim txX As Double
                    Dim txY As Double
                    ' The label sits on the arc at its mid-angle. For the -10°/10° case the
                    ' mid-angle is 0, so the label lands at (centre x + radius, centre y).
                    TH = (kado + kado2) / 2
                    txX = Gx(1) + suu1 * Math.Cos(TH)
                    txY = Gy(1) + suu1 * Math.Sin(TH)

                    Call ConvertStringD(txX, txY, LineX, LineY)

                    srcFileWriter.WriteLine("  0" & vbCrLf & "TEXT")
                    srcFileWriter.WriteLine("  5" & vbCrLf & Hex(HANDSEED))
                    srcFileWriter.WriteLine("100" & vbCrLf & "AcDbEntity")
                    srcFileWriter.WriteLine("  8")
                    srcFileWriter.WriteLine(LineL)
                    srcFileWriter.WriteLine("100" & vbCrLf & "AcDbText")
                    srcFileWriter.WriteLine(" 62" & vbCrLf & "  256")
                    srcFileWriter.WriteLine(" 10" & vbCrLf & LineX)
                    srcFileWriter.WriteLine(" 20" & vbCrLf & LineY)
                    srcFileWriter.WriteLine(" 30" & vbCrLf & "0.0")
                    srcFileWriter.WriteLine(" 40" & vbCrLf & LineT)
                    srcFileWriter.WriteLine("  1" & vbCrLf & Trim(Str(View_line)))
                    srcFileWriter.WriteLine("100" & vbCrLf & "AcDbText")

                    'SANSYOUNNNO  GRID Display
                    iRowDisOut = iRowDisOut + 1
                    objWorksheet.Cells(iRowDisOut, 3).Value = View_line
                    objWorksheet.Cells(iRowDisOut, 4).Value = LineR
                    objWorksheet.Cells(iRowDisOut, 5).Value = suu2

                ElseIf LineR = "LWPOLYLINE" Then

                    ' Cleared so a closed flag from an earlier polyline does not carry over when
                    ' group 70 is absent.
                    ZU_KEI = 0

                    ' Group 90 is the vertex count and 70 holds the flags. A bulge (group 42)
                    ' means the polyline has curved segments, which are not measured: control
                    ' jumps to label 10, which copies the entity without labels and without the
                    ' colour change.
                    For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                        If DXFDATIdx(jj1) = "  8" Then
                            Call TrimLayerName(DXFDATVal(jj1))
                            DXFDATVal(jj1) = DXFDATVal(jj1) & "IDXF"
                            LineL = DXFDATVal(jj1)
                        ElseIf DXFDATIdx(jj1) = " 90" Then
                            LWPKAISMAX = Val(DXFDATVal(jj1))
                        ElseIf DXFDATIdx(jj1) = " 70" Then
                            ZU_KEI = Val(DXFDATVal(jj1))      'Tuuka/hikei hyoji
                        ElseIf DXFDATIdx(jj1) = " 42" Then
                            GoTo 10
                        End If
                    Next


                    ' The +1 leaves room for the repeated first vertex of a closed polyline. No
                    ' Preserve is needed because the arrays are refilled right after.
                    If LWPKAISMAX + 1 > NWRKMAX Then
                        NWRKMAX = LWPKAISMAX + 1
                        ReDim Gx(NWRKMAX)
                        ReDim Gy(NWRKMAX)
                    End If

                    ' Vertices fill from index 1. j2 advances only on group 20, so each x must
                    ' come before its y.
                    j2 = 1

                    For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                        If DXFDATIdx(jj1) = " 10" Then
                            Gx(j2) = Val(DXFDATVal(jj1))
                        ElseIf DXFDATIdx(jj1) = " 20" Then
                            Gy(j2) = Val(DXFDATVal(jj1))
                            j2 = j2 + 1
                        End If
                    Next

                    ' Bit 1 of the flag marks a closed polyline. The first vertex is then appended
                    ' so the closing segment is measured too.
                    If (ZU_KEI And 1) = 1 Then
                        ' For example, a closed polyline with 4 vertices becomes 5 points with
                        ' Gx(5)=Gx(1), which gives 4 measured segments instead of 3.
                        LWPKAISMAX = LWPKAISMAX + 1
                        Gx(LWPKAISMAX) = Gx(1)
                        Gy(LWPKAISMAX) = Gy(1)
                    End If


                    ' One label per segment from vertex j1 to j1+1, placed at its midpoint. The
                    ' type is written only on the first segment's row, so a polyline's rows read
                    ' as one group.
                    For j1 = 1 To LWPKAISMAX - 1
                        View_line = View_line + 1
                        HANDSEED = HANDSEED + 1
                        suu2 = Math.Sqrt(((Gx(j1 + 1) - Gx(j1)) ^ 2 + (Gy(j1 + 1) - Gy(j1)) ^ 2)) * DIMLFAC

                        Call ConvertStringD((Gx(j1) + Gx(j1 + 1)) / 2.0, (Gy(j1) + Gy(j1 + 1)) / 2.0, LineX, LineY)

                        srcFileWriter.WriteLine("  0" & vbCrLf & "TEXT")
                        srcFileWriter.WriteLine("  5" & vbCrLf & Hex(HANDSEED))
                        srcFileWriter.WriteLine("100" & vbCrLf & "AcDbEntity")
                        srcFileWriter.WriteLine("  8")
                        srcFileWriter.WriteLine(LineL)
                        srcFileWriter.WriteLine("100" & vbCrLf & "AcDbText")
                        srcFileWriter.WriteLine(" 62" & vbCrLf & "  256")
                        srcFileWriter.WriteLine(" 10" & vbCrLf & LineX)
                        srcFileWriter.WriteLine(" 20" & vbCrLf & LineY)
                        srcFileWriter.WriteLine(" 30" & vbCrLf & "0.0")
                        srcFileWriter.WriteLine(" 40" & vbCrLf & LineT)
                        srcFileWriter.WriteLine("  1" & vbCrLf & Trim(Str(View_line)))
                        srcFileWriter.WriteLine("100" & vbCrLf & "AcDbText")

                        'SANSYOUNNNO  GRID Display
                        iRowDisOut = iRowDisOut + 1
                        objWorksheet.Cells(iRowDisOut, 3).Value = View_line
                        If j1 = 1 Then
                            objWorksheet.Cells(iRowDisOut, 4).Value = LineR
                        End If
                        objWorksheet.Cells(iRowDisOut, 5).Value = suu2
                    Next
                End If


                ' Every group 62 of a labelled entity is set to 256, so the entity takes its
                ' layer's colour when it is copied below.
                For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                    If DXFDATIdx(jj1) = " 62" Then
                        DXFDATVal(jj1) = "   256"
                    End If
                Next

10:
                ' Target of the bulge jump. The matched entity, with its renamed layer, is written
                ' after its labels.
                For jj1 = Wrk_Motokukan_Naibu_Jo To Wrk_Motokukan_Naibu_Ju
                    srcFileWriter.WriteLine(DXFDATIdx(jj1))
                    srcFileWriter.WriteLine(DXFDATVal(jj1))
                Next

            End If

        Next

        ' The ENDSEC pair was never treated as an entity, so it is written here to close the
        ' section.
        srcFileWriter.WriteLine("  0" & vbCrLf & "ENDSEC")

        ' Copies the remaining sections through the EOF pair, or to the end of the file, unchanged.
        Do
            Buff1 = srcFileReader.ReadLine
            Buff2 = srcFileReader.ReadLine
            srcFileWriter.WriteLine(Buff1)
            srcFileWriter.WriteLine(Buff2)

        Loop Until Buff1 = "  0" And Buff2 = "EOF" Or srcFileReader.EndOfStream

        srcFileReader.Close()
        srcFileWriter.Close()

        '$HANDSEED
        srcFileReader_N = New System.IO.StreamReader(sWPath)
        ' The second pass copies the header pairs into sW1Path, up to and including "
        ' 2"/"ENTITIES". By then HANDSEED equals the last handle given to a label, so adding 1
        ' stores the next free handle. For example, a last label handle of 2F0 writes $HANDSEED
        ' 2F1.
        srcFileWriter_N = New System.IO.StreamWriter(sW1Path, False)

        Do While srcFileReader_N.Peek <> -1
            Buff1 = srcFileReader_N.ReadLine
            Buff2 = srcFileReader_N.ReadLine
            srcFileWriter_N.WriteLine(Buff1)
            srcFileWriter_N.WriteLine(Buff2)

            If Buff1 = "  2" And Buff2 = "ENTITIES" Then
                Exit Do
            ElseIf Buff2 = "$HANDSEED" Then
                Buff1 = srcFileReader_N.ReadLine
                Buff2 = srcFileReader_N.ReadLine
                If View_line <> 0 Then
                    HANDSEED = HANDSEED + 1
                End If
                Buff2 = Hex(HANDSEED)
                srcFileWriter_N.WriteLine(Buff1)
                srcFileWriter_N.WriteLine(Buff2)
            End If


        Loop

        srcFileReader_N.Close()
        srcFileWriter_N.Close()

        ' The old result is removed first. mergeFile_8 then joins the header part with the entity
        ' and trailing part.
        If (System.IO.File.Exists(sAnsPath) = True) Then
            System.IO.File.Delete(sAnsPath)
        End If
        Call mergeFile_8(sW1Path, sW2Path, sAnsPath)


    End Sub

#End Region

#Region "ï∂éöóÒ → êîílÅiï∂éöåvéZÅj"
    ''' <summary>
    ''' Formats two numbers as DXF text through Decimal, which Str writes as plain digits. Trim
    ''' removes Str's leading space for positive values. If a decimal point is present, the text is
    ''' cut to 17 characters, or to 18 when the value is not positive, which leaves room for the
    ''' minus sign. For example, "123.4567890123456789" becomes "123.4567890123456".
    ''' </summary>
    Private Sub ConvertStringD(ByVal X As Object, ByVal Y As Object, ByRef sX As Object, ByRef sY As Object)

        sX = Trim(Str(CDec(X)))
        sY = Trim(Str(CDec(Y)))

        Dim ix1 As Integer
        Dim iy1 As Integer

        ix1 = InStr(sX, ".")
        iy1 = InStr(sY, ".")


        If ix1 <> 0 Then
            If X > 0 Then
                sX = Left(sX, 17)
            Else
                sX = Left(sX, 18)
            End If

        End If

        If iy1 <> 0 Then
            If Y > 0 Then
                sY = Left(sY, 17)
            Else
                sY = Left(sY, 18)
            End If

        End If

    End Sub
#End Region
#End Region

#Region "ì¸óÕÉRÉeÉ[ÉyÅ[ÉWÉÅÉCÉìèàóù"
    ''' <summary>
    ''' Steps run in order: sheet cleanup, settings, licence check, then InMain. A licence failure
    ''' or an InMain error sets iErr and stops the run before any file is processed.
    ''' </summary>
    Private Sub ExecInp()
        'èàóù
        Dim i As Integer

        Call CleanCells()               '11. é¿çsÇ∑ÇÈëOÇ…
        Call IniSet()                           'Chokusen Sen Atuke

        'ここに、初期処理
        Call ChekLicense()
        If iLicense <> 0 Then  '正規のライセンス形式でない場合
            iErr += 1
            Exit Sub
        End If

        Call InMain()
        If iErr Then Exit Sub

        '<寸法表示>の　Loop 初期化

        iRowInp = 11
        ' DXF entry i is read from sheet row 11+i, so rows 12 to 11+MaxDxfFile are processed.
        For i = 1 To MaxDxfFile Step 1
            iRowInp = iRowInp + 1
            Call AnsPath_Inp(iRowInp)
        Next


    End Sub

#End Region
#Region "Answer filepath 表示マクロ"

    '/********************************************************/
    '/*   回答書きファイルパス指定           */
    '/********************************************************/
    Private Sub AnsPath_Inp(ByVal iRow As Integer)
        Dim objWorksheet As Excel.Worksheet
        Try
            objWorksheet = Globals.ThisWorkbook.Application.ActiveSheet
            ' Column 5 is cleared first so a stale result path never remains after a failure. A
            ' blank path in column 2 skips the row without counting an error.
            objWorksheet.Cells(iRow, 5).Value = ""

            sPath = objWorksheet.Cells(iRow, 2).Value

            If Trim(sPath) = "" Then Exit Sub

            '<寸法表示>の　ファイルが　存在するか確認する
            If (Not System.IO.File.Exists(sPath)) Then
                ' A missing source file puts a red message in column 4 and counts one error. Later
                ' rows are still processed.
                objWorksheet.Cells(iRow, 4).Value = Trim("DXFファイルが見つかりません。")
                objWorksheet.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr += 1
                Exit Sub
            End If

            'Wファイル
            sWPath = Left(sPath, Len(sPath) - 4) & "_W.DXF"
            sW1Path = Left(sPath, Len(sPath) - 4) & "_W1.DXF"
            sW2Path = Left(sPath, Len(sPath) - 4) & "_W2.DXF"
            sAnsPath = Left(sPath, Len(sPath) - 4) & "_AInp.DXF"

            'ファイルのバージョンの認識

            Call RdHeader()

            Call ChangeofColors("     7")


            ' Files below this ACADVER get a red message in column 4 and are not processed.
            If ACADVER >= 1021 Then
                'Wfile
                Call AddLayer8()
            Else
                objWorksheet.Cells(iRow, 4).Value = Trim("このDXFのバージョンは処理できません。")
                objWorksheet.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr += 1
                Exit Sub
            End If

            ' Call subroutine 1
            If ACADVER >= 1021 Then Call CompBlk8_Inp()
            'Call subroutine 2
            If ACADVER >= 1021 Then Call CompEnt8_Inp()

            ' After the block and entity passes, the two parts are merged into sAnsPath. The three
            ' work files are then deleted, so only the result remains, and its path is shown in
            ' column 5.
            If System.IO.File.Exists(sAnsPath) = True Then
                System.IO.File.Delete(sAnsPath)
            End If
            Call mergeFile_8(sW1Path, sW2Path, sAnsPath)

            If System.IO.File.Exists(sWPath) = True Then
                System.IO.File.Delete(sWPath)
            End If

            If System.IO.File.Exists(sW1Path) = True Then
                System.IO.File.Delete(sW1Path)
            End If
            If System.IO.File.Exists(sW2Path) = True Then
                System.IO.File.Delete(sW2Path)
            End If


            objWorksheet.Cells(iRow, 5).Value = sAnsPath

        Catch ex As Exception
            ' Any exception in this row shows its message and counts as an error instead of
            ' stopping the whole loop in ExecInp.
            System.Windows.Forms.MessageBox.Show("[寸法上書]処理で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr += 1
        End Try


    End Sub


#End Region

End Class
