''' <summary>
''' Turns one parsed element record into a block of line-oriented text commands for a parser,
''' returned as a StringBuilder. The function walks the record's arrays in a fixed order: line
''' segments, arcs, points, dimensions, solids, then texts. For each item it adds the insertion
''' point (dbl_X, dbl_Y) and the optional offset to the stored coordinates, then passes them to
''' MojiRotation, with the insertion point as the first pair and dbl_Kakudo, before writing them.
''' Pen colour and line type are tracked in two strings that persist across sections, so a colour or
''' type command is written only when an item's stored value changes.
''' </summary>
Module ZahyoDataSet

    '============================================================================
    '    機能      : 要素(Element)データ・セット
    '
    '    返り値    : String 部分データ
    '
    '    機能説明  : 渡されたデータからParser用部分データを作成し返す。
    '
    '============================================================================
    Public Function Element_Data_Set(ByVal Data As jwc_temp_read.JwcData, ByVal dbl_X As Double, ByVal dbl_Y As Double, ByVal dbl_Kakudo As Double, Optional ByVal dblOffSetX As Double = 0, Optional ByVal dblOffSetY As Double = 0, Optional ByVal intLineType As Integer = 0, Optional ByVal intLineColor As Integer = 0) As System.Text.StringBuilder
        Dim dbl_aku As Double
        Dim dbl_bkaku As Double
        Dim dbl_X1 As Double
        Dim dbl_Y1 As Double
        Dim dbl_asize As Double
        Dim dbl_bsize As Double
        Dim dbl_csize As Double
        Dim dbl_dsize As Double
        Dim ii As Long
        Dim strLineColor As String
        Dim strLineType As String
        Dim strFillColor As String
        Dim strBuf As System.Text.StringBuilder

        ' A fresh builder is made on each call, and the caller receives it unconverted, so it must
        ' call ToString itself.
        strBuf = New System.Text.StringBuilder

        ' Empty strings make sure the first segment, arc or dimension writes its "lc" and "lt"
        ' commands, because CStr of a Short always yields digits and is never empty.
        strLineColor = ""
        strLineType = ""
        strFillColor = ""

        ' A type above 2 is written once here, before any geometry, while values 1 and 2 appear
        ' only through the per-item "lt" commands below.
        If intLineType > 2 Then
            strBuf.Append("lt" & intLineType & vbCrLf)
        End If

        '作図情報出力
        '線分出力
        For ii = 1 To UBound(Data.SudtSen)
            ' Each loop starts at index 1, so element 0 of every array is never written. Example:
            ' stored (10, 5), insertion point (100, 200) and offset (1, 2) give (111, 207) before
            ' the MojiRotation call.
            dbl_X1 = Data.SudtSen(ii).dblX1 + dbl_X + dblOffSetX
            dbl_Y1 = Data.SudtSen(ii).dblY1 + dbl_Y + dblOffSetY
            dbl_asize = Data.SudtSen(ii).dblX2 + dbl_X + dblOffSetX
            dbl_bsize = Data.SudtSen(ii).dblY2 + dbl_Y + dblOffSetY

            ' Both endpoints get the insertion point, not the offset-shifted point, as the first
            ' pair, so the offset is added before turning rather than moving the pivot.
            MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)
            MojiRotation(dbl_X, dbl_Y, dbl_asize, dbl_bsize, dbl_Kakudo)

            ' The comparison uses each item's stored pen even when intLineColor overrides it. Pens
            ' 3, 3, 5 write "lc3" and then "lc5", while with intLineColor = 7 the same changes
            ' write "lc7" twice.
            If strLineColor <> CStr(Data.SudtSen(ii).shtPenColor) Then
                strLineColor = CStr(Data.SudtSen(ii).shtPenColor)
                If intLineColor = 0 Then
                    strBuf.Append("lc" & strLineColor & vbCrLf)
                Else
                    strBuf.Append("lc" & intLineColor & vbCrLf)
                End If
            End If

            ' Type changes are tracked the same way as colour, so with intLineType above 2 the
            ' first segment repeats the type already written at the top.
            If strLineType <> CStr(Data.SudtSen(ii).shtType) Then
                strLineType = CStr(Data.SudtSen(ii).shtType)
                If intLineType = 0 Then
                    strBuf.Append("lt" & strLineType & vbCrLf)
                Else
                    strBuf.Append("lt" & intLineType & vbCrLf)
                End If
            End If

            '点群図形（画面で選択できない図形）のためz3コマンドを発生するようにした
            If Data.SudtSen(ii).strZukeiZokusei = "z3" Then
                ' This marker goes out just before the coordinate line it applies to, and only for
                ' an exact "z3" value.
                strBuf.Append("z3" & vbCrLf)
            End If

            ' A segment is a bare line of four numbers, x1 y1 x2 y2, and Double values joined with
            ' & are formatted by the current culture.
            strBuf.Append(dbl_X1 & " " & dbl_Y1 & " " & dbl_asize & " " & dbl_bsize & vbCrLf)
        Next

        '円弧出力
        If UBound(Data.SudtEnko) Then
            ' The If above is true for any nonzero UBound, including -1 for an empty array, but a
            ' loop from 1 then runs no passes, so only UBound 0 skips the block outright.
            For ii = 1 To UBound(Data.SudtEnko)
                dbl_X1 = Data.SudtEnko(ii).dblX1 + dbl_X + dblOffSetX
                dbl_Y1 = Data.SudtEnko(ii).dblY1 + dbl_Y + dblOffSetY
                ' The tilt has the whole turn added, while the centre is moved like any other
                ' point, and the radius and start and end angles are written unchanged.
                dbl_bkaku = Data.SudtEnko(ii).dblKatamuki + dbl_Kakudo

                MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)

                If strLineColor <> CStr(Data.SudtEnko(ii).shtPenColor) Then
                    strLineColor = CStr(Data.SudtEnko(ii).shtPenColor)
                    If intLineColor = 0 Then
                        strBuf.Append("lc" & strLineColor & vbCrLf)
                    Else
                        strBuf.Append("lc" & intLineColor & vbCrLf)
                    End If
                End If

                If strLineType <> CStr(Data.SudtEnko(ii).shtType) Then
                    strLineType = CStr(Data.SudtEnko(ii).shtType)
                    If intLineType = 0 Then
                        strBuf.Append("lt" & strLineType & vbCrLf)
                    Else
                        strBuf.Append("lt" & intLineType & vbCrLf)
                    End If
                End If

                ' No line break is written yet, because the flag decides whether the record ends
                ' here or carries more fields.
                strBuf.Append("ci " & dbl_X1 & " " & dbl_Y1 & " " & Data.SudtEnko(ii).dblHankei)

                ' Flag 1 gives a four-field "ci x y r" record, and any other value appends the
                ' start angle, end angle, flattening and turned tilt.
                If Data.SudtEnko(ii).bytZenenFlag = 1 Then
                    strBuf.Append(vbCrLf)
                Else
                    strBuf.Append(" " & Data.SudtEnko(ii).dblS_kaku & " " & Data.SudtEnko(ii).dblE_kaku & " " & Data.SudtEnko(ii).dblHenpei & " " & dbl_bkaku & vbCrLf)
                End If

            Next
        End If


        '点出力
        If UBound(Data.Sudtten) Then
            For ii = 1 To UBound(Data.Sudtten)
                dbl_X1 = Data.Sudtten(ii).dblX1 + dbl_X + dblOffSetX
                dbl_Y1 = Data.Sudtten(ii).dblY1 + dbl_Y + dblOffSetY

                MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)

                ' Points share the colour tracker with segments and arcs but never touch the type
                ' tracker, so a later dimension compares its type with the last segment or arc.
                If strLineColor <> CStr(Data.Sudtten(ii).shtPenColor) Then
                    strLineColor = CStr(Data.Sudtten(ii).shtPenColor)
                    If intLineColor = 0 Then
                        strBuf.Append("lc" & strLineColor & vbCrLf)
                    Else
                        strBuf.Append("lc" & intLineColor & vbCrLf)
                    End If
                End If

                ' Unlike "lc", "pn" is written for every point, always with the stored pen and
                ' regardless of intLineColor.
                strBuf.Append("pn" & CStr(Data.Sudtten(ii).shtPenColor) & vbCrLf)

                '点群図形（画面で選択できない図形）のためz3コマンドを発生するようにした
                If Data.Sudtten(ii).strZukeiZokusei = "z3" Then
                    strBuf.Append(Data.Sudtten(ii).strZukeiZokusei & vbCrLf)
                End If

                ' A point is written as "pt x y", after any "z3" marker.
                strBuf.Append("pt " & dbl_X1 & " " & dbl_Y1 & vbCrLf)
            Next
        End If

        '寸法出力
        If UBound(Data.SudtSunpou) Then
            ' Each dimension yields a block of "msg", its line, its text record and a closing "#",
            ' and its line part goes through the same colour and type tracking as a segment.
            For ii = 1 To UBound(Data.SudtSunpou)
                dbl_X1 = Data.SudtSunpou(ii).SudtSen.dblX1 + dbl_X + dblOffSetX
                dbl_Y1 = Data.SudtSunpou(ii).SudtSen.dblY1 + dbl_Y + dblOffSetY
                dbl_asize = Data.SudtSunpou(ii).SudtSen.dblX2 + dbl_X + dblOffSetX
                dbl_bsize = Data.SudtSunpou(ii).SudtSen.dblY2 + dbl_Y + dblOffSetY

                MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)
                MojiRotation(dbl_X, dbl_Y, dbl_asize, dbl_bsize, dbl_Kakudo)

                If strLineColor <> CStr(Data.SudtSunpou(ii).SudtSen.shtPenColor) Then
                    strLineColor = CStr(Data.SudtSunpou(ii).SudtSen.shtPenColor)
                    If intLineColor = 0 Then
                        strBuf.Append("lc" & strLineColor & vbCrLf)
                    Else
                        strBuf.Append("lc" & intLineColor & vbCrLf)
                    End If
                End If

                If strLineType <> CStr(Data.SudtSunpou(ii).SudtSen.shtType) Then
                    strLineType = CStr(Data.SudtSunpou(ii).SudtSen.shtType)
                    If intLineType = 0 Then
                        strBuf.Append("lt" & strLineType & vbCrLf)
                    Else
                        strBuf.Append("lt" & intLineType & vbCrLf)
                    End If
                End If

                strBuf.Append("msg" & vbCrLf)
                strBuf.Append(dbl_X1 & " " & dbl_Y1 & " " & dbl_asize & " " & dbl_bsize & vbCrLf)

                ' The text position is shifted and passed to MojiRotation on its own,
                ' independently of the line endpoints.
                dbl_X1 = Data.SudtSunpou(ii).SudtMoji.dblX1 + dbl_X + dblOffSetX
                dbl_Y1 = Data.SudtSunpou(ii).SudtMoji.dblY1 + dbl_Y + dblOffSetY

                MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)

                ' The record begins with the stored type word, then the position and the stored
                ' dbl_LX and dbl_LY values, which are not passed to MojiRotation, and ends with
                ' the string after an opening double quote with no closing one.
                strBuf.Append(Data.SudtSunpou(ii).SudtMoji.strType & " " & dbl_X1 & " " & dbl_Y1 & " " & Data.SudtSunpou(ii).SudtMoji.dbl_LX & " " & Data.SudtSunpou(ii).SudtMoji.dbl_LY & " """ & Data.SudtSunpou(ii).SudtMoji.strString & vbCrLf)

                strBuf.Append("#" & vbCrLf)
            Next
        End If

        'ソリッド・外形線出力
        If UBound(Data.SudtSolid) Then
            ' Solids bypass both trackers, so strLineColor and strLineType keep whatever the
            ' previous sections left in them.
            For ii = 1 To UBound(Data.SudtSolid)

                ' Every solid writes its own "lc10" command, a space and its stored colour,
                ' regardless of intLineColor.
                strBuf.Append("lc10 " & Data.SudtSolid(ii).intPenColor & vbCrLf)

                ' sl2, sl3 and sl4 carry two, three and four points, each shifted and passed to
                ' MojiRotation, all written under the keyword "sl", so only the number of values
                ' tells them apart in the output.
                Select Case Data.SudtSolid(ii).strSolidType
                    Case "sl2"
                        dbl_X1 = Data.SudtSolid(ii).dblX1 + dbl_X + dblOffSetX
                        dbl_Y1 = Data.SudtSolid(ii).dblY1 + dbl_Y + dblOffSetY
                        dbl_asize = Data.SudtSolid(ii).dblX2 + dbl_X + dblOffSetX
                        dbl_bsize = Data.SudtSolid(ii).dblY2 + dbl_Y + dblOffSetY

                        MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)
                        MojiRotation(dbl_X, dbl_Y, dbl_asize, dbl_bsize, dbl_Kakudo)

                        strBuf.Append("sl " & dbl_X1 & " " & dbl_Y1 & " " & dbl_asize & " " & dbl_bsize & vbCrLf)
                    Case "sl3"
                        dbl_X1 = Data.SudtSolid(ii).dblX1 + dbl_X + dblOffSetX
                        dbl_Y1 = Data.SudtSolid(ii).dblY1 + dbl_Y + dblOffSetY
                        dbl_asize = Data.SudtSolid(ii).dblX2 + dbl_X + dblOffSetX
                        dbl_bsize = Data.SudtSolid(ii).dblY2 + dbl_Y + dblOffSetY
                        dbl_aku = Data.SudtSolid(ii).dblX3 + dbl_X + dblOffSetX
                        dbl_bkaku = Data.SudtSolid(ii).dblY3 + dbl_Y + dblOffSetY

                        MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)
                        MojiRotation(dbl_X, dbl_Y, dbl_asize, dbl_bsize, dbl_Kakudo)
                        MojiRotation(dbl_X, dbl_Y, dbl_aku, dbl_bkaku, dbl_Kakudo)

                        strBuf.Append("sl " & dbl_X1 & " " & dbl_Y1 & " " & dbl_asize & " " & dbl_bsize & " " & dbl_aku & " " & dbl_bkaku & vbCrLf)
                    Case "sl4"
                        dbl_X1 = Data.SudtSolid(ii).dblX1 + dbl_X + dblOffSetX
                        dbl_Y1 = Data.SudtSolid(ii).dblY1 + dbl_Y + dblOffSetY
                        dbl_asize = Data.SudtSolid(ii).dblX2 + dbl_X + dblOffSetX
                        dbl_bsize = Data.SudtSolid(ii).dblY2 + dbl_Y + dblOffSetY
                        dbl_aku = Data.SudtSolid(ii).dblX3 + dbl_X + dblOffSetX
                        dbl_bkaku = Data.SudtSolid(ii).dblY3 + dbl_Y + dblOffSetY
                        dbl_csize = Data.SudtSolid(ii).dblX4 + dbl_X + dblOffSetX
                        dbl_dsize = Data.SudtSolid(ii).dblY4 + dbl_Y + dblOffSetY

                        MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)
                        MojiRotation(dbl_X, dbl_Y, dbl_asize, dbl_bsize, dbl_Kakudo)
                        MojiRotation(dbl_X, dbl_Y, dbl_aku, dbl_bkaku, dbl_Kakudo)
                        MojiRotation(dbl_X, dbl_Y, dbl_csize, dbl_dsize, dbl_Kakudo)

                        strBuf.Append("sl " & dbl_X1 & " " & dbl_Y1 & " " & dbl_asize & " " & dbl_bsize & " " & dbl_aku & " " & dbl_bkaku & " " & dbl_csize & " " & dbl_dsize & vbCrLf)
                    Case Else '角度がありうる図形sl5,sl6は、回転により本来8点になるべき点列数が16などの偶数になるため、ここに分類し、回転するようにした。
                        ' Any other type string is written under its own keyword, taken from
                        ' strSolidType.
                        dbl_X1 = Data.SudtSolid(ii).dblX1 + dbl_X + dblOffSetX
                        dbl_Y1 = Data.SudtSolid(ii).dblY1 + dbl_Y + dblOffSetY
                        ' Only the first point is moved here. The remaining fields are passed
                        ' on as stored, the third with the turn added.
                        dbl_asize = Data.SudtSolid(ii).dblX2
                        dbl_bsize = Data.SudtSolid(ii).dblY2
                        dbl_aku = Data.SudtSolid(ii).dblX3
                        dbl_bkaku = Data.SudtSolid(ii).dblY3
                        dbl_csize = Data.SudtSolid(ii).dblX4
                        dbl_dsize = Data.SudtSolid(ii).dblY4

                        ' Only this pair goes to MojiRotation. With dbl_Kakudo = 90, the third
                        ' field gains 90 * PI / 180, about 1.5708, so the turn is converted from
                        ' degrees before it is added to that field.
                        MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)

                        '角度を考えると中間点を移動するのは無理があるため、x1,y1のみ移動し、x3の角度を加算して角度を回転する
                        dbl_aku = dbl_aku + dbl_Kakudo * Math.PI / 180

                        strBuf.Append(Data.SudtSolid(ii).strSolidType & " " & dbl_X1 & " " & dbl_Y1 & " " & dbl_asize & " " & dbl_bsize & " " & dbl_aku & " " & dbl_bkaku & " " & dbl_csize & " " & dbl_dsize & vbCrLf)

                End Select

            Next
        End If

        'テキスト出力
        If UBound(Data.SudtMoji) Then
            ' Texts also leave the trackers alone, and for type "0" the colour travels inside the
            ' "cn0" command instead.
            For ii = 1 To UBound(Data.SudtMoji)

                dbl_X1 = Data.SudtMoji(ii).dblX1 + dbl_X + dblOffSetX
                dbl_Y1 = Data.SudtMoji(ii).dblY1 + dbl_Y + dblOffSetY

                MojiRotation(dbl_X, dbl_Y, dbl_X1, dbl_Y1, dbl_Kakudo)

                ' The type is compared as a string, so only exactly "0" gets the long form with
                ' width, height and spacing.
                If Data.SudtMoji(ii).strType = "0" Then
                    'コードがポイント（読取モードの通常）の場合、幅、高さ、間隔、色もコマンドに追加
                    strBuf.Append("cn0 " & Data.SudtMoji(ii).dblWide & " " & Data.SudtMoji(ii).dblHight & " " & Data.SudtMoji(ii).dblKankaku & " " & Data.SudtMoji(ii).shtColor & vbCrLf)
                Else
                    strBuf.Append("cn" & Data.SudtMoji(ii).strType & vbCrLf)
                End If

                ' These two values go to MojiRotation with pivot (0, 0) and without the insertion
                ' point or offset, so they are handled as a direction, not a position.
                dbl_asize = Data.SudtMoji(ii).dbl_LX
                dbl_bsize = Data.SudtMoji(ii).dbl_LY

                MojiRotation(0, 0, dbl_asize, dbl_bsize, dbl_Kakudo)

                ' The anchor code goes out unchanged on its own "cc" line, before the text record.
                strBuf.Append("cc" & Data.SudtMoji(ii).intKiten & vbCrLf)
                ' The keyword comes from strMojiZokusei, followed by the position, the turned
                ' direction pair and the string after a single opening quote.
                strBuf.Append(Data.SudtMoji(ii).strMojiZokusei & " " & dbl_X1 & " " & dbl_Y1 & " " & dbl_asize & " " & dbl_bsize & " """ & Data.SudtMoji(ii).strString & vbCrLf)
            Next
        End If

        ' The builder itself is returned. A record whose arrays hold nothing past index 0 gives an
        ' empty builder, or just one "lt" line when intLineType is above 2.
        Element_Data_Set = strBuf
    End Function
End Module
