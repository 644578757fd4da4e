Imports System.Diagnostics
Imports System.Threading

''' <summary>
''' Runs BF_Sign.exe as Jw_cad does, in a folder of its own with a copy of stubs/jwc_temp.txt, and
''' drives it as a user does: xclip fills the clipboard and xdotool clicks and types on the test
''' display. Positions are those of Form1.Designer.vb, scaled to the window as Mono draws it.
''' </summary>
Public Class Desktop
    Implements IDisposable

    Public Shared ReadOnly Base As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Folder As String
    Public ReadOnly Original As String
    Private ReadOnly App As Process
    Private Window As String
    Private Scale As Double

    Public Sub New(ByVal intType As Integer, Optional ByVal strFolder As String = Nothing, Optional ByVal blnTemp As Boolean = True)
        Folder = If(strFolder, Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        Directory.CreateDirectory(Folder)
        If blnTemp Then File.Copy(Path.Combine(Base, "jwc_temp.txt"), TempFile, True)
        If File.Exists(TempFile) Then Original = File.ReadAllText(TempFile)
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Base, "BF_Sign.exe") & """ " & intType)
        info.WorkingDirectory = Folder
        info.UseShellExecute = False
        App = Process.Start(info)
    End Sub

    Public ReadOnly Property TempFile As String
        Get
            Return Path.Combine(Folder, "jwc_temp.txt")
        End Get
    End Property

    Public Shared Function Run(ByVal strFile As String, ByVal strArgs As String, Optional ByVal strInput As String = Nothing) As String
        Dim info As New ProcessStartInfo(strFile, strArgs)
        info.UseShellExecute = False
        info.RedirectStandardInput = strInput IsNot Nothing
        info.RedirectStandardOutput = strInput Is Nothing
        Using p As Process = Process.Start(info)
            If strInput IsNot Nothing Then
                p.StandardInput.Write(strInput)
                p.StandardInput.Close()
                p.WaitForExit()
                Return ""
            End If
            Dim strOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strOut
        End Using
    End Function

    ''' <summary>Visible top-level windows, oldest first.</summary>
    Private Shared Function TopWindows() As String()
        Return Run("xdotool", "search --maxdepth 1 --onlyvisible --name .").Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).OrderBy(Function(w) CLng(w)).ToArray()
    End Function

    ''' <summary>Rows as a spreadsheet copies them: cells split by tabs, each row ended by CRLF.</summary>
    Public Shared Sub Clip(ByVal ParamArray strRows() As String)
        Run("sh", "-c ""xclip -selection clipboard -i >/dev/null 2>&1""", String.Concat(strRows.Select(Function(r) r & vbCrLf)))
    End Sub

    ''' <summary>Waits for the newest dialog, types strText into it if given, and presses Enter.</summary>
    Public Shared Sub PressEnter(ByVal strText As String, ByVal strMain As String)
        Dim strDialog As String = Nothing
        For i As Integer = 1 To 100
            strDialog = TopWindows().LastOrDefault()
            If strDialog IsNot Nothing AndAlso strDialog <> strMain Then Exit For
            Thread.Sleep(200)
        Next
        Assert.NotEqual(strMain, strDialog)
        Run("xdotool", "windowfocus " & strDialog)
        Thread.Sleep(300)
        If strText IsNot Nothing Then Run("xdotool", "type --delay 20 " & strText)
        Run("xdotool", "key Return")
        Thread.Sleep(1000)
    End Sub

    Public Sub Enter(Optional ByVal strText As String = Nothing)
        PressEnter(strText, Window)
    End Sub

    Public Sub Click(ByVal x As Integer, ByVal y As Integer)
        If Window Is Nothing Then
            For i As Integer = 1 To 100
                Window = Run("xdotool", "search --maxdepth 1 --onlyvisible --name ^BF_Sign").Split(ControlChars.Lf).First()
                If Window <> "" Then Exit For
                Thread.Sleep(200)
            Next
            Thread.Sleep(500)
            Scale = CInt(Split(Split(Run("xdotool", "getwindowgeometry " & Window), "Geometry: ")(1), "x")(0)) / 297
        End If
        Run("xdotool", String.Format("mousemove --window {0} {1} {2} click 1", Window, CInt(x * Scale), CInt(y * Scale)))
        Thread.Sleep(700)
    End Sub

    ''' <summary>Picks item intIndex of a drop-down list at (x, y).</summary>
    Public Sub Choose(ByVal x As Integer, ByVal y As Integer, ByVal intIndex As Integer)
        Click(x, y)
        Run("xdotool", "key " & String.Join(" ", Enumerable.Repeat("Down", intIndex + 1)) & " Return")
        Thread.Sleep(500)
    End Sub

    Public Sub TypeAt(ByVal x As Integer, ByVal y As Integer, ByVal strText As String)
        Click(x, y)
        Run("xdotool", "type --delay 20 " & strText)
    End Sub

    ' The controls, at their centres in Form1.Designer.vb.
    Public Sub FromClipboard()
        Click(148, 57)
    End Sub

    Public Sub SaveToFile(ByVal strFile As String)
        Click(148, 87)
        Enter(strFile)
    End Sub

    Public Sub LoadFromFile(ByVal strFile As String)
        Click(147, 118)
        Enter(strFile)
    End Sub

    ''' <summary>線色, 文字種 and レイヤ by list index, and 捨コン厚 and 砕石厚 when given.</summary>
    Public Sub Settings(ByVal intColor As Integer, ByVal intMojiType As Integer, ByVal intLayer As Integer, Optional ByVal strSute As String = Nothing, Optional ByVal strSaiseki As String = Nothing)
        Choose(66, 171, intColor)
        Choose(149, 171, intMojiType)
        Choose(232, 171, intLayer)
        If strSute IsNot Nothing Then TypeAt(115, 217, strSute)
        If strSaiseki IsNot Nothing Then TypeAt(234, 217, strSaiseki)
    End Sub

    Public Sub Execute()
        Click(117, 256)
    End Sub

    Public Sub Cancel()
        Click(179, 256)
    End Sub

    Public ReadOnly Property Running As Boolean
        Get
            Return Not App.HasExited
        End Get
    End Property

    ''' <summary>Waits for the program to end and returns the jwc_temp.txt it left.</summary>
    Public Function Output() As String
        Assert.True(App.WaitForExit(30000), "BF_Sign.exe did not end")
        Return If(File.Exists(TempFile), File.ReadAllText(TempFile), Nothing)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not App.HasExited Then App.Kill()
        App.Dispose()
    End Sub
End Class
