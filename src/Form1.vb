' Turns tab-separated rows for foundations, beams, slabs, fittings or arbitrary figures into
' drawing command text and writes that text back over jwc_temp.txt. Form1_Load reads the template
' file through CL and restores saved settings, and the first command-line argument then fixes the
' kind. Button3_Click (clipboard) or Button5_Click (saved file) fills the Gloval arrays or
' strZahyoList. Button1_Click then validates the choices, derives a base point and a vertical
' pitch, and calls one Make_ method per row. The Make_ methods append to the shared strWbuff,
' either directly or through WriteLay, MakeLine and MakeText, which skip a command when its value
' equals the cached last value. Write_temp finally prints the buffer in one go and saves the
' settings.
Imports System.IO
Imports System.Math
Imports System.Text
Imports System.Text.RegularExpressions

Public Class Form1

    ''' <summary>
    ''' Filled by Jwc_Temp_Get in Form1_Load. Its JwcTempData header supplies text sizes, the scale
    ''' factor and the base points, and GetZahyou reads its elements.
    ''' </summary>
    Private CL As New jwc_temp_read
    ''' <summary>
    ''' The same name is read at startup with the strFoldName prefix and overwritten by Write_temp
    ''' with the strOutPutFoldName prefix. When both prefixes are empty, both refer to one file
    ''' relative to the working directory.
    ''' </summary>
    Dim strFileName As String = "jwc_temp.txt"
    Dim strFoldName As String '設定フォルダ名
    Dim strProFoldName As String ' プロジェクトフォルダ名
    Dim strOutPutFoldName As String '出力フォルダ名
    Dim blnCheckState As Boolean 'デバック（ダイアログ表示状態）用
    ''' <summary>
    ''' Every command produced by the Make_ methods, MakeLine, MakeText and WriteLay is appended
    ''' here as CRLF-terminated text. Nothing reaches disk until Write_temp prints the whole buffer.
    ''' </summary>
    Dim strWbuff As New StringBuilder
    Dim strClipbuff As String
    ''' <summary>
    ''' Used for the arbitrary-figure kind. Element 0 is the tab-separated header row whose cells
    ''' are matched against template text, and each later element is one data row that produces one
    ''' figure.
    ''' </summary>
    Dim strZahyoList As New List(Of String)
    Dim lngLowValue As Long
    Dim Zero As Double = 0.00001 '拡大率の誤差
    ''' <summary>
    ''' Indexed by bytErr_no. InputCheck refills the messages on every call and sets bytErr_no to
    ''' the one the caller should show.
    ''' </summary>
    Dim strErr_mes(20) As String
    Dim bytErr_no As Byte
    ''' <summary>
    ''' Read from the template header in Form1_Load. Every symbol dimension measured in text units
    ''' is multiplied by this factor before it is written.
    ''' </summary>
    Dim dblHosei As Double '文字の基本の長さ
    ''' <summary>
    ''' -1 matches no combo index, so the first WriteLay call always emits a layer line.
    ''' </summary>
    Dim intLastLay As Integer = -1
    ''' <summary>
    ''' The last colour, line type and cc value that MakeLine and MakeText wrote. A command is
    ''' skipped while the new value equals the cached one.
    ''' </summary>
    Dim intLastColor As Integer
    Dim intLastLine As Integer
    Dim intLastCc As Integer
    Dim cmds() As String
    ''' <summary>
    ''' Combo selections stored as Double, where -1 means nothing is chosen and InputCheck rejects
    ''' it. Callers add 1 to colour and text type before writing them.
    ''' </summary>
    Dim dblWriteColor As Double
    Dim dblWriteMojiType As Double
    Dim dblWriteLayer As Double
    Dim intJobNo As Integer
    ''' <summary>
    ''' Text width, height and spacing for the chosen text type, loaded in Button1_Click before any
    ''' Make_ method runs. All symbol sizes are derived from them.
    ''' </summary>
    Dim dblMojiWide As Double
    Dim dblMojiHight As Double
    Dim dblMojiD As Double
    ''' <summary>
    ''' Circle radius for fitting symbols. It is set in the fitting branch of Button1_Click before
    ''' Make_Tategu reads it.
    ''' </summary>
    Dim dblTateguHankei As Double
    ''' <summary>
    ''' Reusable list of x, y pairs for Make_KisoFugo. That method clears it before drawing text, so
    ''' each later call starts with an empty list.
    ''' </summary>
    Dim dblKisoFugo As New List(Of Double)
    ''' <summary>
    ''' Frame sizes of the current foundation symbol, recomputed at the top of Make_KisoFugo and
    ''' read only there.
    ''' </summary>
    Dim dblWakuW_L As Double '左の幅
    Dim dblWakuH_L As Double '左の幅
    Dim dblWakuW_R As Double '右の幅
    Dim dblWakuH_R As Double '右の幅
    Dim dblWakuW As Double '　全体の幅
    Dim dblWakuH As Double '　全体の縦
    ''' <summary>
    ''' Base point copied from the template header in Button1_Click. GetZahyou starts its bounding
    ''' box here, and the arbitrary-figure offset is measured from it.
    ''' </summary>
    Dim dblKitenX As Double '基点X
    Dim dblKitenY As Double '基点Y
    ''' <summary>
    ''' Offset applied to every arbitrary figure: the second header point minus the base point.
    ''' </summary>
    Dim dblTargetX As Double '基点X
    Dim dblTargetY As Double '基点Y
    Dim blnLoad_End As Boolean
    ''' <summary>
    ''' Starting sizes for beam symbols. Make_Beam_Sign recomputes dblFugoHight, dblFugoWide and
    ''' dblFugoShikiri from the text size before it uses them.
    ''' </summary>
    Private dblFugoHight As Double = 10.5 '梁記号の縦
    Private dblFugoWide As Double = 9 '梁記号の横
    Private dblFugoShikiri As Double = 1.75 '梁記号の分割間隔
    Private dblHarisoko As Double = 7 '梁記号の幅
    ''' <summary>
    ''' Bounding box of the template elements, filled by GetZahyou in the arbitrary-figure branch of
    ''' Button1_Click.
    ''' </summary>
    Private dblPoints As Gloval.ZahyoPoints
    ''' <summary>
    ''' Cells of the header row strZahyoList(0), split on tabs once in Button1_Click. Make_Zahyo
    ''' compares template strings against them column by column.
    ''' </summary>
    Dim strIndex() As String
    ''' <summary>
    ''' Passed through to ActivationForm.StartUp during the activation check.
    ''' </summary>
    Public intUpDateMode As Integer = 0
    ''' <summary>
    ''' Highest zero-based row offset drawn for arbitrary figures. Without activation it is capped
    ''' at 2, so at most three data rows are drawn.
    ''' </summary>
    Public intTryCount As Integer = 2
    ''' <summary>
    ''' Set by StartUp_ActivationCheck. Button1_Click lifts the arbitrary-figure row limit only when
    ''' this equals 884.
    ''' </summary>
    Private intActivationState As Integer

    ''' <summary>
    ''' Sets intActivationState by one of three paths: a GetCommand result of 3 is stored as is;
    ''' otherwise a True from StartUp gives 884, and a False shows the dialog modally and copies the
    ''' dialog's own state afterwards.
    ''' </summary>
    Private Sub StartUp_ActivationCheck()
        Dim strProductKey As String
        Dim strArry() As String
        Dim intReadKey As Integer

        ' The key passed on is the form title's text before its first space.
        strArry = Split(Me.Text, " ")
        strProductKey = strArry(0)
        intReadKey = My.Forms.ActivationForm.GetCommand
        Select Case intReadKey

            Case 3
                Me.intActivationState = 3
            Case Else

                If My.Forms.ActivationForm.StartUp(strProductKey, intUpDateMode) Then
                    intActivationState = 884
                Else
                    My.Forms.ActivationForm.ShowDialog()
                    intActivationState = My.Forms.ActivationForm.intActivationState
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Replaces the current data with rows pasted from the clipboard, parsing and validating each
    ''' row according to the kind in ComboBox1. The drawing and save buttons are enabled only if
    ''' every row passes.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click


        Dim lngRet As Long
        Dim strCliphodArray() As String
        Dim strCheckedArray() As String
        ' Earlier data is cleared first, so an import replaces rather than appends.
        Gloval.Init()
        strZahyoList.Clear()
        Try

            If Clipboard.ContainsText Then
                strClipbuff = Clipboard.GetText
            Else
                MsgBox("クリップボードの内容が対応できるものではありません。", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If

            ' Lines are split on CRLF only. Text with no CRLF yields a single element (UBound 0)
            ' and is rejected by the next check.
            strCliphodArray = Split(strClipbuff, vbCrLf)
            If UBound(strCliphodArray) < 1 Then
                MsgBox("クリップボードの内容が対応出来ないデータです。", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
            ' The last split element is never processed. For text ending in CRLF it is the empty
            ' remainder after the final break: "A\r\nB\r\n" splits into three parts, and the loop
            ' handles only the first two.
            For lngRet = 0 To UBound(strCliphodArray) - 1
                strCheckedArray = Split(strCliphodArray(lngRet), vbTab)

                Select Case ComboBox1.SelectedIndex
                    Case 0 '基礎の場合


                        ' Foundation and beam rows need exactly four tab-separated fields (UBound
                        ' 3); slab and fitting rows need three.
                        If Not (UBound(strCheckedArray) = 3) Then
                            MsgBox("クリップボードの内容が基礎データと異なります。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        ' IsMatch searches the whole name, so any name containing F or f passes.
                        If Not Regex.IsMatch(strCheckedArray(0), "(F|f|FW|fw)") Then
                            MsgBox("基礎の名前が不正です。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        ' Each array grows by one per row and the new row lands at UBound. Index 0
                        ' is left untouched, and every reader loops from index 1.
                        ReDim Preserve Gloval.udtFoundation(UBound(Gloval.udtFoundation) + 1)
                        Dim intIndex As Integer = UBound(Gloval.udtFoundation)
                        Gloval.udtFoundation(intIndex).strName = strCheckedArray(0)
                        Gloval.udtFoundation(intIndex).dblKataLevel = ChangeNum(strCheckedArray(1))
                        Gloval.udtFoundation(intIndex).dblSaki_Hight = ChangeNum(strCheckedArray(2))
                        Gloval.udtFoundation(intIndex).dblMoto_Hight = ChangeNum(strCheckedArray(3))
                        ' The bottom level is derived rather than pasted, e.g. dblKataLevel 0 and
                        ' dblMoto_Hight 500 give -500.
                        Gloval.udtFoundation(intIndex).dblSokoLevel = Gloval.udtFoundation(intIndex).dblKataLevel - Gloval.udtFoundation(intIndex).dblMoto_Hight

                    Case 1 ' 梁の場合

                        If Not (UBound(strCheckedArray) = 3) Then
                            MsgBox("クリップボードの内容が梁データと異なります。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        If Not Regex.IsMatch(strCheckedArray(0), "[FG|fg|FB|fb]") Then
                            MsgBox("梁の名前が不正です。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        ReDim Preserve Gloval.udtBeam(UBound(Gloval.udtBeam) + 1)
                        Dim intIndex As Integer = UBound(Gloval.udtBeam)
                        Gloval.udtBeam(intIndex).strName = strCheckedArray(0)
                        Gloval.udtBeam(intIndex).dblLevel = ChangeNum(strCheckedArray(1))
                        Gloval.udtBeam(intIndex).dblWide = ChangeNum(strCheckedArray(2))
                        Gloval.udtBeam(intIndex).dblHight = ChangeNum(strCheckedArray(3))

                    Case 2 ' スラブの場合

                        If Not (UBound(strCheckedArray) = 2) Then
                            MsgBox("クリップボードの内容がスラブデータと異なります。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        If Not Regex.IsMatch(strCheckedArray(0), "[S|s]") Then
                            MsgBox("スラブの名前が不正です。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        ReDim Preserve Gloval.udtSurabu(UBound(Gloval.udtSurabu) + 1)
                        Dim intIndex As Integer = UBound(Gloval.udtSurabu)
                        Gloval.udtSurabu(intIndex).strName = strCheckedArray(0)
                        Gloval.udtSurabu(intIndex).dblLevel = ChangeNum(strCheckedArray(1))
                        Gloval.udtSurabu(intIndex).dblDeps = ChangeNum(strCheckedArray(2))

                    Case 3 ' 建具記号
                        Dim strSasiteNo() As String
                        If Not (UBound(strCheckedArray) = 2) Then
                            MsgBox("クリップボードの内容が建具データと異なります。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        ' The name must contain a hyphen. Only the part before the first hyphen,
                        ' upper-cased, is tested against the pattern; the full name is stored.
                        If InStr(strCheckedArray(0), "-") = 0 Then
                            MsgBox("SD-1 などのように区切り文字「-」が必要です。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        strSasiteNo = Split(strCheckedArray(0), "-")
                        If Not Regex.IsMatch(StrConv(strSasiteNo(0), VbStrConv.Uppercase), "[AW|AD|SD|SW|SSD|SSW|WD|LD|SPD|SPW|PW|F|CD|ACD|GB|STD|AG|SG|BT|STW|XD|XW|PD|LHD|SSS]") Then
                            MsgBox("建具の名前が不正です。", MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End If

                        ReDim Preserve Gloval.udtTategu(UBound(Gloval.udtTategu) + 1)
                        Dim intIndex As Integer = UBound(Gloval.udtTategu)
                        Gloval.udtTategu(intIndex).strName = strCheckedArray(0)
                        Gloval.udtTategu(intIndex).dblKoshi = ChangeNum(strCheckedArray(1))
                        Gloval.udtTategu(intIndex).dblKaikou = ChangeNum(strCheckedArray(2))

                    Case Else '任意文字
                        ' The whole line is kept unsplit, the header row included, because
                        ' Make_Zahyo splits it later.
                        strZahyoList.Add(strCliphodArray(lngRet))

                End Select
            Next lngRet

        Catch exThrw As Exception

            MessageBox.Show(exThrw.Message)
            Exit Sub
        End Try

        ' Once data is loaded, the kind is locked, and drawing (Button1) and saving (Button4)
        ' become available.
        ComboBox1.Enabled = False
        Button1.Enabled = True
        Button4.Enabled = True
    End Sub
    ''' <summary>
    ''' Strips thousands commas and the characters +, / and * and then applies Val, which reads
    ''' leading numeric text and returns 0 when there is none. "1,400" becomes 1400, "+500" becomes
    ''' 500, and "abc" becomes 0.
    ''' </summary>
    Private Function ChangeNum(ByVal strString As String) As Double
        Dim strGetString As String

        strGetString = Replace(strString, ",", "")
        strGetString = Replace(strGetString, "+", "")
        strGetString = Replace(strGetString, "/", "")
        strGetString = Replace(strGetString, "*", "")
        Return Val(strGetString)
    End Function

    ''' <summary>
    ''' Returns False at the first combo still at -1 (colour, then text type, then layer). It
    ''' focuses that combo and leaves the message index in bytErr_no for the caller to show.
    ''' </summary>
    Private Function InputCheck() As Boolean
        'エラーメセージ設定

        strErr_mes(0) = "要素が選択されていません。"
        strErr_mes(1) = "線色の指定が不正です。"
        strErr_mes(2) = "文字種の指定が不正です。"
        strErr_mes(3) = "値の指定が不正です。"
        strErr_mes(4) = "レイヤの指定が不正です。"

        '線色
        If dblWriteColor = -1 Then
            bytErr_no = 1
            ComboBox35.Focus()
            Return False
        End If
        '文字種
        If dblWriteMojiType = -1 Then
            bytErr_no = 2
            ComboBox19.Focus()
            Return False
        End If
        'レイヤー
        If dblWriteLayer = -1 Then
            bytErr_no = 4
            ComboBox23.Focus()
            Return False
        End If


        Return True
    End Function
    ''' <summary>
    ''' Draws one foundation symbol centred on the insert point. The frame has a narrow left cell
    ''' holding the name and a right cell split into three rows, with level texts at the row lines
    ''' and the bottom edge. Below the frame comes a parenthesised figure, then the name again at
    ''' the frame's own width to the left. Every position is derived from the text size times
    ''' dblHosei.
    ''' </summary>
    Private Sub Make_KisoFugo(ByVal dblInsertX As Double, ByVal dblInsertY As Double, ByVal Foundation As Gloval.Foundation)


        '枠の作成
        dblWakuW_L = StringLenth.Moji_Wide("0000", dblMojiWide, dblMojiD) * dblHosei
        ' The cell widths are the measured widths of the sample strings "0000" and "3000_2000".
        ' Each row is one text height high and the frame is three rows tall; with text height 3
        ' and scale 1 the frame is 9 high.
        dblWakuW_R = StringLenth.Moji_Wide("3000_2000", dblMojiWide, dblMojiD) * dblHosei
        dblWakuH_R = dblMojiHight * dblHosei
        dblWakuH = dblWakuH_R * 3
        dblWakuH_L = dblWakuH_R * 3
        dblWakuW = dblWakuW_L + dblWakuW_R

        ' Five points, the last repeating the first, so MakeLine closes the rectangle with four
        ' segments.
        dblKisoFugo.Add(dblInsertX - dblWakuW / 2)
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2)
        dblKisoFugo.Add(dblInsertX - dblWakuW / 2)
        dblKisoFugo.Add(dblInsertY - dblWakuH / 2)
        dblKisoFugo.Add(dblInsertX + dblWakuW / 2)
        dblKisoFugo.Add(dblInsertY - dblWakuH / 2)
        dblKisoFugo.Add(dblInsertX + dblWakuW / 2)
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2)
        dblKisoFugo.Add(dblInsertX - dblWakuW / 2)
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2)

        Call WriteLay(dblWriteLayer)
        Call MakeLine(dblInsertX, dblInsertY, dblKisoFugo.ToArray, dblWriteColor + 1, 1, 0, 0)

        dblKisoFugo.Clear()
        ' Vertical divider between the left and right cells, at the left edge plus dblWakuW_L.
        dblKisoFugo.Add(dblInsertX - dblWakuW / 2 + dblWakuW_L)
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2)
        dblKisoFugo.Add(dblInsertX - dblWakuW / 2 + dblWakuW_L)
        dblKisoFugo.Add(dblInsertY - dblWakuH / 2)

        Call MakeLine(dblInsertX, dblInsertY, dblKisoFugo.ToArray, dblWriteColor + 1, 1, 0, 0)

        dblKisoFugo.Clear()
        ' Row line one row below the top, across the right cell only. With a frame 9 high centred
        ' at Y this is at Y+1.5, and the next line at Y-1.5.
        dblKisoFugo.Add(dblInsertX - dblWakuW / 2 + dblWakuW_L)
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2 - dblWakuH_R)
        dblKisoFugo.Add(dblInsertX + dblWakuW / 2)
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2 - dblWakuH_R)
        Call MakeLine(dblInsertX, dblInsertY, dblKisoFugo.ToArray, dblWriteColor + 1, 1, 0, 0)

        dblKisoFugo.Clear()
        dblKisoFugo.Add(dblInsertX - dblWakuW / 2 + dblWakuW_L)
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2 - (dblWakuH_R * 2))
        dblKisoFugo.Add(dblInsertX + (dblWakuW / 2))
        dblKisoFugo.Add(dblInsertY + dblWakuH / 2 - (dblWakuH_R * 2))
        Call MakeLine(dblInsertX, dblInsertY, dblKisoFugo.ToArray, dblWriteColor + 1, 1, 0, 0)


        '記号名
        dblKisoFugo.Clear()
        ' Midpoint of the left cell, so the name is centred in that cell.
        Dim dblNameX As Double = (dblInsertX - dblWakuW / 2 + (dblInsertX - dblWakuW / 2 + dblWakuW_L)) / 2
        Call MakeText(dblInsertX, dblInsertY, dblNameX, dblInsertY, 0, Foundation.strName, dblWriteMojiType + 1, 4, 0)

        'FG #D
        Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblWakuW / 2 + dblWakuW_L + dblWakuW_R / 2, dblInsertY + dblWakuH / 2 - dblWakuH_R, 0, Foundation.dblKataLevel, dblWriteMojiType + 1, 1, 0)


        '天端高 データがある場合のみ

        If Foundation.dblSaki_Hight <> Foundation.dblMoto_Hight Then
            Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblWakuW / 2 + dblWakuW_L, dblInsertY + dblWakuH / 2 - (dblWakuH_R * 2), 0, Foundation.dblSaki_Hight, dblWriteMojiType + 1, 0, 0)
        End If


        '原点高と天端高
        If Foundation.dblSaki_Hight = Foundation.dblMoto_Hight Then
            Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblWakuW / 2 + dblWakuW_L + dblWakuW_R / 2, dblInsertY + dblWakuH / 2 - (dblWakuH_R * 2), 0, Foundation.dblMoto_Hight, dblWriteMojiType + 1, 1, 0)
        Else
            Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblWakuW / 2 + dblWakuW_L + dblWakuW_R / 2, dblInsertY + dblWakuH / 2 - (dblWakuH_R * 2), 0, Foundation.dblSaki_Hight & " " & Foundation.dblMoto_Hight, dblWriteMojiType + 1, 1, 0)
        End If
        '捨てコンの高さ 
        Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblWakuW / 2 + dblWakuW_L + dblWakuW_R / 2, dblInsertY - dblWakuH / 2, 0, Foundation.dblSokoLevel, dblWriteMojiType + 1, 1, 0)
        '根改厚 前準備
        Dim strWork As String
        ' Val of an empty box is 0, so two empty boxes give the placeholder "(*)". Otherwise the
        ' text is "(" followed by the computed value; for example 0 − 500 − 50 − 100 gives
        ' "(-650", and the closing parenthesis is added further down.
        If Val(TextBox1.Text) = 0 And Val(TextBox2.Text) = 0 Then
            strWork = "(*)"
        Else
            strWork = "(" & Foundation.dblKataLevel - Foundation.dblMoto_Hight - Val(TextBox1.Text) - Val(TextBox2.Text)
        End If

        ' An explicit text size line is written here because the next MakeText call passes type 0,
        ' which writes no cn line of its own.
        strWbuff.Append("cn0 ")
        strWbuff.Append(dblMojiWide)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiHight)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiD)
        strWbuff.Append(" 9")
        strWbuff.Append(vbCrLf)

        '根改厚
        If Val(TextBox1.Text) = 0 And Val(TextBox2.Text) = 0 Then
        Else
            strWork = strWork & ")"
        End If
        ' Placed one row below the frame's lower edge.
        Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblWakuW / 2 + dblWakuW_L + dblWakuW_R / 2, dblInsertY - dblWakuH / 2 - dblWakuH_R, 0, strWork, 0, 1, 0)

        ' Text is reset to the fixed size 10 10 0 before the outside name label.
        strWbuff.Append("cn0 10 10 0 9")
        strWbuff.Append(vbCrLf)

        ' The label sits a whole frame width to the left of the insert point.
        Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblWakuW, dblInsertY, 0, Foundation.strName, 0, 5, 0)

    End Sub
    ''' <summary>
    ''' Writes seven lines in a fixed order: the form title, four combo indices and two text boxes.
    ''' Load_Setting reads the same order, so the two methods must change together.
    ''' </summary>
    Private Sub Save_Setting()

        Dim intFileJwc As Short

        Try
            intFileJwc = FreeFile()
            FileOpen(intFileJwc, strFoldName & "BF_Sign.dat", OpenMode.Output, OpenAccess.Write)

            ' The title comes first because Load_Setting accepts the file only when this line
            ' contains "BF_Sign".
            PrintLine(intFileJwc, Text)

            PrintLine(intFileJwc, ComboBox1.SelectedIndex)
            PrintLine(intFileJwc, ComboBox35.SelectedIndex)
            PrintLine(intFileJwc, ComboBox19.SelectedIndex)
            PrintLine(intFileJwc, ComboBox23.SelectedIndex)
            PrintLine(intFileJwc, TextBox1.Text)
            PrintLine(intFileJwc, TextBox2.Text)

        Catch exThrw As System.IO.FileNotFoundException
            FileClose(intFileJwc)
            Exit Sub
        Catch exThrw As Exception
            MessageBox.Show(exThrw.Message, Me.Text)
        Finally
            FileClose(intFileJwc)
        End Try

    End Sub
    ''' <summary>
    ''' Restores the controls from the settings file written by Save_Setting. It stops early without
    ''' changes when the first line lacks "BF_Sign".
    ''' </summary>
    Private Sub Load_Setting()

        Dim strBuff As String
        Dim intFileJwc As Short
        Try
            intFileJwc = FreeFile()
            FileOpen(intFileJwc, strFoldName & "BF_Sign.dat", OpenMode.Input, OpenAccess.Read)

            strBuff = LineInput(intFileJwc)
            ' Exit Sub inside Try still runs the Finally block, so the file is closed.
            If InStr(strBuff, "BF_Sign") = 0 Then
                Exit Sub
            End If

            strBuff = LineInput(intFileJwc)
            ' Each stored line goes through Val. Setting ComboBox1.SelectedIndex raises
            ' ComboBox1_SelectedIndexChanged, and Form1_Load later overrides this value from the
            ' command line.
            ComboBox1.SelectedIndex = Val(strBuff)

            strBuff = LineInput(intFileJwc)
            ComboBox35.SelectedIndex = Val(strBuff)

            strBuff = LineInput(intFileJwc)
            ComboBox19.SelectedIndex = Val(strBuff)

            strBuff = LineInput(intFileJwc)
            ComboBox23.SelectedIndex = Val(strBuff)

            strBuff = LineInput(intFileJwc)
            TextBox1.Text = strBuff

            strBuff = LineInput(intFileJwc)
            TextBox2.Text = strBuff

            FileClose(intFileJwc)

        Catch exThrw As System.IO.FileNotFoundException
            FileClose(intFileJwc)
            Exit Sub
        Catch exThrw As System.IO.EndOfStreamException
            FileClose(intFileJwc)
            Exit Sub
        Catch exThrw As System.IO.DirectoryNotFoundException
            FileClose(intFileJwc)
            Exit Sub
        Catch exThrw As System.IO.DriveNotFoundException
            FileClose(intFileJwc)
            Exit Sub
        Catch exThrw As Exception
            MessageBox.Show(exThrw.Message, Me.Text)
        Finally
            FileClose(intFileJwc)
        End Try


    End Sub

    ''' <summary>
    ''' Replaces the contents of the output file with the whole strWbuff text in one Print, then
    ''' saves the settings even if writing failed.
    ''' </summary>
    Private Sub Write_temp()
        Dim mintWf As Integer
        mintWf = FreeFile()

        Try
            FileOpen(mintWf, Me.strOutPutFoldName & Me.strFileName, OpenMode.Output, OpenAccess.Write)
            Print(mintWf, strWbuff.ToString)
        Catch exThrw As Exception
            MessageBox.Show(exThrw.Message, Me.Text)
        Finally
            FileClose(mintWf)
        End Try

        Call Save_Setting()

    End Sub

    ''' <summary>
    ''' Emits a layer line only when the layer differs from the last one written, using lower-case
    ''' hexadecimal: 10 gives "lya" and 255 gives "lyff".
    ''' </summary>
    Private Sub WriteLay(ByVal intLayNo As Integer)
        If intLastLay <> intLayNo Then
            strWbuff.Append("ly")
            strWbuff.Append(StrConv(Hex(intLayNo), VbStrConv.Lowercase))
            strWbuff.Append(vbCrLf)
            intLastLay = intLayNo
        End If
    End Sub
    ''' <summary>
    ''' Appends segment lines for a polyline given as flat x, y pairs, after any colour or line-type
    ''' change. Mode 1 or 2 mirrors about the kiten point, and a nonzero angle rotates about it;
    ''' every caller in this file passes mode 0 and angle 0.
    ''' </summary>
    Private Sub MakeLine(ByVal dblKitenX As Double, ByVal dblKitenY As Double, ByVal dblPoints() As Double, ByVal intColorNo As Integer, ByVal intLineNo As Integer, ByVal dblKakudo As Double, ByVal intMode As Integer)
        Dim i As Long

        ' Colour and line type are written only when they change, and are cached in intLastColor and
        ' intLastLine.
        If intColorNo <> intLastColor Then
            strWbuff.Append("lc")
            strWbuff.Append(intColorNo)
            strWbuff.Append(vbCrLf)
            intLastColor = intColorNo
        End If

        If intLineNo <> intLastLine Then
            strWbuff.Append("lt")
            strWbuff.Append(intLineNo)
            strWbuff.Append(vbCrLf)
            intLastLine = intLineNo
        End If

        Select Case intMode
            ' Mode 1 passes each pair to Hanten.HantenModel with axis "X", and mode 2 with axis
            ' "Y". Modes -1 and 0 leave the points alone.
            Case 1
                '左右反転
                For i = 0 To dblPoints.Count - 2 Step 2
                    Hanten.HantenModel(dblKitenX, dblKitenY, dblPoints(i), dblPoints(i + 1), "X")
                Next
            Case 2
                '上下反転
                For i = 0 To dblPoints.Count - 2 Step 2
                    Hanten.HantenModel(dblKitenX, dblKitenY, dblPoints(i), dblPoints(i + 1), "Y")
                Next
            Case -1
                '線分
            Case 0
                '表示
        End Select

        ' 度数反転
        Select Case dblKakudo
            Case 0
            Case Else
                ' Any nonzero angle sends each pair through Rotation.MojiRotation about the kiten
                ' point.
                For i = 0 To dblPoints.Count - 2 Step 2
                    Rotation.MojiRotation(dblKitenX, dblKitenY, dblPoints(i), dblPoints(i + 1), dblKakudo)
                Next
        End Select

        '文字列を作成する

        For i = 0 To dblPoints.Count - 4 Step 2
            strWbuff.Append(CStr(dblPoints(i)))
            strWbuff.Append(" ")
            strWbuff.Append(CStr(dblPoints(i + 1)))
            strWbuff.Append(" ")
            strWbuff.Append(CStr(dblPoints(i + 2)))
            strWbuff.Append(" ")
            strWbuff.Append(CStr(dblPoints(i + 3)))
            strWbuff.Append(vbCrLf)
        Next i


    End Sub

    ''' <summary>
    ''' Appends one text command. The width vector comes from the string's measured width for the
    ''' given text type, scaled by the header factor and pointed along the angle. Mirroring and
    ''' rotation move the point, and the cc and cn lines are written only when needed.
    ''' </summary>
    Private Sub MakeText(ByVal dblkitenX As Double, ByVal dblKitenY As Double, ByVal dblXp As Double, ByVal dblYp As Double, ByVal dblKakudo As Double, ByVal strText As String, ByVal dblMojiType As Double, ByVal intKiten As Integer, ByVal intMode As Integer)
        Dim dblMojiLen As Double
        Dim dblMojiVector(1) As Double

        ' A "cc" line is written only when intKiten differs from intLastCc, the last value written
        ' through this method.
        If intLastCc <> intKiten Then
            strWbuff.Append("cc")
            strWbuff.Append(intKiten)
            strWbuff.Append(vbCrLf)
            intLastCc = intKiten
        End If

        ' The width uses the type's width and spacing entries, so type 0 measures with the entries
        ' at index 0.
        dblMojiLen = StringLenth.Moji_Wide(strText, CL.JwcTempData.SudtHeader.strHcw(dblMojiType), CL.JwcTempData.SudtHeader.strHcd(dblMojiType))

        ' The vector is the width times the strHs factor, rotated: at angle 0 it is (width ×
        ' factor, 0), and at 90 it is about (0, width × factor).
        dblMojiVector(0) = dblMojiLen * Math.Cos(dblKakudo * PI / 180) * Val(CL.JwcTempData.SudtHeader.strHs("&H" & CL.JwcTempData.SudtHeader.strDefGlay))
        dblMojiVector(1) = dblMojiLen * Math.Sin(dblKakudo * PI / 180) * Val(CL.JwcTempData.SudtHeader.strHs("&H" & CL.JwcTempData.SudtHeader.strDefGlay))

        Select Case intMode
            ' Horizontal mirroring also reverses the vector, so the text runs from the mirrored
            ' point the other way.
            Case 1
                Hanten.HantenModel(dblkitenX, dblKitenY, dblXp, dblYp, "X")
                dblMojiVector(0) = -dblMojiVector(0)
                dblMojiVector(1) = -dblMojiVector(1)
            Case 2
                Hanten.HantenModel(dblkitenX, dblKitenY, dblXp, dblYp, "Y")
                ' Vertical mirroring swaps the codes 0↔2, 3↔5 and 6↔8 and leaves every other value
                ' as it is. This happens after the cc line has already been written.
                Select Case intKiten
                    Case 0
                        intKiten = 2
                    Case 3
                        intKiten = 5
                    Case 6
                        intKiten = 8

                    Case 2
                        intKiten = 0
                    Case 5
                        intKiten = 3
                    Case 8
                        intKiten = 6
                End Select
            Case -1
            Case 0
        End Select


        Select Case dblKakudo
            Case 0

            Case Else
                Rotation.MojiRotation(dblkitenX, dblKitenY, dblXp, dblYp, dblKakudo)
        End Select

        ' Type 0 writes no cn line and relies on the one already current; callers write an
        ' explicit "cn0 w h d 9" line before such calls.
        If dblMojiType <> 0 Then
            strWbuff.Append("cn")
            strWbuff.Append(dblMojiType)
            strWbuff.Append(vbCrLf)
        End If

        ' Output form: ch x y dx dy, then the text preceded by a double quote.
        strWbuff.Append("ch ")
        strWbuff.Append(dblXp)
        strWbuff.Append(" ")
        strWbuff.Append(dblYp)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiVector(0))
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiVector(1))
        strWbuff.Append(" ")
        strWbuff.Append(""""c)
        strWbuff.Append(strText)
        strWbuff.Append(vbCrLf)
    End Sub

    ''' <summary>
    ''' GroupBox1 is enabled only for foundations and beams, GroupBox2 for the four fixed kinds, and
    ''' neither for arbitrary figures.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Select Case ComboBox1.SelectedIndex
            Case 0
                GroupBox1.Enabled = True
                GroupBox2.Enabled = True
            Case 1
                GroupBox1.Enabled = True
                GroupBox2.Enabled = True
            Case 2
                GroupBox1.Enabled = False
                GroupBox2.Enabled = True
            Case 3
                GroupBox1.Enabled = False
                GroupBox2.Enabled = True
            Case Else
                GroupBox1.Enabled = False
                GroupBox2.Enabled = False
        End Select

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' 中止
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing this form ends the application, whether the close comes from Button2 or from the end
    ''' of Button1_Click.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Order matters: the template must load before the settings and before the scale factor is
    ''' read, and the command-line kind is applied last so that it overrides the saved ComboBox1
    ''' value.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        blnCheckState = True
        blnCheckState = False

        If blnCheckState Then
            strFoldName = "c:\jww\test\BF_Sign\"
            strProFoldName = "C:\Users\garvirix\Desktop\"

            strOutPutFoldName = "C:\Users\garvirix\Desktop\"
        Else
            strFoldName = ""
            strOutPutFoldName = ""
        End If

        ' Without a readable template nothing else can run, so the application exits.
        If Not (CL.Jwc_Temp_Get(strFoldName & strFileName, 0)) Then
            MsgBox("正常に【 jwc_temp.txt 】が読込出来ません。" & vbCrLf & vbCrLf & "このまま続けることができません。", MsgBoxStyle.Critical, Me.Text)
            Application.Exit()
            Exit Sub
        End If

        Call Load_Setting()


        ' The text in strDefGlay, read as hexadecimal and plus one, selects the strHs entry used
        ' as the scale; MakeText uses the entry without the plus one.
        dblHosei = Val(CL.JwcTempData.SudtHeader.strHs(("&H" & CL.JwcTempData.SudtHeader.strDefGlay) + 1))

        '----
        cmds = System.Environment.GetCommandLineArgs

        ' The first argument after the program path is a 1-based kind: "1" selects foundations
        ' (index 0) and "5" the arbitrary figures. The combo is then disabled so the kind cannot
        ' change.
        ComboBox1.SelectedIndex = CInt(cmds(1)) - 1
        ComboBox1.Enabled = False

    End Sub

    ''' <summary>
    ''' Validates the combos, reads the base point and text size from the template header, then
    ''' draws every loaded row, stacking each symbol one pitch below the previous one. The pitch
    ''' depends on the kind. Finally it writes the output, saves the settings and closes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim dblInsertY, dblInsertX As Double
        Dim Widehosei As Double = 5
        Dim dblRowHight As Double
        Dim dblBoxHight As Double
        Dim lngIndex As Long
        dblWriteColor = ComboBox35.SelectedIndex
        dblWriteMojiType = ComboBox19.SelectedIndex
        dblWriteLayer = ComboBox23.SelectedIndex


        If Not (InputCheck()) Then
            MsgBox(strErr_mes(bytErr_no), MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' The base point is the first header point; both Make_ calls and GetZahyou rely on it.
        dblKitenX = CL.JwcTempData.SudtHeader.strHp(1, 1)
        dblKitenY = CL.JwcTempData.SudtHeader.strHp(2, 1)

        ' The header text arrays are indexed by text type plus one, matching the "cn" value the
        ' Make_ methods write.
        dblMojiWide = CL.JwcTempData.SudtHeader.strHcw(dblWriteMojiType + 1)
        dblMojiHight = CL.JwcTempData.SudtHeader.strHch(dblWriteMojiType + 1)
        dblMojiD = CL.JwcTempData.SudtHeader.strHcd(dblWriteMojiType + 1)

        Select Case ComboBox1.SelectedIndex

            Case 0 ' 基礎記号の場合

                dblMojiHight = CL.JwcTempData.SudtHeader.strHch(dblWriteMojiType + 1)
                ' Foundation pitch: a frame of three rows plus a gap of two text heights. With
                ' height 3 and scale 1 that is 9 + 6 = 15, so row 2 sits 15 below row 1.
                dblRowHight = dblMojiHight * dblHosei
                dblBoxHight = dblRowHight * 3
                Widehosei = dblMojiHight * 2 * dblHosei
                For lngIndex = 1 To UBound(Gloval.udtFoundation)
                    dblInsertX = dblKitenX
                    dblInsertY = dblKitenY - (dblBoxHight + Widehosei) * (lngIndex - 1)
                    Call Make_KisoFugo(dblInsertX, dblInsertY, Gloval.udtFoundation(lngIndex))
                Next


            Case 1 ' 梁記号の場合

                ' Beam pitch: three rows of (height + 0.5) plus two heights. With height 3 and
                ' scale 1 that is 10.5 + 6 = 16.5.
                Widehosei = ((dblMojiHight + 0.5) * 3 + dblMojiHight * 2) * dblHosei
                For lngIndex = 1 To UBound(Gloval.udtBeam)
                    dblInsertX = dblKitenX
                    dblInsertY = dblKitenY - Widehosei * (lngIndex - 1)
                    Call Make_Beam_Sign(dblInsertX, dblInsertY, Gloval.udtBeam(lngIndex))

                Next


            Case 2 ' スラブの場合

                ' Slab pitch is five text heights, which is 15 for height 3 and scale 1.
                Widehosei = (dblMojiHight * 5) * dblHosei
                For lngIndex = 1 To UBound(Gloval.udtSurabu)
                    dblInsertX = dblKitenX
                    dblInsertY = dblKitenY - Widehosei * (lngIndex - 1)
                    Call Make_Surabu(dblInsertX, dblInsertY, Gloval.udtSurabu(lngIndex))

                Next

            Case 3 ' 建具記号の場合
                ' The fitting radius is half of (three heights + 1), and the pitch is two radii
                ' plus two heights. With height 3 and scale 1 the radius is 5 and the pitch is 16.
                dblTateguHankei = ((dblMojiHight * 3) + 1) / 2 * dblHosei
                Widehosei = dblTateguHankei * 2 + dblMojiHight * 2 * dblHosei
                For lngIndex = 1 To UBound(Gloval.udtTategu)
                    dblInsertX = dblKitenX
                    dblInsertY = dblKitenY - Widehosei * (lngIndex - 1)
                    Call Make_Tategu(dblInsertX, dblInsertY, Gloval.udtTategu(lngIndex))

                Next

            Case Else   '任意図形の場合
                dblPoints = GetZahyou()
                ' The pitch is the template's height plus a gap of 5 × scale (Widehosei still
                ' holds 5 here). A template spanning Y 100 to 120 at scale 1 gives a pitch of 25.
                Widehosei = dblPoints.dblMax_Y - dblPoints.dblMin_Y + Widehosei * dblHosei

                ' Every figure is offset by the second header point minus the base point.
                dblTargetX = CL.JwcTempData.SudtHeader.strHp(1, 2) - dblKitenX
                dblTargetY = CL.JwcTempData.SudtHeader.strHp(2, 2) - dblKitenY

                If blnCheckState Then
                    intActivationState = 0
                Else
                    StartUp_ActivationCheck()
                End If

                ' Unless the state is 884, a notice is shown and intTryCount keeps its value of at
                ' most 2, reduced further when fewer rows exist. When the state is 884, all data
                ' rows are drawn: with 10 lines in strZahyoList (header plus 9 rows) the limit
                ' becomes 8, so rows 1 to 9 are drawn.
                Select Case intActivationState

                    Case Is <> 884
                        MsgBox("ライセンス未認証のため作成出来る任意図形の数が制限されます。", MsgBoxStyle.Information, Me.Text)
                        If intTryCount > (strZahyoList.Count - 2) Then
                            intTryCount = strZahyoList.Count - 2
                        End If

                    Case Else

                        Me.intTryCount = strZahyoList.Count - 2

                End Select
                ' The header is split once here because every Make_Zahyo call compares against
                ' these cells.
                strIndex = Split(strZahyoList(0), vbTab)

                ' Offset n maps to data row n + 1, so row 0 of strZahyoList, the header, is never
                ' drawn. Each row is one pitch below the previous.
                For lngIndex = 0 To Me.intTryCount
                    dblInsertX = dblTargetX
                    dblInsertY = dblTargetY - Widehosei * lngIndex
                    Call Make_Zahyo(lngIndex + 1, dblInsertX, dblInsertY)
                Next

        End Select
        ' The buffer is written first; Save_Setting runs both inside Write_temp and here.
        Call Write_temp()
        Call Save_Setting()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws one arbitrary figure. It rereads the template, replaces every text element that
    ''' exactly equals a header cell with the same column's value from data row lngCount, and
    ''' appends the element data placed at dblX, dblY.
    ''' </summary>
    Private Sub Make_Zahyo(ByVal lngCount As Long, ByVal dblX As Double, ByVal dblY As Double)
        Dim lngColum As Long
        Dim lngLine As Long
        Dim strCheckedArray() As String
        Dim jwc_tempSet As New jwc_temp_read

        strCheckedArray = Split(strZahyoList(lngCount), vbTab)

        ' A row whose first cell is empty draws nothing.
        If strCheckedArray(0) = "" Then
            Exit Sub
        End If

        'Jwcテンポファイル読込

        If Not (jwc_tempSet.Jwc_Temp_Get(strFoldName & strFileName, 0)) Then
            MsgBox("正常に【 jwc_temp.txt 】が読込出来ません。" & vbCrLf & vbCrLf & "このまま続けることができません。", MsgBoxStyle.Critical, Me.Text)
            Application.Exit()
            Exit Sub
        End If

        With jwc_tempSet
            ' With header "NAME\tLEVEL" and row "A1\t300", a template text "NAME" becomes "A1" and
            ' "LEVEL" becomes "300". Every header column is indexed in the row, so a row needs at
            ' least as many cells as the header.
            For lngLine = 1 To UBound(.JwcTempData.SudtMoji)
                For lngColum = 0 To UBound(strIndex)


                    If .JwcTempData.SudtMoji(lngLine).strString = strIndex(lngColum) Then
                        .JwcTempData.SudtMoji(lngLine).strString = strCheckedArray(lngColum)
                    End If
                Next
            Next

        End With

        ' The element text comes from ZahyoDataSet.Element_Data_Set, called with the modified
        ' data, the insert offset and zeros for the remaining arguments.
        strWbuff.Append(ZahyoDataSet.Element_Data_Set(jwc_tempSet.JwcTempData, dblX, dblY, 0, 0, 0, 0, 0).ToString)

    End Sub

    ''' <summary>
    ''' Returns the box enclosing the base point and every point of the template's texts, lines,
    ''' points, circles, dimensions and solids. Button1_Click uses only its height, as the pitch
    ''' between stacked figures.
    ''' </summary>
    Private Function GetZahyou() As Gloval.ZahyoPoints
        Dim epPoint As Gloval.ZahyoPoints
        Dim lngLine As Long

        ' The box starts as the base point itself, so it always contains that point, and a
        ' template with no elements yields a zero-size box there.
        epPoint.dblMax_X = dblKitenX
        epPoint.dblMax_Y = dblKitenY
        epPoint.dblMin_X = dblKitenX
        epPoint.dblMin_Y = dblKitenY

        'データセット
        With CL
            '文字データ
            If Not (UBound(.JwcTempData.SudtMoji) = 0) Then
                For lngLine = 1 To UBound(.JwcTempData.SudtMoji)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtMoji(lngLine).dblX1, .JwcTempData.SudtMoji(lngLine).dblY1)
                    ' Each text contributes both its start point and its start plus its width
                    ' vector.
                    ZahyouHikaku(epPoint, .JwcTempData.SudtMoji(lngLine).dblX1 + .JwcTempData.SudtMoji(lngLine).dbl_LX, .JwcTempData.SudtMoji(lngLine).dblY1 + .JwcTempData.SudtMoji(lngLine).dbl_LY)
                Next
            End If

            '線分データ
            If Not (UBound(.JwcTempData.SudtSen) = 0) Then
                For lngLine = 1 To UBound(.JwcTempData.SudtSen)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtSen(lngLine).dblX1, .JwcTempData.SudtSen(lngLine).dblY1)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtSen(lngLine).dblX2, .JwcTempData.SudtSen(lngLine).dblY2)
                Next
            End If

            '点データ
            If Not (UBound(.JwcTempData.Sudtten) = 0) Then
                For lngLine = 1 To UBound(.JwcTempData.Sudtten)
                    ZahyouHikaku(epPoint, .JwcTempData.Sudtten(lngLine).dblX1, .JwcTempData.Sudtten(lngLine).dblY1)

                Next
            End If

            'データ円
            If Not (UBound(.JwcTempData.SudtEnko) = 0) Then
                For lngLine = 1 To UBound(.JwcTempData.SudtEnko)
                    ' Each circle contributes the four corners of its enclosing square, its centre
                    ' ± its radius.
                    ZahyouHikaku(epPoint, .JwcTempData.SudtEnko(lngLine).dblX1 + .JwcTempData.SudtEnko(lngLine).dblHankei, .JwcTempData.SudtEnko(lngLine).dblY1 + .JwcTempData.SudtEnko(lngLine).dblHankei)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtEnko(lngLine).dblX1 - .JwcTempData.SudtEnko(lngLine).dblHankei, .JwcTempData.SudtEnko(lngLine).dblY1 + .JwcTempData.SudtEnko(lngLine).dblHankei)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtEnko(lngLine).dblX1 - .JwcTempData.SudtEnko(lngLine).dblHankei, .JwcTempData.SudtEnko(lngLine).dblY1 - .JwcTempData.SudtEnko(lngLine).dblHankei)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtEnko(lngLine).dblX1 + .JwcTempData.SudtEnko(lngLine).dblHankei, .JwcTempData.SudtEnko(lngLine).dblY1 - .JwcTempData.SudtEnko(lngLine).dblHankei)
                Next
            End If
            '寸法データ
            If Not (UBound(.JwcTempData.SudtSunpou) = 0) Then
                For lngLine = 1 To UBound(.JwcTempData.SudtSunpou)

                    ZahyouHikaku(epPoint, .JwcTempData.SudtSunpou(lngLine).SudtSen.dblX1, .JwcTempData.SudtSunpou(lngLine).SudtSen.dblY1)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtSunpou(lngLine).SudtSen.dblX2, .JwcTempData.SudtSunpou(lngLine).SudtSen.dblY2)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtSunpou(lngLine).SudtMoji.dblX1, .JwcTempData.SudtSunpou(lngLine).SudtMoji.dblY1)
                    ZahyouHikaku(epPoint, .JwcTempData.SudtSunpou(lngLine).SudtMoji.dblX1 + .JwcTempData.SudtSunpou(lngLine).SudtMoji.dbl_LX, .JwcTempData.SudtSunpou(lngLine).SudtMoji.dblY1 + .JwcTempData.SudtSunpou(lngLine).SudtMoji.dbl_LY)

                Next
            End If

            'ソリッド
            If Not (UBound(.JwcTempData.SudtSolid) = 0) Then
                For lngLine = 1 To UBound(.JwcTempData.SudtSolid)
                    Select Case .JwcTempData.SudtSolid(lngLine).strSolidType
                        Case "sl2"
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX1, .JwcTempData.SudtSolid(lngLine).dblY1)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX2, .JwcTempData.SudtSolid(lngLine).dblY2)
                        Case "sl3"
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX1, .JwcTempData.SudtSolid(lngLine).dblY1)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX2, .JwcTempData.SudtSolid(lngLine).dblY2)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX3, .JwcTempData.SudtSolid(lngLine).dblY3)
                        Case "sl4"
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX1, .JwcTempData.SudtSolid(lngLine).dblY1)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX2, .JwcTempData.SudtSolid(lngLine).dblY2)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX3, .JwcTempData.SudtSolid(lngLine).dblY3)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX4, .JwcTempData.SudtSolid(lngLine).dblY4)

                        Case "sc", "se", "so", "sg"
                            ' These solid types contribute the four corners at X1, Y1 ± X2, with
                            ' X2 used as the offset on both axes.
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX1 + .JwcTempData.SudtSolid(lngLine).dblX2, .JwcTempData.SudtSolid(lngLine).dblY1 + .JwcTempData.SudtSolid(lngLine).dblX2)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX1 - .JwcTempData.SudtSolid(lngLine).dblX2, .JwcTempData.SudtSolid(lngLine).dblY1 + .JwcTempData.SudtSolid(lngLine).dblX2)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX1 - .JwcTempData.SudtSolid(lngLine).dblX2, .JwcTempData.SudtSolid(lngLine).dblY1 - .JwcTempData.SudtSolid(lngLine).dblX2)
                            ZahyouHikaku(epPoint, .JwcTempData.SudtSolid(lngLine).dblX1 + .JwcTempData.SudtSolid(lngLine).dblX2, .JwcTempData.SudtSolid(lngLine).dblY1 - .JwcTempData.SudtSolid(lngLine).dblX2)
                    End Select


                Next
            End If

        End With

        Return epPoint
    End Function

    ''' <summary>
    ''' Widens the box to include one point. The min test comes first: because min ≤ max, a value
    ''' below min cannot also exceed max, so one branch per axis is enough. With X from 0 to 10, a
    ''' point at 12 raises the maximum to 12, and a point at 5 changes nothing.
    ''' </summary>
    Private Sub ZahyouHikaku(ByRef ZahyouPoins As Gloval.ZahyoPoints, ByVal dblTargetX As Double, ByVal dblTargetY As Double)

        Select Case dblTargetX
            Case Is < ZahyouPoins.dblMin_X
                ZahyouPoins.dblMin_X = dblTargetX
            Case Is > ZahyouPoins.dblMax_X
                ZahyouPoins.dblMax_X = dblTargetX

        End Select

        Select Case dblTargetY
            Case Is < ZahyouPoins.dblMin_Y
                ZahyouPoins.dblMin_Y = dblTargetY
            Case Is > ZahyouPoins.dblMax_Y
                ZahyouPoins.dblMax_Y = dblTargetY

        End Select

    End Sub
    ''' <summary>
    ''' Draws one beam symbol: two end arcs joined by top and bottom lines, two inner chords
    ''' splitting it into three bands, texts in the bands and below, and the name out to the left.
    ''' All commands are appended directly rather than through MakeLine or MakeText.
    ''' </summary>
    Private Sub Make_Beam_Sign(ByVal dblInsertX As Double, ByVal dblInsertY As Double, ByVal Beam As Gloval.Beam)
        Dim dblhon As Double = 25 '引き出し線の長さ
        Dim dblSX, dblSY As Double
        ' dblKakudo is never assigned, so it stays 0. Every width vector below then has Cos = 1 and
        ' Sin = 0, which means horizontal text.
        Dim dblKakudo As Double
        ' The combos are validated again here, so each beam row re-checks them.
        If Not (InputCheck()) Then
            MsgBox(strErr_mes(bytErr_no), MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' With text height 3 and width 2: the symbol is (3 + 0.5) × 3 = 10.5 high and 6 wide, and
        ' the chords sit 1.75 from the centre line.
        dblFugoHight = ((dblMojiHight + 0.5) * 3)     '記号の高さ
        dblFugoWide = dblMojiWide * 3      '記号の幅

        dblFugoShikiri = dblMojiHight / 2 + 0.25

        '記号作成

        Dim dblHight As Double = dblFugoHight / 2
        Dim dblWide As Double = 1
        Dim dblX1 As Double = dblInsertX - dblFugoWide / 2 * dblHosei
        Dim dblY1 As Double = dblInsertY
        Dim dblX2 As Double = dblInsertX + dblFugoWide / 2 * dblHosei
        Dim dblY2 As Double = dblInsertY

        Dim dblL1X1 As Double = dblX1
        Dim dblL1Y1 As Double = dblInsertY + dblHight * dblHosei
        Dim dblL1X2 As Double = dblX2
        Dim dblL1Y2 As Double = dblInsertY + dblHight * dblHosei
        Dim dblL2X1, dblL2X2, dblL2Y1, dblL2Y2, dblL3X1, dblL3X2, dblL3Y1, dblL3Y2 As Double
        Dim dblL3X3, dblL3X4, dblL3Y3, dblL3Y4, dblC1X1, dblc1y1, dblC2x1, dblC2y1, dblC3x1, dblC3y1 As Double

        dblL2X1 = dblX1
        dblL2Y1 = dblInsertY - dblHight * dblHosei
        dblL2X2 = dblX2
        dblL2Y2 = dblInsertY - dblHight * dblHosei

        ' The inner chords run out to where the arcs cross heights ±dblFugoShikiri. With a radius
        ' of 5.25 and a chord offset of 1.75, each end extends √(27.5625 − 3.0625) ≈ 4.95 beyond
        ' the arc centres.
        dblL3X1 = dblL1X1 - Sqrt(dblHight ^ 2 - (dblFugoShikiri * dblWide) ^ 2) * dblHosei
        dblL3Y1 = dblInsertY + dblFugoShikiri * dblWide * dblHosei
        dblL3X2 = dblL1X2 + Sqrt(dblHight ^ 2 - (dblFugoShikiri * dblWide) ^ 2) * dblHosei
        dblL3Y2 = dblInsertY + dblFugoShikiri * dblWide * dblHosei

        dblL3X3 = dblL2X1 - Sqrt(dblHight ^ 2 - (dblFugoShikiri * dblWide) ^ 2) * dblHosei
        dblL3Y3 = dblInsertY - dblFugoShikiri * dblWide * dblHosei
        dblL3X4 = dblL2X2 + Sqrt(dblHight ^ 2 - (dblFugoShikiri * dblWide) ^ 2) * dblHosei
        dblL3Y4 = dblInsertY - dblFugoShikiri * dblWide * dblHosei


        ' The width and height texts sit at two thirds of the half-height above and below the
        ' centre.
        dblC1X1 = dblInsertX
        dblc1y1 = dblInsertY + dblHight * 2 / 3 * dblHosei

        dblC2x1 = dblInsertX
        dblC2y1 = dblInsertY - dblHight * 2 / 3 * dblHosei

        dblC3x1 = dblInsertX
        ' The bottom text sits one text height below the symbol's lower edge.
        dblC3y1 = dblInsertY - (dblFugoHight / 2 + dblMojiHight) * dblHosei


        Call WriteLay(dblWriteLayer)
        ' A pn9 and pt line are written at the insert point, then colour and text type directly,
        ' bypassing the MakeLine and MakeText caches.
        strWbuff.Append("pn9")
        strWbuff.Append(vbCrLf)
        strWbuff.Append("pt ")
        strWbuff.Append(dblInsertX)
        strWbuff.Append(" ")
        strWbuff.Append(dblInsertY)
        strWbuff.Append(vbCrLf)

        strWbuff.Append("lc")
        strWbuff.Append(dblWriteColor + 1)
        strWbuff.Append(vbCrLf)
        strWbuff.Append("cn")
        strWbuff.Append(dblWriteMojiType + 1)
        strWbuff.Append(vbCrLf)

        ' The left arc is centred at dblX1 and the right arc at dblX2, each with a radius of half
        ' the symbol height times the scale. They use the angles 90–270 and 270–90, so together
        ' they bulge outward at both ends.
        strWbuff.Append("ci ")
        strWbuff.Append(dblX1)
        strWbuff.Append(" ")
        strWbuff.Append(dblY1)
        strWbuff.Append(" ")
        strWbuff.Append(dblHight * dblHosei)
        strWbuff.Append(" 90 270 1 ")
        strWbuff.Append(dblKakudo)
        strWbuff.Append(vbCrLf)

        strWbuff.Append("ci ")
        strWbuff.Append(dblX2)
        strWbuff.Append(" ")
        strWbuff.Append(dblY2)
        strWbuff.Append(" ")
        strWbuff.Append(dblHight * dblHosei)
        strWbuff.Append(" 270 90 1 ")
        strWbuff.Append(dblKakudo)
        strWbuff.Append(vbCrLf)


        ' The four straight lines are written as bare coordinate quadruples.
        strWbuff.Append(dblL1X1)
        strWbuff.Append(" ")
        strWbuff.Append(dblL1Y1)
        strWbuff.Append(" ")
        strWbuff.Append(dblL1X2)
        strWbuff.Append(" ")
        strWbuff.Append(dblL1Y2)
        strWbuff.Append(vbCrLf)

        strWbuff.Append(dblL2X1)
        strWbuff.Append(" ")
        strWbuff.Append(dblL2Y1)
        strWbuff.Append(" ")
        strWbuff.Append(dblL2X2)
        strWbuff.Append(" ")
        strWbuff.Append(dblL2Y2)
        strWbuff.Append(vbCrLf)

        strWbuff.Append(dblL3X1)
        strWbuff.Append(" ")
        strWbuff.Append(dblL3Y1)
        strWbuff.Append(" ")
        strWbuff.Append(dblL3X2)
        strWbuff.Append(" ")
        strWbuff.Append(dblL3Y2)
        strWbuff.Append(vbCrLf)

        strWbuff.Append(dblL3X3)
        strWbuff.Append(" ")
        strWbuff.Append(dblL3Y3)
        strWbuff.Append(" ")
        strWbuff.Append(dblL3X4)
        strWbuff.Append(" ")
        strWbuff.Append(dblL3Y4)
        strWbuff.Append(vbCrLf)

        '記号名
        strWbuff.Append("cc4")
        strWbuff.Append(vbCrLf)
        ' The vector is half the string's scaled width along the angle; since dblKakudo is 0,
        ' dblSY is 0.
        dblSX = dblHosei * StringLenth.Moji_Wide(Beam.strName & " " & Beam.dblLevel, dblMojiWide, dblMojiD) * Math.Cos(dblKakudo * PI / 180) / 2
        dblSY = dblHosei * StringLenth.Moji_Wide(Beam.strName & " " & Beam.dblLevel, dblMojiWide, dblMojiD) * Math.Sin(dblKakudo * PI / 180) / 2
        Dim strWork As String
        ' A zero level is shown as "±0"; any other level as its number.
        If Beam.dblLevel = 0 Then
            strWork = "±" & Beam.dblLevel
        Else
            strWork = Beam.dblLevel
        End If
        strWbuff.Append("ch ")
        strWbuff.Append(dblInsertX)
        strWbuff.Append(" ")
        strWbuff.Append(dblInsertY)
        strWbuff.Append(" ")
        strWbuff.Append(dblSX)
        strWbuff.Append(" ")
        strWbuff.Append(dblSY)
        strWbuff.Append(" ")
        strWbuff.Append(""""c)
        strWbuff.Append(Beam.strName)
        strWbuff.Append(" ")
        strWbuff.Append(strWork)
        strWbuff.Append(vbCrLf)


        dblSX = dblHosei * StringLenth.Moji_Wide(Beam.dblWide, dblMojiWide, dblMojiD) * Math.Cos(dblKakudo * PI / 180) / 2
        dblSY = dblHosei * StringLenth.Moji_Wide(Beam.dblWide, dblMojiWide, dblMojiD) * Math.Sin(dblKakudo * PI / 180) / 2
        strWbuff.Append("ch ")
        strWbuff.Append(dblC1X1)
        strWbuff.Append(" ")
        strWbuff.Append(dblc1y1)
        strWbuff.Append(" ")
        strWbuff.Append(dblSX)
        strWbuff.Append(" ")
        strWbuff.Append(dblSY)
        strWbuff.Append(" ")
        strWbuff.Append(""""c)
        strWbuff.Append(Beam.dblWide)
        strWbuff.Append(vbCrLf)


        dblSX = dblHosei * StringLenth.Moji_Wide(Beam.dblHight, dblMojiWide, dblMojiD) * Math.Cos(dblKakudo * PI / 180) / 2
        dblSY = dblHosei * StringLenth.Moji_Wide(Beam.dblHight, dblMojiWide, dblMojiD) * Math.Sin(dblKakudo * PI / 180) / 2
        strWbuff.Append("ch ")
        strWbuff.Append(dblC2x1)
        strWbuff.Append(" ")
        strWbuff.Append(dblC2y1)
        strWbuff.Append(" ")
        strWbuff.Append(dblSX)
        strWbuff.Append(" ")
        strWbuff.Append(dblSY)
        strWbuff.Append(" ")
        strWbuff.Append(""""c)
        strWbuff.Append(Beam.dblHight)
        strWbuff.Append(vbCrLf)

        strWbuff.Append("cn0 ")
        strWbuff.Append(dblMojiWide)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiHight)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiD)
        strWbuff.Append(" ")
        strWbuff.Append("9")
        strWbuff.Append(vbCrLf)

        dblSX = dblHosei * StringLenth.Moji_Wide("*", dblMojiWide, dblMojiD) * Math.Cos(dblKakudo * PI / 180) / 2
        dblSY = dblHosei * StringLenth.Moji_Wide("*", dblMojiWide, dblMojiD) * Math.Sin(dblKakudo * PI / 180) / 2
        strWbuff.Append("cc1")
        strWbuff.Append(vbCrLf)

        ' The bottom text is level − height. For a name containing F with a nonzero text box, the
        ' value less both boxes is added in parentheses: level −100, height 800 and boxes 50 and
        ' 100 give "-900(-1050)".
        If InStr(StrConv(Beam.strName, VbStrConv.Uppercase), "F") = 0 Then
            '今回の梁の符号に「Ｆ」が無しの場合
            strWork = Beam.dblLevel - Beam.dblHight
        Else
            If Val(TextBox1.Text) = 0 And Val(TextBox2.Text) = 0 Then
                strWork = Beam.dblLevel - Beam.dblHight
            Else
                strWork = (Beam.dblLevel - Beam.dblHight) & "(" & Beam.dblLevel - Beam.dblHight - Val(TextBox1.Text) - Val(TextBox2.Text) & ")"
            End If

        End If

        strWbuff.Append("ch ")
        strWbuff.Append(dblC3x1)
        strWbuff.Append(" ")
        strWbuff.Append(dblC3y1)
        strWbuff.Append(" ")
        strWbuff.Append(dblSX)
        strWbuff.Append(" ")
        strWbuff.Append(dblSY)
        strWbuff.Append(" ")
        strWbuff.Append(""""c)
        strWbuff.Append(strWork)
        strWbuff.Append(vbCrLf)

        strWbuff.Append("cc3")
        strWbuff.Append(vbCrLf)

        ' Fixed size 10 10 0 for the outside label.
        strWbuff.Append("cn0 10 10 0 9")
        strWbuff.Append(vbCrLf)
        dblSX = dblHosei * StringLenth.Moji_Wide(Beam.strName, 10, 0) * Math.Cos(dblKakudo * PI / 180) / 2
        dblSY = dblHosei * StringLenth.Moji_Wide(Beam.strName, 10, 0) * Math.Sin(dblKakudo * PI / 180) / 2
        strWbuff.Append("ch ")
        ' The label sits 25 + half-height + half-width text units left of the insert point, times
        ' the scale. With half-height 5.25, width 6 and scale 1 that is 33.25.
        strWbuff.Append(dblInsertX - (dblhon + dblHight + dblFugoWide / 2) * dblHosei)
        strWbuff.Append(" ")
        strWbuff.Append(dblInsertY)
        strWbuff.Append(" ")
        strWbuff.Append(dblSX)
        strWbuff.Append(" ")
        strWbuff.Append(dblSY)
        strWbuff.Append(" ")
        strWbuff.Append(""""c)
        strWbuff.Append(Beam.strName)
        strWbuff.Append(vbCrLf)


    End Sub
    ''' <summary>
    ''' Draws one slab symbol: a three-row box with the name in the middle row, the level above and
    ''' the depth below. Outside the box it adds level − depth underneath and the name to the left.
    ''' </summary>
    Private Sub Make_Surabu(ByVal dblInsertX As Double, ByVal dblInsertY As Double, ByVal Surabu As Gloval.Surabu)
        Dim Fugo As New List(Of Double)
        Dim dblhon As Double = 25
        Dim dblBoxWide As Double
        Dim dblRowHight As Double
        Dim dblBoxHight As Double
        '達筆関数で幅を測定
        dblBoxWide = StringLenth.Moji_Wide("-1,400", dblMojiWide, dblMojiD) * dblHosei
        dblRowHight = dblMojiHight * dblHosei
        dblBoxHight = dblRowHight * 3

        Call WriteLay(dblWriteLayer)

        ' A closed rectangle of five points, drawn by MakeLine as four segments.
        Fugo.Add(dblInsertX - dblBoxWide / 2)
        Fugo.Add(dblInsertY + dblBoxHight / 2)

        Fugo.Add(dblInsertX + dblBoxWide / 2)
        Fugo.Add(dblInsertY + dblBoxHight / 2)

        Fugo.Add(dblInsertX + dblBoxWide / 2)
        Fugo.Add(dblInsertY - dblBoxHight / 2)

        Fugo.Add(dblInsertX - dblBoxWide / 2)
        Fugo.Add(dblInsertY - dblBoxHight / 2)

        Fugo.Add(dblInsertX - dblBoxWide / 2)
        Fugo.Add(dblInsertY + dblBoxHight / 2)

        Call MakeLine(dblInsertX, dblInsertY, Fugo.ToArray, dblWriteColor + 1, 1, 0, 0)

        Fugo.Clear()
        ' Row lines at ±half a row, dividing the box into three equal rows centred on the insert
        ' point.
        Fugo.Add(dblInsertX - dblBoxWide / 2)
        Fugo.Add(dblInsertY + dblRowHight / 2)
        Fugo.Add(dblInsertX + dblBoxWide / 2)
        Fugo.Add(dblInsertY + dblRowHight / 2)
        Call MakeLine(dblInsertX, dblInsertY, Fugo.ToArray, dblWriteColor + 1, 1, 0, 0)
        Fugo.Clear()

        Fugo.Add(dblInsertX - dblBoxWide / 2)
        Fugo.Add(dblInsertY - dblRowHight / 2)
        Fugo.Add(dblInsertX + dblBoxWide / 2)
        Fugo.Add(dblInsertY - dblRowHight / 2)
        Call MakeLine(dblInsertX, dblInsertY, Fugo.ToArray, dblWriteColor + 1, 1, 0, 0)
        Fugo.Clear()


        ' pn9, pt and cc4 are written directly; the cc4 here does not update the MakeText cache.
        strWbuff.Append("pn9")
        strWbuff.Append(vbCrLf)
        strWbuff.Append("pt ")
        strWbuff.Append(dblInsertX)
        strWbuff.Append(" ")
        strWbuff.Append(dblInsertY)
        strWbuff.Append(vbCrLf)
        strWbuff.Append("cc4")
        strWbuff.Append(vbCrLf)

        'サブル名
        Call MakeText(dblInsertX, dblInsertY, dblInsertX, dblInsertY, 0, Surabu.strName, dblWriteMojiType + 1, 4, 0)
        'レベル
        Dim strWork As String
        ' A zero level is shown as "±0".
        If Surabu.dblLevel = 0 Then
            strWork = "±" & Surabu.dblLevel
        Else
            strWork = Surabu.dblLevel
        End If
        Call MakeText(dblInsertX, dblInsertY + dblMojiHight * dblHosei, dblInsertX, dblInsertY + dblMojiHight * dblHosei, 0, strWork, dblWriteMojiType + 1, 4, 0)
        '深さ
        Call MakeText(dblInsertX, dblInsertY - dblMojiHight * dblHosei, dblInsertX, dblInsertY - dblMojiHight * dblHosei, 0, Surabu.dblDeps, dblWriteMojiType + 1, 4, 0)

        strWbuff.Append("cc1")
        strWbuff.Append(vbCrLf)
        strWbuff.Append("cn0 ")
        strWbuff.Append(dblMojiWide)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiHight)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiD)
        strWbuff.Append(" 9")
        strWbuff.Append(vbCrLf)

        '根改厚
        Call MakeText(dblInsertX, dblInsertY - dblBoxHight / 2 - dblMojiHight * dblHosei, dblInsertX, dblInsertY - dblBoxHight / 2 - dblMojiHight * dblHosei, 0, Surabu.dblLevel - Surabu.dblDeps, 0, 4, 0)

        strWbuff.Append("cc3")
        strWbuff.Append(vbCrLf)

        strWbuff.Append("cn0 10 10 0 9")
        strWbuff.Append(vbCrLf)

        '記号名
        Call MakeText(dblInsertX - dblhon * dblHosei - dblBoxWide / 2, dblInsertY, dblInsertX - dblhon * dblHosei - dblBoxWide / 2, dblInsertY, 0, Surabu.strName, 0, 4, 0)

    End Sub
    ''' <summary>
    ''' Draws one fitting symbol: a circle split by two chords, the name in the middle, the first
    ''' height below and the opening above, their sum at the top of the circle, and the name on the
    ''' left. dblTateguHankei must already be set by Button1_Click.
    ''' </summary>
    Private Sub Make_Tategu(ByVal dblInsertX As Double, ByVal dblInsertY As Double, ByVal Tategu As Gloval.Tategu)
        Dim dblWork As Double
        Dim Fugo As New List(Of Double)
        Dim dblhon As Double = 30
        Call WriteLay(dblWriteLayer)
        strWbuff.Append("pn9")
        strWbuff.Append(vbCrLf)
        strWbuff.Append("pt ")
        strWbuff.Append(dblInsertX)
        strWbuff.Append(" ")
        strWbuff.Append(dblInsertY)
        strWbuff.Append(vbCrLf)

        strWbuff.Append("lc")
        strWbuff.Append(dblWriteColor + 1)
        strWbuff.Append(vbCrLf)

        ' Unlike the beam arcs, this circle line carries only the centre and radius.
        strWbuff.Append("ci ")
        strWbuff.Append(dblInsertX)
        strWbuff.Append(" ")
        strWbuff.Append(dblInsertY)
        strWbuff.Append(" ")
        strWbuff.Append(dblTateguHankei)
        strWbuff.Append(vbCrLf)

        ' Half-length of chords half a text height from the centre. With radius 5 and an offset of
        ' 1.5 that is √(25 − 2.25) ≈ 4.77.
        dblWork = Sqrt(dblTateguHankei ^ 2 - (dblMojiHight / 2 * dblHosei) ^ 2)

        Fugo.Add(dblInsertX - dblWork)
        Fugo.Add(dblInsertY + dblMojiHight / 2 * dblHosei)
        Fugo.Add(dblInsertX + dblWork)
        Fugo.Add(dblInsertY + dblMojiHight / 2 * dblHosei)

        Call MakeLine(dblInsertX, dblInsertY, Fugo.ToArray, dblWriteColor + 1, 1, 0, 0)
        Fugo.Clear()

        Fugo.Add(dblInsertX - dblWork)
        Fugo.Add(dblInsertY - dblMojiHight / 2 * dblHosei)
        Fugo.Add(dblInsertX + dblWork)
        Fugo.Add(dblInsertY - dblMojiHight / 2 * dblHosei)

        Call MakeLine(dblInsertX, dblInsertY, Fugo.ToArray, dblWriteColor + 1, 1, 0, 0)
        Fugo.Clear()


        '品番
        Call MakeText(dblInsertX, dblInsertY, dblInsertX, dblInsertY, 0, Tategu.strName, dblWriteMojiType + 1, 4, 0)


        '高さ
        Dim strWork As String
        ' A zero height is shown as "±0".
        If Tategu.dblKoshi = 0 Then
            strWork = "±" & Tategu.dblKoshi
        Else
            strWork = Tategu.dblKoshi
        End If
        Call MakeText(dblInsertX, dblInsertY, dblInsertX, dblInsertY - dblMojiHight * dblHosei, 0, strWork, dblWriteMojiType + 1, 4, 0)
        '開口部
        Call MakeText(dblInsertX, dblInsertY, dblInsertX, dblInsertY + dblMojiHight * dblHosei, 0, Tategu.dblKaikou, dblWriteMojiType + 1, 4, 0)

        strWbuff.Append("cn0 ")
        strWbuff.Append(dblMojiWide)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiHight)
        strWbuff.Append(" ")
        strWbuff.Append(dblMojiD)
        strWbuff.Append(" 9")
        strWbuff.Append(vbCrLf)

        ' Written at the top of the circle: 0 and 2000 give 2000.
        Call MakeText(dblInsertX, dblInsertY, dblInsertX, dblInsertY + dblTateguHankei, 0, Tategu.dblKaikou + Tategu.dblKoshi, 0, 1, 0)

        strWbuff.Append("cn0 10 10 0 9")
        strWbuff.Append(vbCrLf)


        ' The label sits the radius plus 30 × scale to the left.
        Call MakeText(dblInsertX, dblInsertY, dblInsertX - dblTateguHankei - dblhon * dblHosei, dblInsertY, 0, Tategu.strName, 0, 3, 0)
    End Sub
    ''' <summary>
    ''' And binds tighter than Or, so the rejected keys are space through "/" (which includes "-",
    ''' "." and "+") and anything above "9". Control keys below space, such as backspace, pass.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        ' 数値のみの入力処理
        If e.KeyChar >= " "c And
           e.KeyChar < "0"c Or "9"c < e.KeyChar Or
           e.KeyChar = "/"c Then
            Beep()
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Saves the loaded rows for the current kind as text. The first line is the combo's item text,
    ''' followed by tab-separated rows, so Button5_Click can check the kind on reading. Foundations
    ''' omit the derived bottom level.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim intFg As DialogResult
        Dim itemArray As New System.Text.StringBuilder
        Dim fg As Integer = FreeFile()
        Dim intl As Long
        Dim intIndex As Integer

        With SaveFileDialog1
            'ダイアログボックスのタイトル
            .Title = "データ保存"
            '[ファイルの種類]に表示される選択肢を指定する
            .Filter = "テキストファイル(*.txt)|*.txt"
            'はじめのファイル名を指定する
            .FileName = ""
            .RestoreDirectory = True
        End With
        intFg = SaveFileDialog1.ShowDialog()

        If intFg = DialogResult.OK Then

            Select Case ComboBox1.SelectedIndex
                Case 0
                    Try
                        FileOpen(fg, SaveFileDialog1.FileName, OpenMode.Output)

                        itemArray.Append(ComboBox1.SelectedItem)
                        itemArray.Append(vbCrLf)

                        ' Length − 1 equals UBound, so the loop covers rows 1 to UBound and skips
                        ' the unused slot 0.
                        For intl = 1 To Gloval.udtFoundation.Length - 1
                            intIndex = intl
                            itemArray.Append(Trim(Gloval.udtFoundation(intIndex).strName))
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtFoundation(intIndex).dblKataLevel)
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtFoundation(intIndex).dblSaki_Hight)
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtFoundation(intIndex).dblMoto_Hight)
                            itemArray.Append(vbCrLf)

                        Next
                        ' PrintLine adds one more line break after the last row's CRLF. The
                        ' resulting empty line is skipped by Button5_Click's loader.
                        PrintLine(fg, itemArray.ToString)

                    Catch exThrw As Exception

                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try
                Case 1
                    Try
                        FileOpen(fg, SaveFileDialog1.FileName, OpenMode.Output)

                        itemArray.Append(ComboBox1.SelectedItem)
                        itemArray.Append(vbCrLf)

                        For intl = 1 To Gloval.udtBeam.Length - 1
                            intIndex = intl
                            itemArray.Append(Trim(Gloval.udtBeam(intIndex).strName))
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtBeam(intIndex).dblLevel)
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtBeam(intIndex).dblWide)
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtBeam(intIndex).dblHight)
                            itemArray.Append(vbCrLf)

                        Next
                        PrintLine(fg, itemArray.ToString)

                    Catch exThrw As Exception

                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try

                Case 2
                    Try
                        FileOpen(fg, SaveFileDialog1.FileName, OpenMode.Output)

                        itemArray.Append(ComboBox1.SelectedItem)
                        itemArray.Append(vbCrLf)

                        For intl = 1 To Gloval.udtSurabu.Length - 1
                            intIndex = intl
                            itemArray.Append(Trim(Gloval.udtSurabu(intIndex).strName))
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtSurabu(intIndex).dblLevel)
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtSurabu(intIndex).dblDeps)
                            itemArray.Append(vbCrLf)

                        Next
                        PrintLine(fg, itemArray.ToString)

                    Catch exThrw As Exception

                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try

                Case 3
                    Try
                        FileOpen(fg, SaveFileDialog1.FileName, OpenMode.Output)

                        itemArray.Append(ComboBox1.SelectedItem)
                        itemArray.Append(vbCrLf)

                        For intl = 1 To Gloval.udtTategu.Length - 1
                            intIndex = intl
                            itemArray.Append(Trim(Gloval.udtTategu(intIndex).strName))
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtTategu(intIndex).dblKoshi)
                            itemArray.Append(vbTab)
                            itemArray.Append(Gloval.udtTategu(intIndex).dblKaikou)
                            itemArray.Append(vbCrLf)

                        Next
                        PrintLine(fg, itemArray.ToString)

                    Catch exThrw As Exception

                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try
                Case Else
                    Try
                        FileOpen(fg, SaveFileDialog1.FileName, OpenMode.Output)

                        itemArray.Append(ComboBox1.SelectedItem)
                        itemArray.Append(vbCrLf)

                        ' Arbitrary figures are saved line by line, the header row included, so
                        ' reloading restores strZahyoList exactly.
                        For intl = 0 To strZahyoList.Count - 1
                            itemArray.Append(strZahyoList(intl))
                            itemArray.Append(vbCrLf)
                        Next
                        PrintLine(fg, itemArray.ToString)

                    Catch exThrw As Exception

                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads a file saved by Button4_Click for the current kind, replacing the loaded data. Its
    ''' first line must equal the combo item text; the rows are then parsed with ChangeNum, and
    ''' Button1 is enabled on success.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim intFg As DialogResult
        Dim fg As Integer = FreeFile()
        Dim strLine As String
        Dim strArray() As String

        With OpenFileDialog1
            'ダイアログボックスのタイトル
            .Title = "データ読込み"
            '[ファイルの種類]に表示される選択肢を指定する
            .Filter = "テキストファイル(*.txt)|*.txt"
            'はじめのファイル名を指定する
            .FileName = ""
            .RestoreDirectory = True

        End With

        intFg = OpenFileDialog1.ShowDialog()

        If intFg = DialogResult.OK Then
            ' The data is cleared before the file is checked, so a rejected file still leaves
            ' nothing loaded.
            Gloval.Init()
            strZahyoList.Clear()
            Select Case ComboBox1.SelectedIndex
                Case 0
                    Try

                        FileOpen(fg, OpenFileDialog1.FileName, OpenMode.Input)
                        strLine = LineInput(fg)
                        ' The header must match the combo text exactly; a file saved under another
                        ' kind is refused.
                        If strLine <> ComboBox1.SelectedItem Then
                            MsgBox("【 " + ComboBox1.SelectedItem + " 】 データではありません。", MsgBoxStyle.Critical, Me.Text)
                            FileClose(fg)
                            Exit Sub
                        End If


                        Do Until EOF(fg)
                            strLine = LineInput(fg)
                            ' Empty lines, such as the one PrintLine leaves at the end, are
                            ' skipped.
                            If Not (strLine = "") Then
                                strArray = Split(strLine, vbTab)

                                ReDim Preserve Gloval.udtFoundation(UBound(Gloval.udtFoundation) + 1)
                                Dim intIndex As Integer = UBound(Gloval.udtFoundation)
                                Gloval.udtFoundation(intIndex).strName = strArray(0)
                                Gloval.udtFoundation(intIndex).dblKataLevel = ChangeNum(strArray(1))
                                Gloval.udtFoundation(intIndex).dblSaki_Hight = ChangeNum(strArray(2))
                                Gloval.udtFoundation(intIndex).dblMoto_Hight = ChangeNum(strArray(3))
                                ' The bottom level is not stored in the file, so it is recomputed
                                ' from the two saved values.
                                Gloval.udtFoundation(intIndex).dblSokoLevel = Gloval.udtFoundation(intIndex).dblKataLevel - Gloval.udtFoundation(intIndex).dblMoto_Hight
                            End If
                        Loop
                        Button1.Enabled = True
                    Catch exThrw As Exception
                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try
                Case 1
                    ' Beam files are parsed by Gloval.BeamListRead, and Button1 is enabled only
                    ' when it returns True.
                    If Gloval.BeamListRead(OpenFileDialog1.FileName) Then
                        Button1.Enabled = True
                    End If
                Case 2
                    Try

                        FileOpen(fg, OpenFileDialog1.FileName, OpenMode.Input)
                        strLine = LineInput(fg)
                        If strLine <> ComboBox1.SelectedItem Then
                            MsgBox("【 " + ComboBox1.SelectedItem + " 】 データではありません。", MsgBoxStyle.Critical, Me.Text)
                            FileClose(fg)
                            Exit Sub
                        End If


                        Do Until EOF(fg)
                            strLine = LineInput(fg)
                            If Not (strLine = "") Then
                                strArray = Split(strLine, vbTab)

                                ReDim Preserve Gloval.udtSurabu(UBound(Gloval.udtSurabu) + 1)
                                Dim intIndex As Integer = UBound(Gloval.udtSurabu)
                                Gloval.udtSurabu(intIndex).strName = strArray(0)
                                Gloval.udtSurabu(intIndex).dblLevel = ChangeNum(strArray(1))
                                Gloval.udtSurabu(intIndex).dblDeps = ChangeNum(strArray(2))
                            End If
                        Loop
                        Button1.Enabled = True
                    Catch exThrw As Exception
                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try
                Case 3
                    Try

                        FileOpen(fg, OpenFileDialog1.FileName, OpenMode.Input)
                        strLine = LineInput(fg)
                        If strLine <> ComboBox1.SelectedItem Then
                            MsgBox("【 " + ComboBox1.SelectedItem + " 】 データではありません。", MsgBoxStyle.Critical, Me.Text)
                            FileClose(fg)
                            Exit Sub
                        End If


                        Do Until EOF(fg)
                            strLine = LineInput(fg)
                            If Not (strLine = "") Then
                                strArray = Split(strLine, vbTab)

                                ReDim Preserve Gloval.udtTategu(UBound(Gloval.udtTategu) + 1)
                                Dim intIndex As Integer = UBound(Gloval.udtTategu)
                                Gloval.udtTategu(intIndex).strName = strArray(0)
                                Gloval.udtTategu(intIndex).dblKoshi = ChangeNum(strArray(1))
                                Gloval.udtTategu(intIndex).dblKaikou = ChangeNum(strArray(2))
                            End If
                        Loop
                        Button1.Enabled = True

                    Catch exThrw As Exception
                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try
                Case Else
                    Try

                        FileOpen(fg, OpenFileDialog1.FileName, OpenMode.Input)
                        strLine = LineInput(fg)
                        If strLine <> ComboBox1.SelectedItem Then
                            MsgBox("【 " + ComboBox1.SelectedItem + " 】 データではありません。", MsgBoxStyle.Critical, Me.Text)
                            FileClose(fg)
                            Exit Sub
                        End If


                        Do Until EOF(fg)
                            strLine = LineInput(fg)
                            If Not (strLine = "") Then
                                ' Lines are stored whole; the first stored line becomes the header
                                ' used by Make_Zahyo.
                                strZahyoList.Add(strLine)
                            End If
                        Loop
                        Button1.Enabled = True
                    Catch exThrw As Exception
                        MessageBox.Show(exThrw.Message)
                    Finally
                        FileClose(fg)
                    End Try

            End Select
        End If

    End Sub
End Class
