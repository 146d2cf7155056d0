' One test for each job of the program (start, choose and convert, browse, exit), through Form1 as
' the program runs it, on files written beside the test exe: Application.StartupPath is the test
' output folder, as is the working directory unless a test moves it.
Public Class JobTests
    Private ReadOnly dir As String = Application.StartupPath

    ' Writes SaveData.ini and shows a new Form1, which runs Form1_Load.
    Private Function Start(saveData As String) As Form
        File.WriteAllText(Path.Combine(dir, "SaveData.ini"), saveData)
        Dim f As New Form1()
        f.Show()
        Return f
    End Function

    ' Clicks the named button and closes each dialog that it opens; true when one was opened.
    Private Function ClickAndClose(f As Form, name As String) As Boolean
        Dim shown = False
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each o In Application.OpenForms.Cast(Of Form)().ToList()
                                   If o IsNot f Then o.Close() : shown = True
                               Next
                           End Sub
        t.Start()
        CType(f.Controls(name), Button).PerformClick()
        t.Dispose()
        Return shown
    End Function

    ' Section → key → value.
    Private Function ReadIni(name As String) As Dictionary(Of String, Dictionary(Of String, String))
        Dim ini As New Dictionary(Of String, Dictionary(Of String, String))
        Dim section As Dictionary(Of String, String) = Nothing
        For Each line In File.ReadAllLines(Path.Combine(dir, name))
            If line.StartsWith("[") Then
                section = New Dictionary(Of String, String)
                ini(line.Trim("["c, "]"c)) = section
            ElseIf line.Contains("=") Then
                section(line.Split("="c)(0)) = line.Split("="c)(1)
            End If
        Next
        Return ini
    End Function

    ' Runs a bash line of xdotool calls in the background, to act on the display while a test waits.
    Private Shared Sub Xdotool(script As String)
        Process.Start(New ProcessStartInfo("bash", "-c """ & script & """") With {.UseShellExecute = False})
    End Sub

    <Fact>
    Public Sub StartListsSevenNamesFromSaveData()
        Using f = Start("[キャラクタ名]" & vbCrLf & "1=アリス" & vbCrLf & "2=ボブ" & vbCrLf & "5=エマ" & vbCrLf)
            Dim combo = CType(f.Controls("ComboBox1"), ComboBox)
            Assert.Equal({"アリス", "ボブ", "未設定", "未設定", "エマ", "未設定", "未設定"}, combo.Items.Cast(Of String)())
            Assert.Equal(0, combo.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub ConvertWritesLogCountsIntoChosenCharacter()
        Dim before = "[キャラ別所持数1]" & vbCrLf & "0=120" & vbCrLf & "[キャラ別所持数3]" & vbCrLf & "0=7" & vbCrLf &
            "30=9" & vbCrLf & "[キャラ別所持数4]" & vbCrLf & "2=5" & vbCrLf
        File.WriteAllText(Path.Combine(dir, "OwnMaterial.ini"), before)
        Dim log = Path.Combine(dir, "log.txt")
        File.WriteAllLines(log, {"幹,250", "", "鋼鉄,12", "不明な品,9", "ジェムストーン：Sグレード,4", "幹,300"})
        ' Started from another working directory: the backup is still of the file beside the exe.
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(dir, "elsewhere")).FullName)
        Using f = Start("")
            CType(f.Controls("ComboBox1"), ComboBox).SelectedIndex = 2
            f.Controls("TextBox1").Text = log
            Assert.True(ClickAndClose(f, "Button2"))
        End Using
        Directory.SetCurrentDirectory(dir)
        Assert.Equal(before, File.ReadAllText(Path.Combine(dir, "OwnMaterial.ini.org")))
        Dim now = ReadIni("OwnMaterial.ini"), old = ReadIni("OwnMaterial.ini.org")
        Dim expected = Enumerable.Range(0, 59).ToDictionary(Function(k) k.ToString(), Function(k) "0")
        expected("0") = "300" : expected("24") = "12" : expected("58") = "4"
        Assert.Equal(expected, now("キャラ別所持数3"))
        now.Remove("キャラ別所持数3") : old.Remove("キャラ別所持数3")
        Assert.Equal(old, now)
    End Sub

    <Fact>
    Public Sub ConvertWithEmptyPathWritesNothing()
        Dim before = "[キャラ別所持数1]" & vbCrLf & "0=120" & vbCrLf
        File.WriteAllText(Path.Combine(dir, "OwnMaterial.ini"), before)
        File.Delete(Path.Combine(dir, "OwnMaterial.ini.org"))
        Using f = Start("")
            Assert.True(ClickAndClose(f, "Button2"))
        End Using
        Assert.False(File.Exists(Path.Combine(dir, "OwnMaterial.ini.org")))
        Assert.Equal(before, File.ReadAllText(Path.Combine(dir, "OwnMaterial.ini")))
    End Sub

    <Fact>
    Public Sub BrowsePutsChosenFileInTextBox()
        Dim log = Path.Combine(dir, "chosen.txt")
        File.WriteAllText(log, "")
        Using f = Start("")
            Dim box = f.Controls("TextBox1")
            box.Text = "kept"
            Assert.True(ClickAndClose(f, "Button1"))
            Assert.Equal("kept", box.Text)
            Xdotool("xdotool search --sync --name '^Files of type:$'; sleep 1; xdotool type --delay 20 '" & log & "'; xdotool key Return")
            CType(f.Controls("Button1"), Button).PerformClick()
            Assert.Equal(log, box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitEndsProgramWithCodeZero()
        ' A message box is shown and closed first: Mono finalizes its form at exit.
        Using p = Process.Start(New ProcessStartInfo("mono", "L2logtoLepss.exe") With {.WorkingDirectory = dir, .UseShellExecute = False})
            Xdotool("btn() { for w in $(xdotool search --name .); do case $(xdotool getwindowname $w) in $1) " &
                    "xdotool mousemove --window $w 20 10 click 1; return;; esac; done; false; }; " &
                    "until btn 変換; do sleep 0.5; done; sleep 1; xdotool key Return; sleep 1; btn 終了")
            Assert.True(p.WaitForExit(30000))
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub
End Class
