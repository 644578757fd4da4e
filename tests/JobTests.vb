<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each job of BF_Sign.exe, run as Jw_cad and a user run it: rows from the clipboard or a file,
''' choices in the window, 実行, then the jwc_temp.txt that the program leaves.
''' </summary>
Public Class JobTests

    Private Shared ReadOnly Foundations() As String = {"F1" & vbTab & "-50" & vbTab & "650" & vbTab & "650", "FW2" & vbTab & "-50" & vbTab & "500" & vbTab & "650"}

    ''' <summary>Draws the two foundations with 線色 2, 文字種 3, レイヤ 1, 捨コン厚 50 and 砕石厚 100.</summary>
    Private Shared Function DrawFoundations(ByVal app As Desktop) As String
        Desktop.Clip(Foundations)
        app.FromClipboard()
        app.Settings(1, 2, 1, "50", "100")
        app.Execute()
        Return app.Output()
    End Function

    <Fact>
    Public Sub FoundationLabelsStackDownFromFirstPoint()
        Using app As New Desktop(1)
            Dim strOut As String = DrawFoundations(app)
            ' Type 3 is 3 wide with spacing 0.5, so the name column is 750 wide and the box 2500 x 900.
            Assert.Contains("ly1" & vbCrLf & "lc2" & vbCrLf & "lt1" & vbCrLf & "-1250 450 -1250 -450", strOut)
            Assert.Contains("ch -875 0 0 0 ""F1", strOut)
            Assert.Contains("""-700" & vbCrLf, strOut)
            Assert.Contains("""(-850)" & vbCrLf, strOut)
            ' The second label is 900 + 600 lower, and shows both heights.
            Assert.Contains("ch -875 -1500 0 0 ""FW2", strOut)
            Assert.Contains("""500 650" & vbCrLf, strOut)
        End Using
    End Sub

    <Fact>
    Public Sub BeamSymbolShowsNameLevelSizesAndBottom()
        Using app As New Desktop(2)
            Desktop.Clip("FG1" & vbTab & "-50" & vbTab & "300" & vbTab & "700", "B2" & vbTab & "0" & vbTab & "250" & vbTab & "600")
            app.FromClipboard()
            app.Settings(0, 2, 0, "50", "100")
            app.Execute()
            Dim strOut As String = app.Output()
            Assert.StartsWith("ly0" & vbCrLf & "pn9", strOut)
            Assert.Contains("ci -450 0 525 90 270 1 0", strOut)
            Assert.Contains("ch 0 0 675 0 ""FG1 -50" & vbCrLf, strOut)
            Assert.Contains("""300" & vbCrLf, strOut)
            Assert.Contains("""700" & vbCrLf, strOut)
            Assert.Contains("ch 0 -825 75 0 ""-750(-900)" & vbCrLf, strOut)
            ' Without F in the name no reduced value is shown, and level 0 reads ±0.
            Assert.Contains("""B2 ±0" & vbCrLf, strOut)
            Assert.Contains("""-600" & vbCrLf, strOut)
        End Using
    End Sub

    ''' <summary>Draws one row of type intType with 線色 1, 文字種 3 and レイヤ 0.</summary>
    Private Shared Function DrawRow(ByVal intType As Integer, ByVal strRow As String) As String
        Using app As New Desktop(intType)
            Desktop.Clip(strRow)
            app.FromClipboard()
            app.Settings(0, 2, 0)
            app.Execute()
            Return app.Output()
        End Using
    End Function

    <Fact>
    Public Sub SlabBoxShowsNameLevelDepthAndBottom()
        Dim strOut As String = DrawRow(3, "S1" & vbTab & "-50" & vbTab & "150")
        ' Layer 0 is written too, so the slab does not go to the layer that is current in Jw_cad.
        Assert.StartsWith("ly0" & vbCrLf, strOut)
        Assert.Contains("-575 450 575 450", strOut)
        For Each strText As String In {"S1", "-50", "150", "-200"}
            Assert.Contains("""" & strText & vbCrLf, strOut)
        Next
    End Sub

    <Fact>
    Public Sub DoorCircleShowsNameHeightsAndSum()
        Dim strOut As String = DrawRow(4, "SD-1" & vbTab & "900" & vbTab & "2000")
        Assert.StartsWith("ly0" & vbCrLf & "pn9", strOut)
        Assert.Contains("ci 0 0 500" & vbCrLf, strOut)
        For Each strText As String In {"SD-1", "900", "2000", "2900"}
            Assert.Contains("""" & strText & vbCrLf, strOut)
        Next
    End Sub

    ''' <summary>
    ''' Draws 任意図形 rows under the header NAME/W, pasted intPastes times, with the BF_Sign.dat
    ''' that ships with the program and strLine added to the template.
    ''' </summary>
    Private Shared Function DrawFigures(ByVal intRows As Integer, Optional ByVal intPastes As Integer = 1, Optional ByVal strLine As String = "") As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(strFolder)
        File.Copy(Path.Combine(Desktop.Base, "BF_Sign.dat"), Path.Combine(strFolder, "BF_Sign.dat"))
        File.WriteAllText(Path.Combine(strFolder, "jwc_temp.txt"), File.ReadAllText(Path.Combine(Desktop.Base, "jwc_temp.txt")) & strLine)
        Using app As New Desktop(5, strFolder, False)
            Desktop.Clip({"NAME" & vbTab & "W"}.Concat(Enumerable.Range(1, intRows).Select(Function(i) "A" & i & vbTab & i * 100)).ToArray())
            For i As Integer = 1 To intPastes
                app.FromClipboard()
            Next
            app.Execute()
            app.Enter()  ' the activation dialog
            app.Enter()  ' the limit message
            Return app.Output()
        End Using
    End Function

    <Fact>
    Public Sub FigureCopiesReplaceTextsAndStopAtThreeUnactivated()
        ' The template is 1000 high, so each copy is 1500 below the last, from hp2.
        Dim strOut As String = DrawFigures(4)
        Assert.Contains("ch 5100 600 400 0 ""A1" & vbCrLf, strOut)
        Assert.Contains("ch 5100 200 100 0 ""100" & vbCrLf, strOut)
        Assert.Contains("ch 5100 -900 400 0 ""A2" & vbCrLf, strOut)
        Assert.Contains("ch 5100 -2400 400 0 ""A3" & vbCrLf, strOut)
        Assert.DoesNotContain("A4", strOut)
        Assert.Equal(3, Split(strOut, "ci ").Length - 1)

        ' A second paste takes the rows afresh. A line that ends 500 below the template makes
        ' it 1500 high, so the copies are 2000 apart.
        strOut = DrawFigures(2, 2, "0 0 0 -500" & vbLf)
        Assert.Contains("ch 5100 -1400 400 0 ""A2" & vbCrLf, strOut)
        Assert.Equal(2, Split(strOut, "ci ").Length - 1)
    End Sub

    <Fact>
    Public Sub SavedRowsDrawTheSameLabelsOnNextStart()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        Dim strFirst As String
        Using app As New Desktop(2)
            Desktop.Clip("FG1" & vbTab & "-50" & vbTab & "300" & vbTab & "700", "FB2" & vbTab & "100" & vbTab & "250" & vbTab & "600")
            app.Settings(0, 2, 0)
            app.FromClipboard()
            app.SaveToFile(strFile)
            app.Execute()
            strFirst = app.Output()
            File.WriteAllText(app.TempFile, app.Original)
            ' The beam file is read back through Gloval.BeamListRead.
            Using again As New Desktop(2, app.Folder, False)
                again.LoadFromFile(strFile)
                again.Execute()
                Assert.Equal(strFirst, again.Output())
            End Using
        End Using
        Assert.Contains("""FB2 100", strFirst)
    End Sub

    <Fact>
    Public Sub SettingsAreKeptForTheNextStart()
        Using app As New Desktop(1)
            DrawFoundations(app)
            File.WriteAllText(app.TempFile, app.Original)
            Using again As New Desktop(1, app.Folder, False)
                Desktop.Clip(Foundations)
                again.FromClipboard()
                again.Execute()
                Dim strOut As String = again.Output()
                Assert.Contains("ly1" & vbCrLf & "lc2", strOut)
                Assert.Contains("""(-850)", strOut)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ErrorPathsLeaveJwcTempAsItWas()
        ' A row of three columns is no foundation: 実行 stays disabled, and 中止 changes nothing.
        Using app As New Desktop(1)
            app.Settings(0, 0, 0)
            Desktop.Clip("F1" & vbTab & "-50" & vbTab & "650")
            app.FromClipboard()
            app.Enter()
            app.Execute()
            Assert.True(app.Running)
            app.Cancel()
            Assert.Equal(app.Original, app.Output())
        End Using

        ' 実行 without 線色 shows its message and draws nothing.
        Using app As New Desktop(1)
            Desktop.Clip(Foundations)
            app.FromClipboard()
            app.Execute()
            app.Enter()
            Assert.True(app.Running)
            Assert.Equal(app.Original, File.ReadAllText(app.TempFile))
        End Using

        ' Without jwc_temp.txt the program says so and ends.
        Using app As New Desktop(1, Nothing, False)
            app.Enter()
            Assert.Null(app.Output())
        End Using
    End Sub
End Class
