Imports System.Threading.Tasks
Imports BF_Sign

''' <summary>
''' The reader, the row lists and the small modules, called in-process as Form1 calls them.
''' </summary>
Public Class UnitTests

    ''' <summary>
    ''' Sample figure text with every header line and one or more elements of each kind, ended by a
    ''' line break after the last line. The tests below read it back and check each value: "hs"
    ''' values start at index 1, so index 3 of the hs line holds "200". The "lc", "lt", "pn", "cn"
    ''' and "cc" lines come before the elements that take their values, and "msg" opens a dimension
    ''' that "#" closes.
    ''' </summary>
    Private Shared ReadOnly Figure As String = String.Join(vbCrLf, {
        "hq", "hs 50 100 200 100 100 100 100 100 100 100 100 100 100 100 100 100",
        "hcw 2 3 4 5 6 7 8 9 10 11", "hch 2 3.5 4 5 6 7 8 9 10 11", "hcd 0 0.5 1 1 1 1 1 1 1 1",
        "lg2", "hp1 10 20", "hp2 -30 40.5", "lg0", "ly3",
        "lc3", "lt2", "0 0 100 0",
        "ci 1 2 3", "ci 1 2 3 10 20 0.5 45",
        "pn4", "z3", "pt 5 6", "pt 7 8",
        "msg", "1 1 2 2", "cs 3 3 1 0 ""100", "#",
        "lc10 7", "sl 0 0 1 0 1 1", "sc 1 2 3 4 5 6 7 8",
        "cn0 2 3 0.5 9", "cc2", "ch 7 8 9 0 ""abc def", "cn4", "cv 1 1 0 1 ""X"}) & vbCrLf

    ''' <summary>
    ''' Writes the text to a new temp file and reads it with Jwc_Temp_Get, passing 0. The test fails
    ''' at once if the read returns False, so callers always get a reader that holds the parsed
    ''' JwcTempData.
    ''' </summary>
    Private Shared Function Read(ByVal strText As String) As jwc_temp_read
        Dim strFile As String = Path.GetTempFileName()
        File.WriteAllText(strFile, strText)
        Dim reader As New jwc_temp_read
        Assert.True(reader.Jwc_Temp_Get(strFile, 0))
        Return reader
    End Function

    <Fact>
    Public Sub ReaderPutsHeaderAndEveryElementInItsField()
        With Read(Figure).JwcTempData
            Assert.Equal("200", .SudtHeader.strHs(3))
            Assert.Equal("3", .SudtHeader.strHcw(2))
            Assert.Equal("3.5", .SudtHeader.strHch(2))
            Assert.Equal("0.5", .SudtHeader.strHcd(2))
            Assert.Equal("", .SudtHeader.strHcw(0))
            Assert.Equal("2", .SudtHeader.strDefGlay)
            Assert.Equal("-30", .SudtHeader.strHp(1, 2))
            Assert.Equal("40.5", .SudtHeader.strHp(2, 2))

            ' Element lists leave slot 0 empty, so UBound equals the number of elements read: the
            ' one "0 0 100 0" line gives 1.
            Assert.Equal(1, UBound(.SudtSen))
            Assert.Equal(100.0, .SudtSen(1).dblX2)
            Assert.Equal(3S, .SudtSen(1).shtPenColor)
            Assert.Equal(2S, .SudtSen(1).shtType)
            Assert.Equal(2, UBound(.SudtEnko))
            ' The three-number "ci" line gets flag 1. The seven-number line gets flag 0, with 0.5
            ' and 45 as its fifth and sixth extra values.
            Assert.Equal(CByte(1), .SudtEnko(1).bytZenenFlag)
            Assert.Equal(CByte(0), .SudtEnko(2).bytZenenFlag)
            Assert.Equal(0.5, .SudtEnko(2).dblHenpei)
            Assert.Equal(45.0, .SudtEnko(2).dblKatamuki)
            Assert.Equal(2, UBound(.Sudtten))
            Assert.Equal(4S, .Sudtten(1).shtPenColor)
            ' The "z3" attribute follows only the first point after it; the second point has an
            ' empty attribute.
            Assert.Equal("z3", .Sudtten(1).strZukeiZokusei)
            Assert.Equal("", .Sudtten(2).strZukeiZokusei)
            Assert.Equal(1, UBound(.SudtSunpou))
            Assert.Equal(2.0, .SudtSunpou(1).SudtSen.dblY2)
            Assert.Equal("cs", .SudtSunpou(1).SudtMoji.strType)
            Assert.Equal("100", .SudtSunpou(1).SudtMoji.strString)
            Assert.Equal(2, UBound(.SudtSolid))
            ' The "sl" line with six numbers is stored with type "sl3", and it takes pen color 7
            ' from "lc10 7".
            Assert.Equal("sl3", .SudtSolid(1).strSolidType)
            Assert.Equal(7, .SudtSolid(1).intPenColor)
            Assert.Equal("sc", .SudtSolid(2).strSolidType)
            Assert.Equal(8.0, .SudtSolid(2).dblY4)
            Assert.Equal(2, UBound(.SudtMoji))
            Assert.Equal("abc def", .SudtMoji(1).strString)
            Assert.Equal("0", .SudtMoji(1).strType)
            Assert.Equal(2, .SudtMoji(1).intKiten)
            Assert.Equal(3.0, .SudtMoji(1).dblHight)
            Assert.Equal(9S, .SudtMoji(1).shtColor)
            Assert.Equal(9.0, .SudtMoji(1).dbl_LX)
            Assert.Equal("cv", .SudtMoji(2).strMojiZokusei)
            Assert.Equal("4", .SudtMoji(2).strType)
        End With
    End Sub

    <Fact>
    Public Sub FigureWrittenByElementDataSetReadsBackTheSame()
        Dim first As jwc_temp_read.JwcData = Read(Figure).JwcTempData
        ' With all offsets and the turn set to zero, Element_Data_Set writes the figure back out
        ' as text that the reader accepts again.
        Dim strOut As String = ZahyoDataSet.Element_Data_Set(first, 0, 0, 0, 0, 0, 0, 0).ToString()
        ' Each of the two points keeps its own attribute, though the figure has only one line.
        Assert.Contains("pn4" & vbCrLf & "z3" & vbCrLf & "pt 5 6" & vbCrLf & "pn4" & vbCrLf & "pt 7 8", strOut)
        Dim second As jwc_temp_read.JwcData = Read(strOut).JwcTempData
        ' Each pair of lists is compared item by item, so the written text must reproduce every
        ' field and keep the same order.
        Assert.Equal(first.SudtSen, second.SudtSen)
        Assert.Equal(first.SudtEnko, second.SudtEnko)
        Assert.Equal(first.Sudtten, second.Sudtten)
        Assert.Equal(first.SudtSunpou, second.SudtSunpou)
        Assert.Equal(first.SudtSolid, second.SudtSolid)
        Assert.Equal(first.SudtMoji, second.SudtMoji)
        ' A turn goes into a round solid's third number on output and leaves the figure as read.
        Dim strTurned As String = ZahyoDataSet.Element_Data_Set(first, 0, 0, 90).ToString()
        ' Turning by 90 degrees adds Math.PI / 2 to the "sc" line's third number, so 5 becomes
        ' about 6.5708, and the other numbers stay as read.
        Assert.Contains(" 3 4 " & (5 + Math.PI / 2) & " 6 7 8" & vbCrLf, strTurned)
        ' A second call gives the same text, which shows the first call left the figure unchanged.
        Assert.Equal(strTurned, ZahyoDataSet.Element_Data_Set(first, 0, 0, 90).ToString())
    End Sub

    <Fact>
    Public Sub ReaderRefusesMissingFile()
        ' A random name in the temp folder points to a file that does not exist, so the reader
        ' returns False.
        Assert.False(New jwc_temp_read().Jwc_Temp_Get(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()), 0))
    End Sub

    <Fact>
    Public Sub BeamListReadTakesRowsSavedForBeams()
        Dim strFile As String = Path.GetTempFileName()
        ' The file starts with a heading line. Each row then gives a name, level, width and
        ' height, separated by tabs, and the blank lines between rows do not count as rows.
        File.WriteAllText(strFile, "梁記号" & vbCrLf & "FG1" & vbTab & "-50" & vbTab & "300" & vbTab & "700" & vbCrLf & vbCrLf & "FB2" & vbTab & "0" & vbTab & "250" & vbTab & "600" & vbCrLf & vbCrLf)
        ' Init runs first so that rows from earlier tests do not stay in udtBeam.
        Gloval.Init()
        Assert.True(Gloval.BeamListRead(strFile))
        Assert.Equal(2, UBound(Gloval.udtBeam))
        Assert.Equal("FG1", Gloval.udtBeam(1).strName)
        Assert.Equal(-50.0, Gloval.udtBeam(1).dblLevel)
        Assert.Equal(300.0, Gloval.udtBeam(1).dblWide)
        Assert.Equal(600.0, Gloval.udtBeam(2).dblHight)
    End Sub

    <Fact>
    Public Sub BeamListReadRefusesAnotherTypesFile()
        Dim strFile As String = Path.GetTempFileName()
        File.WriteAllText(strFile, "基礎記号" & vbCrLf & "F1" & vbTab & "-50" & vbTab & "650" & vbTab & "650" & vbCrLf)
        Gloval.Init()
        ' PressEnter runs on a pool thread while BeamListRead works, and Wait keeps the test from
        ' ending before PressEnter finishes.
        Dim answer As Task = Task.Run(Sub() Desktop.PressEnter(Nothing, Nothing))
        Assert.False(Gloval.BeamListRead(strFile))
        answer.Wait()
        ' A file whose heading belongs to another list adds no rows, so udtBeam stays at its empty
        ' size after Init.
        Assert.Equal(0, UBound(Gloval.udtBeam))
    End Sub

    <Fact>
    Public Sub MojiWideCountsFullAndHalfWidthCharacters()
        ' Four half-width characters, one full-width, and four spacings between them.
        Assert.Equal(4 * 1.5 + 3 + 4 * 0.5, StringLenth.Moji_Wide("FG1 梁", 3, 0.5))
        ' The height can be given as a string. Two half-width katakana at height 3 with spacing 0
        ' give 2 × 1.5 = 3.
        Assert.Equal(3.0, StringLenth.Moji_Wide("ｱｲ", "3", "0"))
        ' An empty string has no characters and no spacings, so its width is 0.
        Assert.Equal(0.0, StringLenth.Moji_Wide("", 3, 0.5))
        ' Index 0 of the header tables is empty and counts as 0.
        Assert.Equal(0.0, StringLenth.Moji_Wide("abc", "", Nothing))
    End Sub

    <Fact>
    Public Sub RotationTurnsAnticlockwiseAboutBasePoint()
        Dim x As Double = 15, y As Double = 20
        ' The point lies 5 to the right of the base point. A quarter turn anticlockwise moves it 5
        ' above the base point, to (10, 25).
        Rotation.MojiRotation(10, 20, x, y, 90)
        ' The check compares to 9 decimal places because the cosine and sine of 90 degrees are not
        ' exact in floating point.
        Assert.Equal(10.0, x, 9)
        Assert.Equal(25.0, y, 9)
    End Sub

    <Fact>
    Public Sub HantenMirrorsAboutBasePoint()
        Dim x As Double = 15, y As Double = 27
        ' "X" reflects x about the base point: 15 lies 5 to its right and moves to 5, while y
        ' stays at 27. The coordinates are changed in place.
        Hanten.HantenModel(10, 20, x, y, "X")
        Assert.Equal(5.0, x)
        Assert.Equal(27.0, y)
        ' "Y" reflects y: 27 lies 7 above the base y of 20 and moves to 13, while x stays at 5.
        Hanten.HantenModel(10, 20, x, y, "Y")
        Assert.Equal(5.0, x)
        Assert.Equal(13.0, y)
    End Sub
End Class
