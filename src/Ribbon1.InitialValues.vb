' Sets the ribbon class's shared working state to its starting values through the single procedure
' IniSet. IniSet first zeroes counters, error and colour components and the paired lists, then
' gives the drawing settings their non-zero defaults. Next it fills three parallel arrays, Rdxf,
' Gdxf and Bdxf, with the red, green and blue parts of colour numbers 1 to 255, and fills two
' character lookup arrays from fixed literals. Last it fills the two-dimensional Mark table with
' ten rows of 47 two-character strings. Every value lands in a class-level field, so other members
' of the class read these defaults from the fields rather than from parameters or a return value.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Drawing
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices


Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Takes no arguments and returns nothing; its only effect is on class-level fields. Each fixed
    ''' table is written slot by slot from literals, so calling it again produces the same table
    ''' contents. Slots outside the assigned ranges are left as they were: index 0 of the colour
    ''' arrays, slot 0 of the two character arrays, and column 0 of every Mark row.
    ''' </summary>
    Private Sub IniSet()
        iLicense = 0       '0 Unlimited, 1 for iEntLim license
        ' The error code starts at 0 before any other work reads it.
        iErr = 0
        ' The three working colour components start at 0, which in this file's red-green-blue
        ' order is the same triple as table entry 7 below.
        iRed = 0
        iGreen = 0
        iBlue = 0
        ' All six nFile counters, including the nFileRevOld counter, restart at zero here, at the
        ' same time as the lists below are reset.
        nFileLay = 0
        nFileMat = 0
        nFileRev = 0
        nFileDis = 0
        nFileInp = 0
        nFileRevOld = 0
        ' Each count is zeroed next to the ClaS1 calls for the list or lists it goes with: nlLay
        ' with both sNLay and sCNLay, which share the bound MaxLay_Lay. Keep a count and its lists
        ' together when editing this block, so that one is never reset without the other.
        nlLay = 0
        ClaS1(sNLay, MaxLay_Lay, "")
        ClaS1(sCNLay, MaxLay_Lay, "")
        ' nKwd pairs with sKwd, whose call uses its own bound constant, MaxKwd_Mat, not the layer
        ' bound above.
        nKwd = 0
        ClaS1(sKwd, MaxKwd_Mat, "")
        ' ndLay pairs with sNdLay. That list is bounded by MaxLay_Dis rather than MaxLay_Lay, so
        ' its size can differ from sNLay's.
        ndLay = 0
        ClaS1(sNdLay, MaxLay_Dis, "")
        ' Htd is zeroed on its own, with no list call beside it.
        Htd = 0
        ' sColor is passed the fixed bound 2 instead of a named constant like the other lists, so
        ' changing its size means editing this literal.
        ClaS1(sColor, 2, "")
        ' ACADVER, AUNIT and HANDSEED start at 0. DIMLFAC and DIMSCALE start at 1 and TEXTSIZE at
        ' 2.5. These three are the only scalars this method sets to a non-zero value.
        ACADVER = 0
        AUNIT = 0
        ' Both factors start at 1, unlike the cleared counters around them, so they hold a
        ' non-zero default from the start.
        DIMLFAC = 1
        DIMSCALE = 1
        HANDSEED = 0
        ' TEXTSIZE is the only fractional default set in this method.
        TEXTSIZE = 2.5
        ' Both text buffers are set to empty strings, so no text left over from earlier use
        ' carries into the next run.
        Buff1 = "" : Buff2 = ""
        '     Std color                      Std interpolated color
        '     RdxF  GdxF  BdxF               RdxF  GdxF  BdxF
        Rdxf(1) = 255 : Gdxf(1) = 0 : Bdxf(1) = 0        '1 Red
        ' Entries 1 to 7 hold each channel at either 0 or 255 only; the table is 1-based, and
        ' nothing here writes index 0 of Rdxf, Gdxf or Bdxf.
        Rdxf(2) = 255 : Gdxf(2) = 255 : Bdxf(2) = 0        '2 Yellow
        Rdxf(3) = 0 : Gdxf(3) = 255 : Bdxf(3) = 0        '3 Green
        Rdxf(4) = 0 : Gdxf(4) = 255 : Bdxf(4) = 255        '4 Cyan
        Rdxf(5) = 0 : Gdxf(5) = 0 : Bdxf(5) = 255        '5 Blue
        Rdxf(6) = 255 : Gdxf(6) = 0 : Bdxf(6) = 255        '6 Magenta
        ' Entry 7 is the all-zero triple, the opposite end of the scale from entry 255.
        Rdxf(7) = 0 : Gdxf(7) = 0 : Bdxf(7) = 0        '7 Black
        ' Entries 8 and 9 are greys, with all three channels equal, lying between black (7) and
        ' white (255).
        Rdxf(8) = 128 : Gdxf(8) = 128 : Bdxf(8) = 128        '8    128  128  128
        Rdxf(9) = 192 : Gdxf(9) = 192 : Bdxf(9) = 192        '9    192  192  192
        ' From 10 to 249 the entries come in 24 blocks of ten, one block per hue, stepping round
        ' the hue circle in 15-degree steps: red at 10, yellow at 50, green at 90, cyan at 130,
        ' blue at 170 and magenta at 210. Each of these pure block starts repeats one of entries 1
        ' to 6, so 10 equals 1, 50 equals 2, 90 equals 3, and so on.
        Rdxf(10) = 255 : Gdxf(10) = 0 : Bdxf(10) = 0        '10    255    0    0
        ' Each odd entry is the even entry before it blended halfway toward white. For 11, red
        ' stays at 255, while green and blue each go from 0 to about (0+255)/2, which is stored as
        ' 127.
        Rdxf(11) = 255 : Gdxf(11) = 127 : Bdxf(11) = 127        '11    255  127  127
        ' Within a block, each even/odd pair is the block's first pair scaled by about 1, 0.8,
        ' 0.6, 0.5 and 0.3, giving a strongest channel of 255, 204, 152, 127 and 76. Entry 13 is
        ' entry 11 times 0.8: 255*0.8=204 and 127*0.8≈102.
        Rdxf(12) = 204 : Gdxf(12) = 0 : Bdxf(12) = 0        '12    204    0    0
        Rdxf(13) = 204 : Gdxf(13) = 102 : Bdxf(13) = 102        '13    204  102  102
        Rdxf(14) = 152 : Gdxf(14) = 0 : Bdxf(14) = 0        '14    152    0    0
        Rdxf(15) = 152 : Gdxf(15) = 76 : Bdxf(15) = 76        '15    152   76   76
        ' Pair 16/17 is the 127 level, about half strength. Entry 17's 63 is about half of entry
        ' 11's 127.
        Rdxf(16) = 127 : Gdxf(16) = 0 : Bdxf(16) = 0        '16    127    0    0
        Rdxf(17) = 127 : Gdxf(17) = 63 : Bdxf(17) = 63        '17    127   63   63
        ' The last pair of each block is the darkest, at roughly 0.3. Entry 18 is 255*0.3≈76, and
        ' entry 19 is 127*0.3≈38.
        Rdxf(18) = 76 : Gdxf(18) = 0 : Bdxf(18) = 0        '18     76    0    0
        Rdxf(19) = 76 : Gdxf(19) = 38 : Bdxf(19) = 38        '19     76   38   38
        ' Block 20 is the first step past red toward yellow. Green 63 is about a quarter of 255,
        ' which puts the hue near 60*63/255≈15 degrees.
        Rdxf(20) = 255 : Gdxf(20) = 63 : Bdxf(20) = 0        '20    255   63    0
        ' Pale partner 21 uses the same blend as 11: green becomes 63+(255-63)/2=159, and blue
        ' becomes 0+127.5, stored as 127.
        Rdxf(21) = 255 : Gdxf(21) = 159 : Bdxf(21) = 127        '21    255  159  127
        Rdxf(22) = 204 : Gdxf(22) = 51 : Bdxf(22) = 0        '22    204   51    0
        Rdxf(23) = 204 : Gdxf(23) = 127 : Bdxf(23) = 102        '23    204  127  102
        Rdxf(24) = 152 : Gdxf(24) = 38 : Bdxf(24) = 0        '24    152   38    0
        Rdxf(25) = 152 : Gdxf(25) = 95 : Bdxf(25) = 76        '25    152   95   76
        Rdxf(26) = 127 : Gdxf(26) = 31 : Bdxf(26) = 0        '26    127   31    0
        Rdxf(27) = 127 : Gdxf(27) = 79 : Bdxf(27) = 63        '27    127   79   63
        Rdxf(28) = 76 : Gdxf(28) = 19 : Bdxf(28) = 0        '28     76   19    0
        ' Entry 29 is entry 21 at about 0.3: 255→76, 159→47 and 127→38, so the darkest pale entry
        ' keeps the same channel proportions.
        Rdxf(29) = 76 : Gdxf(29) = 47 : Bdxf(29) = 38        '29     76   47   38
        ' Block 30 lies at 30 degrees, because green 127 is half of red 255. Its pale entry 31
        ' works out as 127+(255-127)/2=191 for green.
        Rdxf(30) = 255 : Gdxf(30) = 127 : Bdxf(30) = 0        '30    255  127    0
        Rdxf(31) = 255 : Gdxf(31) = 191 : Bdxf(31) = 127        '31    255  191  127
        Rdxf(32) = 204 : Gdxf(32) = 102 : Bdxf(32) = 0        '32    204  102    0
        Rdxf(33) = 204 : Gdxf(33) = 153 : Bdxf(33) = 102        '33    204  153  102
        Rdxf(34) = 152 : Gdxf(34) = 76 : Bdxf(34) = 0        '34    152   76    0
        Rdxf(35) = 152 : Gdxf(35) = 114 : Bdxf(35) = 76        '35    152  114   76
        Rdxf(36) = 127 : Gdxf(36) = 63 : Bdxf(36) = 0        '36    127   63    0
        Rdxf(37) = 127 : Gdxf(37) = 95 : Bdxf(37) = 63        '37    127   95   63
        Rdxf(38) = 76 : Gdxf(38) = 38 : Bdxf(38) = 0        '38     76   38    0
        Rdxf(39) = 76 : Gdxf(39) = 57 : Bdxf(39) = 38        '39     76   57   38
        ' Block 40 lies at 45 degrees, with green 191 at three quarters of red.
        Rdxf(40) = 255 : Gdxf(40) = 191 : Bdxf(40) = 0        '40    255  191    0
        Rdxf(41) = 255 : Gdxf(41) = 223 : Bdxf(41) = 127        '41    255  223  127
        Rdxf(42) = 204 : Gdxf(42) = 153 : Bdxf(42) = 0        '42    204  153    0
        Rdxf(43) = 204 : Gdxf(43) = 178 : Bdxf(43) = 102        '43    204  178  102
        Rdxf(44) = 152 : Gdxf(44) = 114 : Bdxf(44) = 0        '44    152  114    0
        Rdxf(45) = 152 : Gdxf(45) = 133 : Bdxf(45) = 76        '45    152  133   76
        Rdxf(46) = 127 : Gdxf(46) = 95 : Bdxf(46) = 0        '46    127   95    0
        Rdxf(47) = 127 : Gdxf(47) = 111 : Bdxf(47) = 63        '47    127  111   63
        Rdxf(48) = 76 : Gdxf(48) = 57 : Bdxf(48) = 0        '48     76   57    0
        Rdxf(49) = 76 : Gdxf(49) = 66 : Bdxf(49) = 38        '49     76   66   38
        ' Block 50 is pure yellow and matches entry 2. From here on red falls while green stays at
        ' full strength.
        Rdxf(50) = 255 : Gdxf(50) = 255 : Bdxf(50) = 0        '50    255  255    0
        Rdxf(51) = 255 : Gdxf(51) = 255 : Bdxf(51) = 127        '51    255  255  127
        Rdxf(52) = 204 : Gdxf(52) = 204 : Bdxf(52) = 0        '52    204  204    0
        Rdxf(53) = 204 : Gdxf(53) = 204 : Bdxf(53) = 102        '53    204  204  102
        Rdxf(54) = 152 : Gdxf(54) = 152 : Bdxf(54) = 0        '54    152  152    0
        Rdxf(55) = 152 : Gdxf(55) = 152 : Bdxf(55) = 76        '55    152  152   76
        Rdxf(56) = 127 : Gdxf(56) = 127 : Bdxf(56) = 0        '56    127  127    0
        Rdxf(57) = 127 : Gdxf(57) = 127 : Bdxf(57) = 63        '57    127  127   63
        Rdxf(58) = 76 : Gdxf(58) = 76 : Bdxf(58) = 0        '58     76   76    0
        Rdxf(59) = 76 : Gdxf(59) = 76 : Bdxf(59) = 38        '59     76   76   38
        ' Block 60 mirrors block 40 across yellow, with red 191 and green 255. The blocks between
        ' the pure hues always split the gap in quarter steps of 63, 127 and 191.
        Rdxf(60) = 191 : Gdxf(60) = 255 : Bdxf(60) = 0        '60    191  255    0
        Rdxf(61) = 223 : Gdxf(61) = 255 : Bdxf(61) = 127        '61    223  255  127
        Rdxf(62) = 153 : Gdxf(62) = 204 : Bdxf(62) = 0        '62    153  204    0
        Rdxf(63) = 178 : Gdxf(63) = 204 : Bdxf(63) = 102        '63    178  204  102
        Rdxf(64) = 114 : Gdxf(64) = 152 : Bdxf(64) = 0        '64    114  152    0
        Rdxf(65) = 133 : Gdxf(65) = 152 : Bdxf(65) = 76        '65    133  152   76
        Rdxf(66) = 95 : Gdxf(66) = 127 : Bdxf(66) = 0        '66     95  127    0
        Rdxf(67) = 111 : Gdxf(67) = 127 : Bdxf(67) = 63        '67    111  127   63
        Rdxf(68) = 57 : Gdxf(68) = 76 : Bdxf(68) = 0        '68     57   76    0
        Rdxf(69) = 66 : Gdxf(69) = 76 : Bdxf(69) = 38        '69     66   76   38
        Rdxf(70) = 127 : Gdxf(70) = 255 : Bdxf(70) = 0        '70    127  255    0
        Rdxf(71) = 191 : Gdxf(71) = 255 : Bdxf(71) = 127        '71    191  255  127
        Rdxf(72) = 102 : Gdxf(72) = 204 : Bdxf(72) = 0        '72    102  204    0
        Rdxf(73) = 153 : Gdxf(73) = 204 : Bdxf(73) = 102        '73    153  204  102
        Rdxf(74) = 76 : Gdxf(74) = 152 : Bdxf(74) = 0        '74     76  152    0
        Rdxf(75) = 114 : Gdxf(75) = 152 : Bdxf(75) = 76        '75    114  152   76
        Rdxf(76) = 63 : Gdxf(76) = 127 : Bdxf(76) = 0        '76     63  127    0
        Rdxf(77) = 95 : Gdxf(77) = 127 : Bdxf(77) = 63        '77     95  127   63
        Rdxf(78) = 38 : Gdxf(78) = 76 : Bdxf(78) = 0        '78     38   76    0
        Rdxf(79) = 57 : Gdxf(79) = 76 : Bdxf(79) = 38        '79     57   76   38
        Rdxf(80) = 63 : Gdxf(80) = 255 : Bdxf(80) = 0        '80     63  255    0
        Rdxf(81) = 159 : Gdxf(81) = 255 : Bdxf(81) = 127        '81    159  255  127
        Rdxf(82) = 51 : Gdxf(82) = 204 : Bdxf(82) = 0        '82     51  204    0
        Rdxf(83) = 127 : Gdxf(83) = 204 : Bdxf(83) = 102        '83    127  204  102
        Rdxf(84) = 38 : Gdxf(84) = 152 : Bdxf(84) = 0        '84     38  152    0
        Rdxf(85) = 95 : Gdxf(85) = 152 : Bdxf(85) = 76        '85     95  152   76
        Rdxf(86) = 31 : Gdxf(86) = 127 : Bdxf(86) = 0        '86     31  127    0
        Rdxf(87) = 79 : Gdxf(87) = 127 : Bdxf(87) = 63        '87     79  127   63
        Rdxf(88) = 19 : Gdxf(88) = 76 : Bdxf(88) = 0        '88     19   76    0
        Rdxf(89) = 47 : Gdxf(89) = 76 : Bdxf(89) = 38        '89     47   76   38
        ' Block 90 is pure green (entry 3). From here blue rises while green stays at 255.
        Rdxf(90) = 0 : Gdxf(90) = 255 : Bdxf(90) = 0        '90      0  255    0
        Rdxf(91) = 127 : Gdxf(91) = 255 : Bdxf(91) = 127        '91    127  255  127
        Rdxf(92) = 0 : Gdxf(92) = 204 : Bdxf(92) = 0        '92      0  204    0
        Rdxf(93) = 102 : Gdxf(93) = 204 : Bdxf(93) = 102        '93    102  204  102
        Rdxf(94) = 0 : Gdxf(94) = 152 : Bdxf(94) = 0        '94      0  152    0
        Rdxf(95) = 76 : Gdxf(95) = 152 : Bdxf(95) = 76        '95     76  152   76
        Rdxf(96) = 0 : Gdxf(96) = 127 : Bdxf(96) = 0        '96      0  127    0
        Rdxf(97) = 63 : Gdxf(97) = 127 : Bdxf(97) = 63        '97     63  127   63
        Rdxf(98) = 0 : Gdxf(98) = 76 : Bdxf(98) = 0        '98      0   76    0
        Rdxf(99) = 38 : Gdxf(99) = 76 : Bdxf(99) = 38        '99     38   76   38
        ' Block 130 is pure cyan (entry 4). After it, green falls toward zero with blue at 255.
        Rdxf(100) = 0 : Gdxf(100) = 255 : Bdxf(100) = 63        '100      0  255   63
        Rdxf(101) = 127 : Gdxf(101) = 255 : Bdxf(101) = 159        '101    127  255  159
        Rdxf(102) = 0 : Gdxf(102) = 204 : Bdxf(102) = 51        '102      0  204   51
        Rdxf(103) = 102 : Gdxf(103) = 204 : Bdxf(103) = 127        '103    102  204  127
        Rdxf(104) = 0 : Gdxf(104) = 152 : Bdxf(104) = 38        '104      0  152   38
        Rdxf(105) = 76 : Gdxf(105) = 152 : Bdxf(105) = 95        '105     76  152   95
        Rdxf(106) = 0 : Gdxf(106) = 127 : Bdxf(106) = 31        '106      0  127   31
        Rdxf(107) = 63 : Gdxf(107) = 127 : Bdxf(107) = 79        '107     63  127   79
        Rdxf(108) = 0 : Gdxf(108) = 76 : Bdxf(108) = 19        '108      0   76   19
        Rdxf(109) = 38 : Gdxf(109) = 76 : Bdxf(109) = 47        '109     38   76   47
        ' Block 140 lies at about 195 degrees: 240-60*191/255≈195.
        Rdxf(110) = 0 : Gdxf(110) = 255 : Bdxf(110) = 127        '110      0  255  127
        Rdxf(111) = 127 : Gdxf(111) = 255 : Bdxf(111) = 191        '111    127  255  191
        Rdxf(112) = 0 : Gdxf(112) = 204 : Bdxf(112) = 102        '112      0  204  102
        Rdxf(113) = 102 : Gdxf(113) = 204 : Bdxf(113) = 153        '113    102  204  153
        Rdxf(114) = 0 : Gdxf(114) = 152 : Bdxf(114) = 76        '114      0  152   76
        Rdxf(115) = 76 : Gdxf(115) = 152 : Bdxf(115) = 114        '115     76  152  114
        Rdxf(116) = 0 : Gdxf(116) = 127 : Bdxf(116) = 63        '116      0  127   63
        Rdxf(117) = 63 : Gdxf(117) = 127 : Bdxf(117) = 95        '117     63  127   95
        Rdxf(118) = 0 : Gdxf(118) = 76 : Bdxf(118) = 38        '118      0   76   38
        Rdxf(119) = 38 : Gdxf(119) = 76 : Bdxf(119) = 57        '119     38   76   57
        Rdxf(120) = 0 : Gdxf(120) = 255 : Bdxf(120) = 191        '120      0  255  191
        Rdxf(121) = 127 : Gdxf(121) = 255 : Bdxf(121) = 223        '121    127  255  223
        Rdxf(122) = 0 : Gdxf(122) = 204 : Bdxf(122) = 153        '122      0  204  153
        Rdxf(123) = 102 : Gdxf(123) = 204 : Bdxf(123) = 178        '123    102  204  178
        Rdxf(124) = 0 : Gdxf(124) = 152 : Bdxf(124) = 114        '124      0  152  114
        Rdxf(125) = 76 : Gdxf(125) = 152 : Bdxf(125) = 133        '125     76  152  133
        Rdxf(126) = 0 : Gdxf(126) = 127 : Bdxf(126) = 95        '126      0  127   95
        Rdxf(127) = 63 : Gdxf(127) = 127 : Bdxf(127) = 111        '127     63  127  111
        Rdxf(128) = 0 : Gdxf(128) = 76 : Bdxf(128) = 57        '128      0   76   57
        Rdxf(129) = 38 : Gdxf(129) = 76 : Bdxf(129) = 66        '129     38   76   66
        ' Block 170 is pure blue (entry 5). After it, red rises with blue at 255.
        Rdxf(130) = 0 : Gdxf(130) = 255 : Bdxf(130) = 255        '130      0  255  255
        Rdxf(131) = 127 : Gdxf(131) = 255 : Bdxf(131) = 255        '131    127  255  255
        Rdxf(132) = 0 : Gdxf(132) = 204 : Bdxf(132) = 204        '132      0  204  204
        Rdxf(133) = 102 : Gdxf(133) = 204 : Bdxf(133) = 204        '133    102  204  204
        Rdxf(134) = 0 : Gdxf(134) = 152 : Bdxf(134) = 152        '134      0  152  152
        Rdxf(135) = 76 : Gdxf(135) = 152 : Bdxf(135) = 152        '135     76  152  152
        Rdxf(136) = 0 : Gdxf(136) = 127 : Bdxf(136) = 127        '136      0  127  127
        Rdxf(137) = 63 : Gdxf(137) = 127 : Bdxf(137) = 127        '137     63  127  127
        Rdxf(138) = 0 : Gdxf(138) = 76 : Bdxf(138) = 76        '138      0   76   76
        Rdxf(139) = 38 : Gdxf(139) = 76 : Bdxf(139) = 76        '139     38   76   76
        Rdxf(140) = 0 : Gdxf(140) = 191 : Bdxf(140) = 255        '140      0  191  255
        Rdxf(141) = 127 : Gdxf(141) = 223 : Bdxf(141) = 255        '141    127  223  255
        Rdxf(142) = 0 : Gdxf(142) = 153 : Bdxf(142) = 204        '142      0  153  204
        Rdxf(143) = 102 : Gdxf(143) = 178 : Bdxf(143) = 204        '143    102  178  204
        Rdxf(144) = 0 : Gdxf(144) = 114 : Bdxf(144) = 152        '144      0  114  152
        Rdxf(145) = 76 : Gdxf(145) = 133 : Bdxf(145) = 152        '145     76  133  152
        Rdxf(146) = 0 : Gdxf(146) = 95 : Bdxf(146) = 127        '146      0   95  127
        Rdxf(147) = 63 : Gdxf(147) = 111 : Bdxf(147) = 127        '147     63  111  127
        Rdxf(148) = 0 : Gdxf(148) = 57 : Bdxf(148) = 76        '148      0   57   76
        Rdxf(149) = 38 : Gdxf(149) = 66 : Bdxf(149) = 76        '149     38   66   76
        ' Block 190 sits halfway between blue and magenta, with red 127 against blue 255.
        Rdxf(150) = 0 : Gdxf(150) = 127 : Bdxf(150) = 255        '150      0  127  255
        Rdxf(151) = 127 : Gdxf(151) = 191 : Bdxf(151) = 255        '151    127  191  255
        Rdxf(152) = 0 : Gdxf(152) = 102 : Bdxf(152) = 204        '152      0  102  204
        Rdxf(153) = 102 : Gdxf(153) = 153 : Bdxf(153) = 204        '153    102  153  204
        Rdxf(154) = 0 : Gdxf(154) = 76 : Bdxf(154) = 152        '154      0   76  152
        Rdxf(155) = 76 : Gdxf(155) = 114 : Bdxf(155) = 152        '155     76  114  152
        Rdxf(156) = 0 : Gdxf(156) = 63 : Bdxf(156) = 127        '156      0   63  127
        Rdxf(157) = 63 : Gdxf(157) = 95 : Bdxf(157) = 127        '157     63   95  127
        Rdxf(158) = 0 : Gdxf(158) = 38 : Bdxf(158) = 76        '158      0   38   76
        Rdxf(159) = 38 : Gdxf(159) = 57 : Bdxf(159) = 76        '159     38   57   76
        Rdxf(160) = 0 : Gdxf(160) = 63 : Bdxf(160) = 255        '160      0   63  255
        Rdxf(161) = 127 : Gdxf(161) = 159 : Bdxf(161) = 255        '161    127  159  255
        Rdxf(162) = 0 : Gdxf(162) = 51 : Bdxf(162) = 204        '162      0   51  204
        Rdxf(163) = 102 : Gdxf(163) = 127 : Bdxf(163) = 204        '163    102  127  204
        Rdxf(164) = 0 : Gdxf(164) = 38 : Bdxf(164) = 152        '164      0   38  152
        Rdxf(165) = 76 : Gdxf(165) = 95 : Bdxf(165) = 152        '165     76   95  152
        Rdxf(166) = 0 : Gdxf(166) = 31 : Bdxf(166) = 127        '166      0   31  127
        Rdxf(167) = 63 : Gdxf(167) = 79 : Bdxf(167) = 127        '167     63   79  127
        Rdxf(168) = 0 : Gdxf(168) = 19 : Bdxf(168) = 76        '168      0   19   76
        Rdxf(169) = 38 : Gdxf(169) = 47 : Bdxf(169) = 76        '169     38   47   76
        ' Block 210 is pure magenta (entry 6). After it, blue falls back toward red.
        Rdxf(170) = 0 : Gdxf(170) = 0 : Bdxf(170) = 255        '170      0    0  255
        Rdxf(171) = 127 : Gdxf(171) = 127 : Bdxf(171) = 255        '171    127  127  255
        Rdxf(172) = 0 : Gdxf(172) = 0 : Bdxf(172) = 204        '172      0    0  204
        Rdxf(173) = 102 : Gdxf(173) = 102 : Bdxf(173) = 204        '173    102  102  204
        Rdxf(174) = 0 : Gdxf(174) = 0 : Bdxf(174) = 152        '174      0    0  152
        Rdxf(175) = 76 : Gdxf(175) = 76 : Bdxf(175) = 152        '175     76   76  152
        Rdxf(176) = 0 : Gdxf(176) = 0 : Bdxf(176) = 127        '176      0    0  127
        Rdxf(177) = 63 : Gdxf(177) = 63 : Bdxf(177) = 127        '177     63   63  127
        Rdxf(178) = 0 : Gdxf(178) = 0 : Bdxf(178) = 76        '178      0    0   76
        Rdxf(179) = 38 : Gdxf(179) = 38 : Bdxf(179) = 76        '179     38   38   76
        Rdxf(180) = 63 : Gdxf(180) = 0 : Bdxf(180) = 255        '180     63    0  255
        Rdxf(181) = 159 : Gdxf(181) = 127 : Bdxf(181) = 255        '181    159  127  255
        Rdxf(182) = 51 : Gdxf(182) = 0 : Bdxf(182) = 204        '182     51    0  204
        Rdxf(183) = 127 : Gdxf(183) = 102 : Bdxf(183) = 204        '183    127  102  204
        Rdxf(184) = 38 : Gdxf(184) = 0 : Bdxf(184) = 152        '184     38    0  152
        Rdxf(185) = 95 : Gdxf(185) = 76 : Bdxf(185) = 152        '185     95   76  152
        Rdxf(186) = 31 : Gdxf(186) = 0 : Bdxf(186) = 127        '186     31    0  127
        Rdxf(187) = 79 : Gdxf(187) = 63 : Bdxf(187) = 127        '187     79   63  127
        Rdxf(188) = 19 : Gdxf(188) = 0 : Bdxf(188) = 76        '188     19    0   76
        Rdxf(189) = 47 : Gdxf(189) = 38 : Bdxf(189) = 76        '189     47   38   76
        Rdxf(190) = 127 : Gdxf(190) = 0 : Bdxf(190) = 255        '190    127    0  255
        Rdxf(191) = 191 : Gdxf(191) = 127 : Bdxf(191) = 255        '191    191  127  255
        Rdxf(192) = 102 : Gdxf(192) = 0 : Bdxf(192) = 204        '192    102    0  204
        Rdxf(193) = 153 : Gdxf(193) = 102 : Bdxf(193) = 204        '193    153  102  204
        Rdxf(194) = 76 : Gdxf(194) = 0 : Bdxf(194) = 152        '194     76    0  152
        Rdxf(195) = 114 : Gdxf(195) = 76 : Bdxf(195) = 152        '195    114   76  152
        Rdxf(196) = 63 : Gdxf(196) = 0 : Bdxf(196) = 127        '196     63    0  127
        Rdxf(197) = 95 : Gdxf(197) = 63 : Bdxf(197) = 127        '197     95   63  127
        Rdxf(198) = 38 : Gdxf(198) = 0 : Bdxf(198) = 76        '198     38    0   76
        Rdxf(199) = 57 : Gdxf(199) = 38 : Bdxf(199) = 76        '199     57   38   76
        ' Block 240 is the last hue block, at about 345 degrees with blue 63. It stops one step
        ' short of returning to red, which block 10 already holds.
        Rdxf(200) = 191 : Gdxf(200) = 0 : Bdxf(200) = 255        '200    191    0  255
        Rdxf(201) = 223 : Gdxf(201) = 127 : Bdxf(201) = 255        '201    223  127  255
        Rdxf(202) = 153 : Gdxf(202) = 0 : Bdxf(202) = 204        '202    153    0  204
        Rdxf(203) = 178 : Gdxf(203) = 102 : Bdxf(203) = 204        '203    178  102  204
        Rdxf(204) = 114 : Gdxf(204) = 0 : Bdxf(204) = 152        '204    114    0  152
        Rdxf(205) = 133 : Gdxf(205) = 76 : Bdxf(205) = 152        '205    133   76  152
        Rdxf(206) = 95 : Gdxf(206) = 0 : Bdxf(206) = 127        '206     95    0  127
        Rdxf(207) = 111 : Gdxf(207) = 63 : Bdxf(207) = 127        '207    111   63  127
        Rdxf(208) = 57 : Gdxf(208) = 0 : Bdxf(208) = 76        '208     57    0   76
        ' Entry 249, the dark pale end of block 240, is the last hue entry before the grey run.
        Rdxf(209) = 66 : Gdxf(209) = 38 : Bdxf(209) = 76        '209     66   38   76
        ' Entries 250 to 255 are neutral greys, with all three channels equal. They rise from 51
        ' to 255 in steps of about 41: 51, 91, 132, 173, 214, 255.
        Rdxf(210) = 255 : Gdxf(210) = 0 : Bdxf(210) = 255        '210    255    0  255
        Rdxf(211) = 255 : Gdxf(211) = 127 : Bdxf(211) = 255        '211    255  127  255
        Rdxf(212) = 204 : Gdxf(212) = 0 : Bdxf(212) = 204        '212    204    0  204
        Rdxf(213) = 204 : Gdxf(213) = 102 : Bdxf(213) = 204        '213    204  102  204
        Rdxf(214) = 152 : Gdxf(214) = 0 : Bdxf(214) = 152        '214    152    0  152
        ' Entry 255 is the largest index written, so valid colour numbers for these arrays run
        ' from 1 to 255.
        Rdxf(215) = 152 : Gdxf(215) = 76 : Bdxf(215) = 152        '215    152   76  152
        Rdxf(216) = 127 : Gdxf(216) = 0 : Bdxf(216) = 127        '216    127    0  127
        Rdxf(217) = 127 : Gdxf(217) = 63 : Bdxf(217) = 127        '217    127   63  127
        Rdxf(218) = 76 : Gdxf(218) = 0 : Bdxf(218) = 76        '218     76    0   76
        Rdxf(219) = 76 : Gdxf(219) = 38 : Bdxf(219) = 76        '219     76   38   76
        Rdxf(220) = 255 : Gdxf(220) = 0 : Bdxf(220) = 191        '220    255    0  191
        Rdxf(221) = 255 : Gdxf(221) = 127 : Bdxf(221) = 223        '221    255  127  223
        Rdxf(222) = 204 : Gdxf(222) = 0 : Bdxf(222) = 153        '222    204    0  153
        Rdxf(223) = 204 : Gdxf(223) = 102 : Bdxf(223) = 178        '223    204  102  178
        Rdxf(224) = 152 : Gdxf(224) = 0 : Bdxf(224) = 114        '224    152    0  114
        Rdxf(225) = 152 : Gdxf(225) = 76 : Bdxf(225) = 133        '225    152   76  133
        Rdxf(226) = 127 : Gdxf(226) = 0 : Bdxf(226) = 95        '226    127    0   95
        Rdxf(227) = 127 : Gdxf(227) = 63 : Bdxf(227) = 111        '227    127   63  111
        Rdxf(228) = 76 : Gdxf(228) = 0 : Bdxf(228) = 57        '228     76    0   57
        Rdxf(229) = 76 : Gdxf(229) = 38 : Bdxf(229) = 66        '229     76   38   66
        Rdxf(230) = 255 : Gdxf(230) = 0 : Bdxf(230) = 127        '230    255    0  127
        Rdxf(231) = 255 : Gdxf(231) = 127 : Bdxf(231) = 191        '231    255  127  191
        Rdxf(232) = 204 : Gdxf(232) = 0 : Bdxf(232) = 102        '232    204    0  102
        Rdxf(233) = 204 : Gdxf(233) = 102 : Bdxf(233) = 153        '233    204  102  153
        Rdxf(234) = 152 : Gdxf(234) = 0 : Bdxf(234) = 76        '234    152    0   76
        Rdxf(235) = 152 : Gdxf(235) = 76 : Bdxf(235) = 114        '235    152   76  114
        Rdxf(236) = 127 : Gdxf(236) = 0 : Bdxf(236) = 63        '236    127    0   63
        Rdxf(237) = 127 : Gdxf(237) = 63 : Bdxf(237) = 95        '237    127   63   95
        Rdxf(238) = 76 : Gdxf(238) = 0 : Bdxf(238) = 38        '238     76    0   38
        Rdxf(239) = 76 : Gdxf(239) = 38 : Bdxf(239) = 57        '239     76   38   57
        Rdxf(240) = 255 : Gdxf(240) = 0 : Bdxf(240) = 63        '240    255    0   63
        Rdxf(241) = 255 : Gdxf(241) = 127 : Bdxf(241) = 159        '241    255  127  159
        Rdxf(242) = 204 : Gdxf(242) = 0 : Bdxf(242) = 51        '242    204    0   51
        Rdxf(243) = 204 : Gdxf(243) = 102 : Bdxf(243) = 127        '243    204  102  127
        Rdxf(244) = 152 : Gdxf(244) = 0 : Bdxf(244) = 38        '244    152    0   38
        Rdxf(245) = 152 : Gdxf(245) = 76 : Bdxf(245) = 95        '245    152   76   95
        Rdxf(246) = 127 : Gdxf(246) = 0 : Bdxf(246) = 31        '246    127    0   31
        Rdxf(247) = 127 : Gdxf(247) = 63 : Bdxf(247) = 79        '247    127   63   79
        Rdxf(248) = 76 : Gdxf(248) = 0 : Bdxf(248) = 19        '248     76    0   19
        Rdxf(249) = 76 : Gdxf(249) = 38 : Bdxf(249) = 47        '249     76   38   47
        Rdxf(250) = 51 : Gdxf(250) = 51 : Bdxf(250) = 51        '250     51   51   51 DKGray
        Rdxf(251) = 91 : Gdxf(251) = 91 : Bdxf(251) = 91        '251     91   91   91
        Rdxf(252) = 132 : Gdxf(252) = 132 : Bdxf(252) = 132        '252    132  132  132
        Rdxf(253) = 173 : Gdxf(253) = 173 : Bdxf(253) = 173        '253    173  173  173
        Rdxf(254) = 214 : Gdxf(254) = 214 : Bdxf(254) = 214        '254    214  214  214   LtGray
        Rdxf(255) = 255 : Gdxf(255) = 255 : Bdxf(255) = 255        '255    255  255  255   White

        ' iii is the shared counter for both character-table loops.
        Dim iii As Integer
        ' Mid is 1-based, so the character at position iii goes into slot iii and slot 0 of
        ' LofAlphb is never written. The literal is exactly 26 characters long, so the bound 26
        ' uses each character once, and a longer bound would make Mid return an empty string.
        For iii = 1 To 26
            LofAlphb(iii) = Mid("ABCDEFGHIJKLMNOPQRSTUVWHYZ", iii, 1)
        Next iii

        ' The literal holds 47 characters: ten digits, 26 letters and eleven symbols. A
        ' character's slot is therefore its position in the string, so NumaAlphb(1) is "0",
        ' NumaAlphb(11) is "A" and NumaAlphb(47) is "?". A backslash is an ordinary character
        ' inside a Visual Basic string, so "\" and "/" go into slots 45 and 46.
        For iii = 1 To 47
            NumaAlphb(iii) = Mid("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?", iii, 1)
        Next iii

        ' Mark is filled for rows 0 to 9 and columns 1 to 47, which matches the number of
        ' characters in NumaAlphb. Column 0 is never written in any row. Every entry is a
        ' two-character string, and the assignments are grouped four to a source line.
        Mark(0, 1) = "0B" : Mark(0, 2) = "0V" : Mark(0, 3) = "1G" : Mark(0, 4) = "1I"
        Mark(0, 5) = "1K" : Mark(0, 6) = "2R" : Mark(0, 7) = "0P" : Mark(0, 8) = "0F"
        Mark(0, 9) = "06" : Mark(0, 10) = "23" : Mark(0, 11) = "0D" : Mark(0, 12) = "0I"
        Mark(0, 13) = "21" : Mark(0, 14) = "1H" : Mark(0, 15) = "0N" : Mark(0, 16) = "0U"
        Mark(0, 17) = "1O" : Mark(0, 18) = "28" : Mark(0, 19) = "2L" : Mark(0, 20) = "1D"
        Mark(0, 21) = "1V" : Mark(0, 22) = "2E" : Mark(0, 23) = "2N" : Mark(0, 24) = "0Y"
        Mark(0, 25) = "11" : Mark(0, 26) = "12" : Mark(0, 27) = "1N" : Mark(0, 28) = "1W"
        Mark(0, 29) = "2F" : Mark(0, 30) = "2J" : Mark(0, 31) = "1P" : Mark(0, 32) = "00"
        Mark(0, 33) = "02" : Mark(0, 34) = "04" : Mark(0, 35) = "0Q" : Mark(0, 36) = "1A"
        Mark(0, 37) = "1T" : Mark(0, 38) = "08" : Mark(0, 39) = "0R" : Mark(0, 40) = "0G"
        Mark(0, 41) = "1M" : Mark(0, 42) = "26" : Mark(0, 43) = "20" : Mark(0, 44) = "1E"
        Mark(0, 45) = "0K" : Mark(0, 46) = "15" : Mark(0, 47) = "0M"

        ' Each row is written out in full from literals; no row is copied from another. A change
        ' to one row therefore does not carry over to the others.
        Mark(1, 1) = "0V" : Mark(1, 2) = "20" : Mark(1, 3) = "05" : Mark(1, 4) = "1Y"
        Mark(1, 5) = "2R" : Mark(1, 6) = "27" : Mark(1, 7) = "13" : Mark(1, 8) = "0Z"
        Mark(1, 9) = "09" : Mark(1, 10) = "26" : Mark(1, 11) = "0H" : Mark(1, 12) = "0S"
        Mark(1, 13) = "1I" : Mark(1, 14) = "2A" : Mark(1, 15) = "24" : Mark(1, 16) = "0B"
        Mark(1, 17) = "1H" : Mark(1, 18) = "1B" : Mark(1, 19) = "14" : Mark(1, 20) = "2B"
        Mark(1, 21) = "1M" : Mark(1, 22) = "22" : Mark(1, 23) = "06" : Mark(1, 24) = "0N"
        Mark(1, 25) = "1F" : Mark(1, 26) = "11" : Mark(1, 27) = "2Q" : Mark(1, 28) = "0C"
        Mark(1, 29) = "2N" : Mark(1, 30) = "2L" : Mark(1, 31) = "2J" : Mark(1, 32) = "18"
        Mark(1, 33) = "2E" : Mark(1, 34) = "17" : Mark(1, 35) = "0F" : Mark(1, 36) = "1D"
        Mark(1, 37) = "1T" : Mark(1, 38) = "16" : Mark(1, 39) = "02" : Mark(1, 40) = "01"
        Mark(1, 41) = "03" : Mark(1, 42) = "07" : Mark(1, 43) = "19" : Mark(1, 44) = "1K"
        Mark(1, 45) = "25" : Mark(1, 46) = "1P" : Mark(1, 47) = "2O"

        ' From row 2 onward, column 30 holds "2O" in every row. Rows 0 and 1 hold "2J" and "2L"
        ' there, so entries must be looked up by both row and column.
        Mark(2, 1) = "0V" : Mark(2, 2) = "0J" : Mark(2, 3) = "1G" : Mark(2, 4) = "28"
        Mark(2, 5) = "04" : Mark(2, 6) = "05" : Mark(2, 7) = "0P" : Mark(2, 8) = "1K"
        Mark(2, 9) = "2H" : Mark(2, 10) = "1V" : Mark(2, 11) = "1O" : Mark(2, 12) = "0Z"
        Mark(2, 13) = "0I" : Mark(2, 14) = "01" : Mark(2, 15) = "26" : Mark(2, 16) = "0Y"
        Mark(2, 17) = "20" : Mark(2, 18) = "23" : Mark(2, 19) = "0K" : Mark(2, 20) = "09"
        Mark(2, 21) = "2F" : Mark(2, 22) = "2C" : Mark(2, 23) = "0R" : Mark(2, 24) = "1P"
        Mark(2, 25) = "0G" : Mark(2, 26) = "1H" : Mark(2, 27) = "0B" : Mark(2, 28) = "0M"
        Mark(2, 29) = "0Q" : Mark(2, 30) = "2O" : Mark(2, 31) = "1B" : Mark(2, 32) = "2J"
        Mark(2, 33) = "2B" : Mark(2, 34) = "1I" : Mark(2, 35) = "0D" : Mark(2, 36) = "15"
        Mark(2, 37) = "1D" : Mark(2, 38) = "11" : Mark(2, 39) = "27" : Mark(2, 40) = "24"
        Mark(2, 41) = "22" : Mark(2, 42) = "06" : Mark(2, 43) = "0U" : Mark(2, 44) = "14"
        Mark(2, 45) = "1E" : Mark(2, 46) = "1F" : Mark(2, 47) = "17"

        ' Rows 3 and 4 share most of their columns, for example columns 2 to 11 and 13 to 33. They
        ' differ in others, so a row cannot be rebuilt by editing only the columns that look the
        ' same as its neighbour's.
        Mark(3, 1) = "0X" : Mark(3, 2) = "0S" : Mark(3, 3) = "17" : Mark(3, 4) = "1R"
        Mark(3, 5) = "02" : Mark(3, 6) = "14" : Mark(3, 7) = "07" : Mark(3, 8) = "19"
        Mark(3, 9) = "29" : Mark(3, 10) = "1X" : Mark(3, 11) = "1Y" : Mark(3, 12) = "05"
        Mark(3, 13) = "1D" : Mark(3, 14) = "1G" : Mark(3, 15) = "1V" : Mark(3, 16) = "0P"
        Mark(3, 17) = "2M" : Mark(3, 18) = "1S" : Mark(3, 19) = "00" : Mark(3, 20) = "12"
        Mark(3, 21) = "2G" : Mark(3, 22) = "23" : Mark(3, 23) = "10" : Mark(3, 24) = "2H"
        Mark(3, 25) = "0J" : Mark(3, 26) = "1H" : Mark(3, 27) = "0B" : Mark(3, 28) = "0M"
        Mark(3, 29) = "0Q" : Mark(3, 30) = "2O" : Mark(3, 31) = "1B" : Mark(3, 32) = "2J"
        Mark(3, 33) = "2B" : Mark(3, 34) = "1P" : Mark(3, 35) = "0D" : Mark(3, 36) = "15"
        Mark(3, 37) = "1J" : Mark(3, 38) = "0K" : Mark(3, 39) = "0L" : Mark(3, 40) = "0R"
        Mark(3, 41) = "25" : Mark(3, 42) = "26" : Mark(3, 43) = "2C" : Mark(3, 44) = "2D"
        Mark(3, 45) = "1Q" : Mark(3, 46) = "0O" : Mark(3, 47) = "21"

        ' Row 4 differs from row 3 in column 1 ("0L" against "0X"), column 12 ("0E" against "05")
        ' and column 15, as well as across most of columns 34 to 47.
        Mark(4, 1) = "0L" : Mark(4, 2) = "0S" : Mark(4, 3) = "17" : Mark(4, 4) = "1R"
        Mark(4, 5) = "02" : Mark(4, 6) = "14" : Mark(4, 7) = "07" : Mark(4, 8) = "19"
        Mark(4, 9) = "29" : Mark(4, 10) = "1X" : Mark(4, 11) = "1Y" : Mark(4, 12) = "0E"
        Mark(4, 13) = "1D" : Mark(4, 14) = "1G" : Mark(4, 15) = "1W" : Mark(4, 16) = "0P"
        Mark(4, 17) = "2M" : Mark(4, 18) = "1S" : Mark(4, 19) = "00" : Mark(4, 20) = "12"
        Mark(4, 21) = "2G" : Mark(4, 22) = "23" : Mark(4, 23) = "10" : Mark(4, 24) = "2H"
        Mark(4, 25) = "0J" : Mark(4, 26) = "1H" : Mark(4, 27) = "0B" : Mark(4, 28) = "0M"
        Mark(4, 29) = "0Q" : Mark(4, 30) = "2O" : Mark(4, 31) = "1B" : Mark(4, 32) = "2J"
        Mark(4, 33) = "2B" : Mark(4, 34) = "05" : Mark(4, 35) = "0D" : Mark(4, 36) = "15"
        Mark(4, 37) = "2I" : Mark(4, 38) = "1V" : Mark(4, 39) = "2Q" : Mark(4, 40) = "2E"
        Mark(4, 41) = "1K" : Mark(4, 42) = "1J" : Mark(4, 43) = "1I" : Mark(4, 44) = "1E"
        Mark(4, 45) = "1Q" : Mark(4, 46) = "1C" : Mark(4, 47) = "04"

        ' Row 5 changes column 19 to "1U", where rows 3 and 4 hold "00". That value then repeats
        ' in rows 6 to 9.
        Mark(5, 1) = "0L" : Mark(5, 2) = "0S" : Mark(5, 3) = "1J" : Mark(5, 4) = "1R"
        Mark(5, 5) = "03" : Mark(5, 6) = "14" : Mark(5, 7) = "07" : Mark(5, 8) = "2A"
        Mark(5, 9) = "29" : Mark(5, 10) = "1X" : Mark(5, 11) = "1Y" : Mark(5, 12) = "0E"
        Mark(5, 13) = "1D" : Mark(5, 14) = "1G" : Mark(5, 15) = "1W" : Mark(5, 16) = "0P"
        Mark(5, 17) = "2M" : Mark(5, 18) = "1S" : Mark(5, 19) = "1U" : Mark(5, 20) = "12"
        Mark(5, 21) = "2G" : Mark(5, 22) = "23" : Mark(5, 23) = "10" : Mark(5, 24) = "2H"
        Mark(5, 25) = "0J" : Mark(5, 26) = "1H" : Mark(5, 27) = "0B" : Mark(5, 28) = "17"
        Mark(5, 29) = "0Q" : Mark(5, 30) = "2O" : Mark(5, 31) = "1B" : Mark(5, 32) = "2J"
        Mark(5, 33) = "2B" : Mark(5, 34) = "05" : Mark(5, 35) = "0C" : Mark(5, 36) = "15"
        Mark(5, 37) = "2I" : Mark(5, 38) = "0M" : Mark(5, 39) = "0X" : Mark(5, 40) = "0O"
        Mark(5, 41) = "0F" : Mark(5, 42) = "0H" : Mark(5, 43) = "1M" : Mark(5, 44) = "2D"
        Mark(5, 45) = "20" : Mark(5, 46) = "24" : Mark(5, 47) = "1V"

        ' In row 6, column 27 becomes "00", replacing the "0B" of rows 2 to 5. Rows 7 to 9 keep
        ' "00" there.
        Mark(6, 1) = "0L" : Mark(6, 2) = "0K" : Mark(6, 3) = "1J" : Mark(6, 4) = "1R"
        Mark(6, 5) = "03" : Mark(6, 6) = "14" : Mark(6, 7) = "18" : Mark(6, 8) = "1Q"
        Mark(6, 9) = "29" : Mark(6, 10) = "0H" : Mark(6, 11) = "1Y" : Mark(6, 12) = "0E"
        Mark(6, 13) = "1D" : Mark(6, 14) = "1G" : Mark(6, 15) = "1W" : Mark(6, 16) = "0P"
        Mark(6, 17) = "0W" : Mark(6, 18) = "1S" : Mark(6, 19) = "1U" : Mark(6, 20) = "12"
        Mark(6, 21) = "2G" : Mark(6, 22) = "23" : Mark(6, 23) = "10" : Mark(6, 24) = "2H"
        Mark(6, 25) = "0J" : Mark(6, 26) = "1H" : Mark(6, 27) = "00" : Mark(6, 28) = "17"
        Mark(6, 29) = "0Q" : Mark(6, 30) = "2O" : Mark(6, 31) = "1B" : Mark(6, 32) = "2J"
        Mark(6, 33) = "2B" : Mark(6, 34) = "05" : Mark(6, 35) = "0C" : Mark(6, 36) = "15"
        Mark(6, 37) = "2I" : Mark(6, 38) = "2Q" : Mark(6, 39) = "26" : Mark(6, 40) = "2F"
        Mark(6, 41) = "1V" : Mark(6, 42) = "01" : Mark(6, 43) = "0A" : Mark(6, 44) = "0N"
        Mark(6, 45) = "0Y" : Mark(6, 46) = "19" : Mark(6, 47) = "1K"

        ' Row 7 matches row 6 in columns 9 to 19 and 21 to 37, but changes column 20 to "08". Rows
        ' 8 and 9 keep that "08".
        Mark(7, 1) = "0L" : Mark(7, 2) = "0K" : Mark(7, 3) = "0D" : Mark(7, 4) = "21"
        Mark(7, 5) = "03" : Mark(7, 6) = "14" : Mark(7, 7) = "18" : Mark(7, 8) = "20"
        Mark(7, 9) = "29" : Mark(7, 10) = "0H" : Mark(7, 11) = "1Y" : Mark(7, 12) = "0E"
        Mark(7, 13) = "1D" : Mark(7, 14) = "1G" : Mark(7, 15) = "1W" : Mark(7, 16) = "0P"
        Mark(7, 17) = "0W" : Mark(7, 18) = "1S" : Mark(7, 19) = "1U" : Mark(7, 20) = "08"
        Mark(7, 21) = "2G" : Mark(7, 22) = "23" : Mark(7, 23) = "10" : Mark(7, 24) = "2H"
        Mark(7, 25) = "0J" : Mark(7, 26) = "1H" : Mark(7, 27) = "00" : Mark(7, 28) = "17"
        Mark(7, 29) = "0Q" : Mark(7, 30) = "2O" : Mark(7, 31) = "1B" : Mark(7, 32) = "2J"
        Mark(7, 33) = "2B" : Mark(7, 34) = "05" : Mark(7, 35) = "0C" : Mark(7, 36) = "15"
        Mark(7, 37) = "2I" : Mark(7, 38) = "1R" : Mark(7, 39) = "1T" : Mark(7, 40) = "1K"
        Mark(7, 41) = "12" : Mark(7, 42) = "0R" : Mark(7, 43) = "09" : Mark(7, 44) = "0I"
        Mark(7, 45) = "0T" : Mark(7, 46) = "19" : Mark(7, 47) = "1I"

        ' Row 8 follows row 7 closely but changes columns 4, 7 and 9 among others, so its entries
        ' are repeated literally rather than inherited.
        Mark(8, 1) = "0L" : Mark(8, 2) = "0K" : Mark(8, 3) = "0D" : Mark(8, 4) = "0N"
        Mark(8, 5) = "03" : Mark(8, 6) = "14" : Mark(8, 7) = "1Z" : Mark(8, 8) = "20"
        Mark(8, 9) = "19" : Mark(8, 10) = "0H" : Mark(8, 11) = "1Y" : Mark(8, 12) = "0E"
        Mark(8, 13) = "1D" : Mark(8, 14) = "1G" : Mark(8, 15) = "1V" : Mark(8, 16) = "0P"
        Mark(8, 17) = "0W" : Mark(8, 18) = "1S" : Mark(8, 19) = "1U" : Mark(8, 20) = "08"
        Mark(8, 21) = "2G" : Mark(8, 22) = "23" : Mark(8, 23) = "10" : Mark(8, 24) = "2H"
        Mark(8, 25) = "0J" : Mark(8, 26) = "1H" : Mark(8, 27) = "00" : Mark(8, 28) = "17"
        Mark(8, 29) = "0Q" : Mark(8, 30) = "2O" : Mark(8, 31) = "1B" : Mark(8, 32) = "2J"
        Mark(8, 33) = "2B" : Mark(8, 34) = "05" : Mark(8, 35) = "0C" : Mark(8, 36) = "15"
        Mark(8, 37) = "2I" : Mark(8, 38) = "0O" : Mark(8, 39) = "18" : Mark(8, 40) = "1A"
        Mark(8, 41) = "1J" : Mark(8, 42) = "12" : Mark(8, 43) = "1C" : Mark(8, 44) = "26"
        Mark(8, 45) = "2Q" : Mark(8, 46) = "2R" : Mark(8, 47) = "1X"

        ' Row 9 is the last row written. A row index of 10 or more, or a column above 47, lies
        ' outside everything IniSet assigns.
        Mark(9, 1) = "12" : Mark(9, 2) = "0K" : Mark(9, 3) = "01" : Mark(9, 4) = "1F"
        Mark(9, 5) = "04" : Mark(9, 6) = "14" : Mark(9, 7) = "1Z" : Mark(9, 8) = "2C"
        Mark(9, 9) = "0N" : Mark(9, 10) = "0H" : Mark(9, 11) = "0Y" : Mark(9, 12) = "18"
        Mark(9, 13) = "1N" : Mark(9, 14) = "1G" : Mark(9, 15) = "1V" : Mark(9, 16) = "0P"
        Mark(9, 17) = "0V" : Mark(9, 18) = "1S" : Mark(9, 19) = "1U" : Mark(9, 20) = "08"
        Mark(9, 21) = "2G" : Mark(9, 22) = "23" : Mark(9, 23) = "10" : Mark(9, 24) = "2H"
        Mark(9, 25) = "0J" : Mark(9, 26) = "1H" : Mark(9, 27) = "00" : Mark(9, 28) = "03"
        Mark(9, 29) = "0Q" : Mark(9, 30) = "2O" : Mark(9, 31) = "1B" : Mark(9, 32) = "2J"
        Mark(9, 33) = "2B" : Mark(9, 34) = "05" : Mark(9, 35) = "0C" : Mark(9, 36) = "15"
        Mark(9, 37) = "2I" : Mark(9, 38) = "0L" : Mark(9, 39) = "1O" : Mark(9, 40) = "17"
        Mark(9, 41) = "1J" : Mark(9, 42) = "2E" : Mark(9, 43) = "1A" : Mark(9, 44) = "0S"
        ' With this line all ten rows of Mark hold 47 entries each, and IniSet ends with every
        ' table in its starting state.
        Mark(9, 45) = "1X" : Mark(9, 46) = "1D" : Mark(9, 47) = "1W"

    End Sub

End Class
