''' <summary>
''' Rows read for each symbol type. Every array keeps slot 0 unused; rows start at index 1.
''' </summary>
Module Gloval

    Public Structure Foundation
        Dim strName As String
        Dim dblKataLevel As Double
        Dim dblSaki_Hight As Double
        Dim dblMoto_Hight As Double
        Dim dblSokoLevel As Double
    End Structure

    Public Structure Beam
        Dim strName As String
        Dim dblLevel As Double
        Dim dblWide As Double
        Dim dblHight As Double
    End Structure

    Public Structure Surabu
        Dim strName As String
        Dim dblLevel As Double
        Dim dblDeps As Double
    End Structure

    Public Structure Tategu
        Dim strName As String
        Dim dblKoshi As Double
        Dim dblKaikou As Double
    End Structure

    Public Structure ZahyoPoints
        Dim dblMax_X As Double
        Dim dblMax_Y As Double
        Dim dblMin_X As Double
        Dim dblMin_Y As Double
    End Structure

    Public udtFoundation(0) As Foundation
    Public udtBeam(0) As Beam
    Public udtSurabu(0) As Surabu
    Public udtTategu(0) As Tategu

    ''' <summary>
    ''' Empties all four arrays to slot 0 alone.
    ''' </summary>
    Public Sub Init()
        ReDim udtFoundation(0)
        ReDim udtBeam(0)
        ReDim udtSurabu(0)
        ReDim udtTategu(0)
    End Sub

    ''' <summary>
    ''' Reads a beam file as Form1.Button4 writes it: the type name 梁記号 on the first line, then
    ''' name, level, width and height split by tabs. Blank lines are skipped.
    ''' </summary>
    Public Function BeamListRead(ByVal strFileName As String) As Boolean
        Dim fg As Integer = FreeFile()
        Dim strLine As String
        Dim strArray() As String

        Try
            FileOpen(fg, strFileName, OpenMode.Input)
            strLine = LineInput(fg)
            If strLine <> "梁記号" Then
                MsgBox("【 梁記号 】 データではありません。", MsgBoxStyle.Critical)
                Return False
            End If

            Do Until EOF(fg)
                strLine = LineInput(fg)
                If Not (strLine = "") Then
                    strArray = Split(strLine, vbTab)

                    ReDim Preserve udtBeam(UBound(udtBeam) + 1)
                    Dim intIndex As Integer = UBound(udtBeam)
                    udtBeam(intIndex).strName = strArray(0)
                    udtBeam(intIndex).dblLevel = Val(strArray(1))
                    udtBeam(intIndex).dblWide = Val(strArray(2))
                    udtBeam(intIndex).dblHight = Val(strArray(3))
                End If
            Loop
        Catch exThrw As Exception
            MessageBox.Show(exThrw.Message)
            Return False
        Finally
            FileClose(fg)
        End Try

        Return True
    End Function
End Module
