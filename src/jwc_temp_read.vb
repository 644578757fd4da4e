''' <summary>
''' Reads jwc_temp.txt as Jw_cad writes it: the header, then the selected elements. Header tables
''' and element arrays are used from index 1; index 0 stays empty, so UBound 0 means none.
''' </summary>
Public Class jwc_temp_read

    ''' <summary>
    ''' Each of the four arrays takes all the words of its header line, with the keyword at index 0
    ''' blanked so values start at 1; strHp rows 1 and 2 hold the two words after hpN at column N,
    ''' and strDefGlay holds the character after lg on the first lg line.
    ''' </summary>
    Public Structure Header
        Dim strHs() As String
        Dim strHcw() As String
        Dim strHch() As String
        Dim strHcd() As String
        Dim strDefGlay As String
        Dim strHp(,) As String
    End Structure

    '線分
    Public Structure Sen
        Dim dblX1 As Double
        Dim dblY1 As Double
        Dim dblX2 As Double
        Dim dblY2 As Double
        ''' <summary>
        ''' Colour and type come from the last lcN and ltN lines read, not from the line itself;
        ''' strZukeiZokusei is the z1 to z5 word that came just before, or empty.
        ''' </summary>
        Dim shtPenColor As Short
        Dim shtType As Short
        Dim strZukeiZokusei As String
    End Structure

    '円・円弧
    Public Structure Enko
        Dim dblX1 As Double
        Dim dblY1 As Double
        Dim dblHankei As Double
        Dim dblS_kaku As Double
        Dim dblE_kaku As Double
        Dim dblHenpei As Double
        Dim dblKatamuki As Double
        ''' <summary>
        ''' Set to 1 when a ci line has three values or fewer, in which case the angle, henpei and
        ''' katamuki fields stay 0.
        ''' </summary>
        Dim bytZenenFlag As Byte
        Dim shtPenColor As Short
        Dim shtType As Short
    End Structure

    '点
    Public Structure Ten
        Dim dblX1 As Double
        Dim dblY1 As Double
        Dim shtPenColor As Short
        Dim strZukeiZokusei As String
    End Structure

    '文字
    Public Structure Moji
        Dim dblX1 As Double
        Dim dblY1 As Double
        Dim dbl_LX As Double
        Dim dbl_LY As Double
        Dim strString As String
        Dim strType As String
        Dim strMojiZokusei As String
        ''' <summary>
        ''' intKiten comes from the last ccN line and strType from the last cnN line, or "1" when
        ''' none was read yet; the sizes and colour are set only by cn0 and are otherwise kept from
        ''' before.
        ''' </summary>
        Dim intKiten As Integer
        Dim dblWide As Double
        Dim dblHight As Double
        Dim dblKankaku As Double
        Dim shtColor As Short
    End Structure

    '寸法
    Public Structure Sunpou
        ''' <summary>
        ''' One per msg line; holds the last line and the last text read before the next "#", as
        ''' each one overwrites the previous.
        ''' </summary>
        Dim SudtSen As Sen
        Dim SudtMoji As Moji
    End Structure

    'ソリッド
    Public Structure Solid
        Dim strSolidType As String
        Dim intPenColor As Integer
        Dim dblX1 As Double
        Dim dblY1 As Double
        Dim dblX2 As Double
        Dim dblY2 As Double
        Dim dblX3 As Double
        Dim dblY3 As Double
        Dim dblX4 As Double
        Dim dblY4 As Double
    End Structure

    Public Structure JwcData
        Dim SudtHeader As Header
        Dim SudtSen() As Sen
        Dim SudtEnko() As Enko
        Dim Sudtten() As Ten
        Dim SudtSunpou() As Sunpou
        Dim SudtSolid() As Solid
        Dim SudtMoji() As Moji
    End Structure

    ''' <summary>
    ''' Rebuilt from scratch by each Jwc_Temp_Get call; every array starts with only the empty slot
    ''' 0.
    ''' </summary>
    Public JwcTempData As JwcData

    '============================================================================
    '    機能      : jwc_temp.txt 読込
    '
    '    返り値    : Boolean 読込出来た場合 True
    '
    '    機能説明  : ファイル全体を JwcTempData に読込む。
    '
    '============================================================================
    Public Function Jwc_Temp_Get(ByVal strPath As String, ByVal intMode As Integer) As Boolean
        Dim intFile As Integer
        Dim strLine As String
        Dim strMoji As String
        Dim strWord() As String
        ' Up to eight numbers after the keyword; missing or non-numeric words give 0, so "ci 10 20
        ' 5" fills 10, 20, 5 and leaves the rest 0.
        Dim dblNum(7) As Double
        Dim ii As Integer
        Dim shtPenColor As Short
        Dim shtType As Short
        Dim shtTenColor As Short
        Dim intSolidColor As Integer
        Dim strZokusei As String = ""
        ' Template carrying the ccN and cnN settings into every later text; as a structure,
        ' assigning it into an array stores a copy, so later changes do not reach texts already
        ' stored.
        Dim udtMoji As New Moji
        Dim blnSunpou As Boolean = False

        With JwcTempData
            ReDim .SudtHeader.strHs(0)
            ReDim .SudtHeader.strHcw(0)
            ReDim .SudtHeader.strHch(0)
            ReDim .SudtHeader.strHcd(0)
            ReDim .SudtHeader.strHp(2, 99)
            .SudtHeader.strDefGlay = Nothing
            ReDim .SudtSen(0)
            ReDim .SudtEnko(0)
            ReDim .Sudtten(0)
            ReDim .SudtSunpou(0)
            ReDim .SudtSolid(0)
            ReDim .SudtMoji(0)
        End With
        udtMoji.strType = "1"

        intFile = FreeFile()
        Try
            FileOpen(intFile, strPath, OpenMode.Input, OpenAccess.Read)

            Do Until EOF(intFile)
                strLine = LineInput(intFile)

                ' 「"」以降は行末までが文字列
                strMoji = Nothing
                ' The first quote splits the line: for ch 10 20 5 0 "A B, strMoji is "A B" and
                ' only the part before the quote is split into words.
                If InStr(strLine, """") > 0 Then
                    strMoji = Mid(strLine, InStr(strLine, """") + 1)
                    strLine = Left(strLine, InStr(strLine, """") - 1)
                End If
                strWord = Split(Trim(strLine), " ")
                For ii = 0 To 7
                    dblNum(ii) = 0
                    If ii + 1 <= UBound(strWord) Then dblNum(ii) = Val(strWord(ii + 1))
                Next

                With JwcTempData
                    Select Case strWord(0)
                        Case "hs"
                            .SudtHeader.strHs = strWord
                            .SudtHeader.strHs(0) = ""
                        Case "hcw"
                            .SudtHeader.strHcw = strWord
                            .SudtHeader.strHcw(0) = ""
                        Case "hch"
                            .SudtHeader.strHch = strWord
                            .SudtHeader.strHch(0) = ""
                        Case "hcd"
                            .SudtHeader.strHcd = strWord
                            .SudtHeader.strHcd(0) = ""
                        ' lc10 with a value sets the solid colour; a bare lc10 sets pen colour 10
                        ' for lines and circles, because this case is matched before the general
                        ' lcN pattern below.
                        Case "lc10"
                            If UBound(strWord) >= 1 Then
                                intSolidColor = dblNum(0)
                            Else
                                shtPenColor = 10
                            End If
                        ' The attribute applies to the next line or point only and is cleared once
                        ' used.
                        Case "z1", "z2", "z3", "z4", "z5"
                            strZokusei = strWord(0)
                        Case "ci"
                            ReDim Preserve .SudtEnko(UBound(.SudtEnko) + 1)
                            With .SudtEnko(UBound(.SudtEnko))
                                .dblX1 = dblNum(0)
                                .dblY1 = dblNum(1)
                                .dblHankei = dblNum(2)
                                ' More than three values make an arc, as in ci -450 0 525 90 270 1
                                ' 0; ci 0 0 500 is a full circle.
                                If UBound(strWord) > 3 Then
                                    .dblS_kaku = dblNum(3)
                                    .dblE_kaku = dblNum(4)
                                    .dblHenpei = dblNum(5)
                                    .dblKatamuki = dblNum(6)
                                Else
                                    .bytZenenFlag = 1
                                End If
                                .shtPenColor = shtPenColor
                                .shtType = shtType
                            End With
                        Case "pt"
                            ReDim Preserve .Sudtten(UBound(.Sudtten) + 1)
                            With .Sudtten(UBound(.Sudtten))
                                .dblX1 = dblNum(0)
                                .dblY1 = dblNum(1)
                                ' Points use the pnN colour, not the lcN one.
                                .shtPenColor = shtTenColor
                                .strZukeiZokusei = strZokusei
                            End With
                            strZokusei = ""
                        Case "msg"
                            ReDim Preserve .SudtSunpou(UBound(.SudtSunpou) + 1)
                            ' Lines and texts that follow, up to the next "#", go into this new
                            ' dimension rather than the plain lists.
                            blnSunpou = True
                        Case "#"
                            blnSunpou = False
                        Case "sl", "sc", "se", "so", "sg"
                            ReDim Preserve .SudtSolid(UBound(.SudtSolid) + 1)
                            With .SudtSolid(UBound(.SudtSolid))
                                ' sl は点の数で sl2, sl3, sl4
                                .strSolidType = strWord(0)
                                ' sl gets its point count: sl with six numbers has UBound 6, and 6
                                ' \ 2 = 3 gives sl3; corners not given stay 0.
                                If strWord(0) = "sl" Then .strSolidType = "sl" & UBound(strWord) \ 2
                                .intPenColor = intSolidColor
                                .dblX1 = dblNum(0) : .dblY1 = dblNum(1)
                                .dblX2 = dblNum(2) : .dblY2 = dblNum(3)
                                .dblX3 = dblNum(4) : .dblY3 = dblNum(5)
                                .dblX4 = dblNum(6) : .dblY4 = dblNum(7)
                            End With
                        Case "ch", "cv", "cs", "cr", "co", "cp", "ct"
                            udtMoji.dblX1 = dblNum(0)
                            udtMoji.dblY1 = dblNum(1)
                            udtMoji.dbl_LX = dblNum(2)
                            udtMoji.dbl_LY = dblNum(3)
                            udtMoji.strString = strMoji
                            udtMoji.strMojiZokusei = strWord(0)
                            ' Inside a dimension the text type is the keyword itself instead of
                            ' the cnN value kept in the template.
                            If blnSunpou Then
                                ' 寸法の文字は種別に命令語を持つ
                                .SudtSunpou(UBound(.SudtSunpou)).SudtMoji = udtMoji
                                .SudtSunpou(UBound(.SudtSunpou)).SudtMoji.strType = strWord(0)
                            Else
                                ReDim Preserve .SudtMoji(UBound(.SudtMoji) + 1)
                                .SudtMoji(UBound(.SudtMoji)) = udtMoji
                            End If
                        Case Else
                            ' A line has no keyword: exactly four words, the first numeric being
                            ' X1, so the other coordinates sit one place lower in dblNum; 0 0 0
                            ' -500 gives (0, 0) to (0, -500).
                            If IsNumeric(strWord(0)) And UBound(strWord) = 3 Then
                                '線分（寸法の中では寸法線）
                                Dim udtSen As New Sen
                                udtSen.dblX1 = Val(strWord(0))
                                udtSen.dblY1 = dblNum(0)
                                udtSen.dblX2 = dblNum(1)
                                udtSen.dblY2 = dblNum(2)
                                udtSen.shtPenColor = shtPenColor
                                udtSen.shtType = shtType
                                udtSen.strZukeiZokusei = strZokusei
                                strZokusei = ""
                                ' Inside a dimension only the last line before "#" is kept.
                                If blnSunpou Then
                                    .SudtSunpou(UBound(.SudtSunpou)).SudtSen = udtSen
                                Else
                                    ReDim Preserve .SudtSen(UBound(.SudtSen) + 1)
                                    .SudtSen(UBound(.SudtSen)) = udtSen
                                End If
                            ElseIf strWord(0) Like "lg?" Then
                                ' Only the first lg line sets the default; lg? matches exactly
                                ' three characters.
                                If .SudtHeader.strDefGlay Is Nothing Then .SudtHeader.strDefGlay = Mid(strWord(0), 3)
                            ElseIf strWord(0) Like "hp#*" Then
                                ' N is the number after hp; N above 99 falls outside strHp and,
                                ' through the Catch, makes the read return False.
                                ii = Val(Mid(strWord(0), 3))
                                .SudtHeader.strHp(1, ii) = strWord(1)
                                .SudtHeader.strHp(2, ii) = strWord(2)
                            ElseIf strWord(0) Like "lc#*" Then
                                shtPenColor = Val(Mid(strWord(0), 3))
                            ElseIf strWord(0) Like "lt#*" Then
                                shtType = Val(Mid(strWord(0), 3))
                            ElseIf strWord(0) Like "pn#*" Then
                                shtTenColor = Val(Mid(strWord(0), 3))
                            ElseIf strWord(0) Like "cc#*" Then
                                udtMoji.intKiten = Val(Mid(strWord(0), 3))
                            ElseIf strWord(0) Like "cn#*" Then
                                ' cn0 は幅、高さ、間隔、色を持つ
                                udtMoji.strType = Mid(strWord(0), 3)
                                ' Other cnN values only change the type and leave the earlier
                                ' sizes in the template.
                                If udtMoji.strType = "0" Then
                                    udtMoji.dblWide = dblNum(0)
                                    udtMoji.dblHight = dblNum(1)
                                    udtMoji.dblKankaku = dblNum(2)
                                    udtMoji.shtColor = dblNum(3)
                                End If
                            End If
                    End Select
                End With
            Loop
        Catch exThrw As Exception
            ' Any error, including a file that cannot be opened, returns False and leaves
            ' JwcTempData with whatever was read so far.
            Return False
        Finally
            FileClose(intFile)
        End Try

        ' True only after every line up to the end of the file was read without error.
        Return True
    End Function
End Class
