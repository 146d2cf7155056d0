' Converts a comma-separated text log of item names and counts into per-character count entries of
' an INI file kept beside the executable. On load, seven character names are read from
' SaveData.ini into ComboBox1, and the chosen index picks which of seven sections of
' OwnMaterial.ini receives the counts. Button1 puts the log path into TextBox1, and Button2 does
' the conversion: it backs up OwnMaterial.ini, zeroes keys "0" to "58" of the chosen section, then
' writes each recognized item's count to its fixed key. The section name in s_nam is shared state
' set by the load and selection handlers, and loading sets it by selecting index 0 before Button2
' can run.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Public Class Form1

    ''' <summary>
    ''' Index of the selected ComboBox1 entry, 0 to 6; only the selection handler writes it, and the
    ''' conversion reads s_nam rather than this value.
    ''' </summary>
    Private s_num As Integer
    Private m_num_i As Integer
    ''' <summary>
    ''' Section of OwnMaterial.ini that Button2 zeroes and fills, one of "キャラ別所持数1" to "キャラ別所持数7";
    ''' an index outside 0 to 6 leaves the previous name in place.
    ''' </summary>
    Private s_nam As String
    ''' <summary>
    ''' Full path of SaveData.ini in the startup directory, set and used only in Form1_Load for the
    ''' character names.
    ''' </summary>
    Private iniFileName As String
    ''' <summary>
    ''' Full path of OwnMaterial.ini, rebuilt on every conversion.
    ''' </summary>
    Private iniFileName2 As String
    Private l2log As String
    ''' <summary>
    ''' One parsed log line: the item name as written and its count converted to Single.
    ''' </summary>
    Private Structure mat_data
        Public m_nam As String
        Public m_num As Single
    End Structure
    ''' <summary>
    ''' Grows by one slot per accepted line in Button2; a skipped line does not advance the index,
    ''' so its slot is reused by the next line.
    ''' </summary>
    Private sd() As mat_data

    ''' <summary>
    ''' With CharSet.Auto the strings go as Unicode on current Windows; the value, or lpDefault when
    ''' the file, section or key is missing, is copied into the buffer and cut to fit nSize.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Public Shared Function GetPrivateProfileString( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String _
        ) As Integer
    End Function

    ''' <summary>
    ''' Has no CharSet, so strings are marshaled as ANSI, unlike the reader; callers pass numbers
    ''' for lpString and Visual Basic turns them into text implicitly, so 0 becomes "0".
    ''' </summary>
    <DllImport("KERNEL32.DLL")> _
    Public Shared Function WritePrivateProfileString( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String _
        ) As Integer
    End Function

    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Public Shared Function GetPrivateProfileInt( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal nDefault As Integer, _
        ByVal lpFileName As String _
        ) As Integer
    End Function

    ''' <summary>
    ''' Fills ComboBox1 with seven character names and selects the first.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'キャラクタ名読み込み
        iniFileName = "SaveData.ini"
        Dim strPath As String = Application.StartupPath
        ' Adds a separator only when the path lacks one, so the file name is never joined with a
        ' doubled backslash.
        If Not strPath.EndsWith("\") Then
            strPath = strPath + "\"
        End If
        iniFileName = strPath + iniFileName
        Dim ret As Integer ' 戻り値
        Dim tmp As New System.Text.StringBuilder()
        ' This is the buffer size handed to the API; one slot holds the terminating null, so a
        ' longer name comes back cut to 255 characters.
        tmp.Capacity = 256
        ' Keys "1" to "7" of section "キャラクタ名" fill ComboBox1 in order, so list index n matches key
        ' n+1; a missing key adds "未設定" instead. The same buffer is reused, each call overwriting
        ' it before ToString copies it out.
        ret = GetPrivateProfileString("キャラクタ名", "1", "未設定", tmp, tmp.Capacity, iniFileName)
        ComboBox1.Items.Add(tmp.ToString())
        ret = GetPrivateProfileString("キャラクタ名", "2", "未設定", tmp, tmp.Capacity, iniFileName)
        ComboBox1.Items.Add(tmp.ToString())
        ret = GetPrivateProfileString("キャラクタ名", "3", "未設定", tmp, tmp.Capacity, iniFileName)
        ComboBox1.Items.Add(tmp.ToString())
        ret = GetPrivateProfileString("キャラクタ名", "4", "未設定", tmp, tmp.Capacity, iniFileName)
        ComboBox1.Items.Add(tmp.ToString())
        ret = GetPrivateProfileString("キャラクタ名", "5", "未設定", tmp, tmp.Capacity, iniFileName)
        ComboBox1.Items.Add(tmp.ToString())
        ret = GetPrivateProfileString("キャラクタ名", "6", "未設定", tmp, tmp.Capacity, iniFileName)
        ComboBox1.Items.Add(tmp.ToString())
        ret = GetPrivateProfileString("キャラクタ名", "7", "未設定", tmp, tmp.Capacity, iniFileName)
        ComboBox1.Items.Add(tmp.ToString())
        ' Setting the index raises SelectedIndexChanged, which already sets s_nam; the assignment
        ' after it sets the same section again directly.
        ComboBox1.SelectedIndex = 0
        s_nam = "キャラ別所持数1"
    End Sub

    ''' <summary>
    ''' End stops the whole process at once, without going through the form's normal closing path.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        End
    End Sub


    ''' <summary>
    ''' Only fills TextBox1 with the chosen path; nothing is read until Button2. Cancelling the
    ''' dialog leaves the current path unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim openFileDialog1 As New OpenFileDialog()

        With openFileDialog1
            .Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
            ' FilterIndex is 1-based, so the .txt filter is the one shown first.
            .FilterIndex = 1
            ' RestoreDirectory puts the working directory back after the dialog.
            .RestoreDirectory = True
        End With

        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = openFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Maps list index to section, e.g. index 2 gives "キャラ別所持数3". An index of -1, when nothing is
    ''' selected, matches no case and keeps the previous section.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        s_num = ComboBox1.SelectedIndex
        Select Case s_num     ' 値によって処理を分岐させます
            Case 0
                s_nam = "キャラ別所持数1"
            Case 1
                s_nam = "キャラ別所持数2"
            Case 2
                s_nam = "キャラ別所持数3"
            Case 3
                s_nam = "キャラ別所持数4"
            Case 4
                s_nam = "キャラ別所持数5"
            Case 5
                s_nam = "キャラ別所持数6"
            Case 6
                s_nam = "キャラ別所持数7"
        End Select

    End Sub

    ''' <summary>
    ''' Converts the log named in TextBox1 into the section named by s_nam.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only emptiness is checked; a path that is filled in but does not exist makes the
        ' StreamReader constructor throw, after the backup below has already been made.
        If TextBox1.Text = "" Then
            MessageBox.Show("L2logファイルを選択してください")
            Exit Sub
        Else
            iniFileName2 = "OwnMaterial.ini"
            Dim strPath As String = Application.StartupPath
            If Not strPath.EndsWith("\") Then
                strPath = strPath + "\"
            End If
            ' Built with the same rule as SaveData.ini in Form1_Load, so both files sit in the
            ' startup directory.
            iniFileName2 = strPath + iniFileName2
            ' The backup is taken beside the executable, of the same file that is written below,
            ' before anything is zeroed, so OwnMaterial.ini.org keeps the counts from before this
            ' conversion.
            FileCopy(Path.Combine(Application.StartupPath, "OwnMaterial.ini"), Path.Combine(Application.StartupPath, "OwnMaterial.ini.org"))

            ' l2log holds the path for this run; nothing else in the form reads it.
            l2log = TextBox1.Text
            ' Encoding.Default is the system ANSI code page, so the log must use that encoding for
            ' its names to match the Japanese case labels below.
            Dim sr As New StreamReader( _
            l2log, System.Text.Encoding.Default)

            Dim ret As Integer
            ' Keys "0" to "58" of the section are set to "0" first, so any item absent from the
            ' log ends at zero instead of keeping an older count. These 59 keys match the 59 names
            ' in the Select Case below.
            ret = WritePrivateProfileString(s_nam, "0", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "1", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "2", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "3", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "4", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "5", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "6", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "7", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "8", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "9", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "10", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "11", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "12", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "13", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "14", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "15", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "16", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "17", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "18", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "19", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "20", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "21", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "22", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "23", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "24", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "25", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "26", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "27", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "28", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "29", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "30", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "31", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "32", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "33", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "34", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "35", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "36", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "37", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "38", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "39", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "40", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "41", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "42", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "43", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "44", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "45", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "46", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "47", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "48", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "49", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "50", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "51", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "52", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "53", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "54", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "55", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "56", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "57", 0, iniFileName2)
            ret = WritePrivateProfileString(s_nam, "58", 0, iniFileName2)

            Dim i As Integer = 0
            ' Peek returns -1 only at end of stream, so every line is read, including a last line
            ' without a line break.
            While sr.Peek() <> -1
                ' ReDim Preserve keeps earlier entries while making index i valid; e.g. after two
                ' accepted lines i is 2 and sd gets three slots.
                ReDim Preserve sd(i)
                ' Each line is expected as "name,count". A line without a comma, such as a blank
                ' line, or whose count is not a number is skipped like an unknown name.
                Dim str() As String = Split(sr.ReadLine(), ",")
                ' Fields after the second are ignored, so "幹,5,x" still writes 5 for that item.
                If str.Length < 2 OrElse Not IsNumeric(str(1)) Then Continue While
                sd(i).m_nam = str(0)
                ' Implicit conversion of text already checked by IsNumeric; e.g. "120" becomes
                ' 120.0.
                sd(i).m_num = str(1)

                ' Names must match a case exactly, spaces included, and each maps to a fixed key
                ' from "0" to "58". Trace: "鉄鉱石,120" with the third character selected writes key
                ' "5" = "120" in "キャラ別所持数3". A name that appears twice keeps the later count,
                ' since each write replaces the key. An unmatched name writes nothing but still
                ' keeps its slot in sd.
                Select Case (sd(i).m_nam)
                    Case "幹"
                        ret = WritePrivateProfileString(s_nam, "0", sd(i).m_num, iniFileName2)
                    Case "糸"
                        ret = WritePrivateProfileString(s_nam, "1", sd(i).m_num, iniFileName2)
                    Case "動物の皮"
                        ret = WritePrivateProfileString(s_nam, "2", sd(i).m_num, iniFileName2)
                    Case "動物の骨の破片"
                        ret = WritePrivateProfileString(s_nam, "3", sd(i).m_num, iniFileName2)
                    Case "研磨剤"
                        ret = WritePrivateProfileString(s_nam, "4", sd(i).m_num, iniFileName2)
                    Case "鉄鉱石"
                        ret = WritePrivateProfileString(s_nam, "5", sd(i).m_num, iniFileName2)
                    Case "黒炭"
                        ret = WritePrivateProfileString(s_nam, "6", sd(i).m_num, iniFileName2)
                    Case "炭"
                        ret = WritePrivateProfileString(s_nam, "7", sd(i).m_num, iniFileName2)
                    Case "スウェード"
                        ret = WritePrivateProfileString(s_nam, "8", sd(i).m_num, iniFileName2)
                    Case "シルバー"
                        ret = WritePrivateProfileString(s_nam, "9", sd(i).m_num, iniFileName2)
                    Case "ミスリルの原石"
                        ret = WritePrivateProfileString(s_nam, "10", sd(i).m_num, iniFileName2)
                    Case "ピューリファイ ストーン"
                        ret = WritePrivateProfileString(s_nam, "11", sd(i).m_num, iniFileName2)
                    Case "オリハルコンの原石"
                        ret = WritePrivateProfileString(s_nam, "12", sd(i).m_num, iniFileName2)
                    Case "アダマンタイト"
                        ret = WritePrivateProfileString(s_nam, "13", sd(i).m_num, iniFileName2)
                    Case "ソンズ"
                        ret = WritePrivateProfileString(s_nam, "14", sd(i).m_num, iniFileName2)
                    Case "アソペ"
                        ret = WritePrivateProfileString(s_nam, "15", sd(i).m_num, iniFileName2)
                    Case "エンリア"
                        ret = WritePrivateProfileString(s_nam, "16", sd(i).m_num, iniFileName2)
                    Case "型の接着剤"
                        ret = WritePrivateProfileString(s_nam, "17", sd(i).m_num, iniFileName2)
                    Case "型の潤滑剤"
                        ret = WritePrivateProfileString(s_nam, "18", sd(i).m_num, iniFileName2)
                    Case "型の強化剤"
                        ret = WritePrivateProfileString(s_nam, "19", sd(i).m_num, iniFileName2)
                    Case "ハード ストラップ"
                        ret = WritePrivateProfileString(s_nam, "20", sd(i).m_num, iniFileName2)
                    Case "レザー"
                        ret = WritePrivateProfileString(s_nam, "21", sd(i).m_num, iniFileName2)
                    Case "コークス"
                        ret = WritePrivateProfileString(s_nam, "22", sd(i).m_num, iniFileName2)
                    Case "ラフボーン パウダー"
                        ret = WritePrivateProfileString(s_nam, "23", sd(i).m_num, iniFileName2)
                    Case "鋼鉄"
                        ret = WritePrivateProfileString(s_nam, "24", sd(i).m_num, iniFileName2)
                    Case "強化糸"
                        ret = WritePrivateProfileString(s_nam, "25", sd(i).m_num, iniFileName2)
                    Case "コンポジット ストラップ"
                        ret = WritePrivateProfileString(s_nam, "26", sd(i).m_num, iniFileName2)
                    Case "鋼鉄の鋳型"
                        ret = WritePrivateProfileString(s_nam, "27", sd(i).m_num, iniFileName2)
                    Case "純白の研磨剤"
                        ret = WritePrivateProfileString(s_nam, "28", sd(i).m_num, iniFileName2)
                    Case "銀製の鋳型"
                        ret = WritePrivateProfileString(s_nam, "29", sd(i).m_num, iniFileName2)
                    Case "金属繊維"
                        ret = WritePrivateProfileString(s_nam, "30", sd(i).m_num, iniFileName2)
                    Case "金属糸"
                        ret = WritePrivateProfileString(s_nam, "31", sd(i).m_num, iniFileName2)
                    Case "高級スウェード"
                        ret = WritePrivateProfileString(s_nam, "32", sd(i).m_num, iniFileName2)
                    Case "鍛冶屋の型"
                        ret = WritePrivateProfileString(s_nam, "33", sd(i).m_num, iniFileName2)
                    Case "金属強化材"
                        ret = WritePrivateProfileString(s_nam, "34", sd(i).m_num, iniFileName2)
                    Case "高級レザー"
                        ret = WritePrivateProfileString(s_nam, "35", sd(i).m_num, iniFileName2)
                    Case "合成コークス"
                        ret = WritePrivateProfileString(s_nam, "36", sd(i).m_num, iniFileName2)
                    Case "ミスリル合金"
                        ret = WritePrivateProfileString(s_nam, "37", sd(i).m_num, iniFileName2)
                    Case "補強板"
                        ret = WritePrivateProfileString(s_nam, "38", sd(i).m_num, iniFileName2)
                    Case "オリハルコン"
                        ret = WritePrivateProfileString(s_nam, "39", sd(i).m_num, iniFileName2)
                    Case "職人の型"
                        ret = WritePrivateProfileString(s_nam, "40", sd(i).m_num, iniFileName2)
                    Case "レオリンの鋳型"
                        ret = WritePrivateProfileString(s_nam, "41", sd(i).m_num, iniFileName2)
                    Case "マエストロの金床"
                        ret = WritePrivateProfileString(s_nam, "42", sd(i).m_num, iniFileName2)
                    Case "マエストロの鋳型"
                        ret = WritePrivateProfileString(s_nam, "43", sd(i).m_num, iniFileName2)
                    Case "マエストロの金敷"
                        ret = WritePrivateProfileString(s_nam, "44", sd(i).m_num, iniFileName2)
                    Case "刀工の型"
                        ret = WritePrivateProfileString(s_nam, "45", sd(i).m_num, iniFileName2)
                    Case "アークスミスの金床"
                        ret = WritePrivateProfileString(s_nam, "46", sd(i).m_num, iniFileName2)
                    Case "アークスミスの鋳型"
                        ret = WritePrivateProfileString(s_nam, "47", sd(i).m_num, iniFileName2)
                    Case "アークスミスの金敷"
                        ret = WritePrivateProfileString(s_nam, "48", sd(i).m_num, iniFileName2)
                    Case "クリスタル：Dグレード"
                        ret = WritePrivateProfileString(s_nam, "49", sd(i).m_num, iniFileName2)
                    Case "ジェムストーン：Dグレード"
                        ret = WritePrivateProfileString(s_nam, "50", sd(i).m_num, iniFileName2)
                    Case "クリスタル：Cグレード"
                        ret = WritePrivateProfileString(s_nam, "51", sd(i).m_num, iniFileName2)
                    Case "ジェムストーン：Cグレード"
                        ret = WritePrivateProfileString(s_nam, "52", sd(i).m_num, iniFileName2)
                    Case "クリスタル：Bグレード"
                        ret = WritePrivateProfileString(s_nam, "53", sd(i).m_num, iniFileName2)
                    Case "ジェムストーン：Bグレード"
                        ret = WritePrivateProfileString(s_nam, "54", sd(i).m_num, iniFileName2)
                    Case "クリスタル：Aグレード"
                        ret = WritePrivateProfileString(s_nam, "55", sd(i).m_num, iniFileName2)
                    Case "ジェムストーン：Aグレード"
                        ret = WritePrivateProfileString(s_nam, "56", sd(i).m_num, iniFileName2)
                    Case "クリスタル：Sグレード"
                        ret = WritePrivateProfileString(s_nam, "57", sd(i).m_num, iniFileName2)
                    Case "ジェムストーン：Sグレード"
                        ret = WritePrivateProfileString(s_nam, "58", sd(i).m_num, iniFileName2)

                End Select
                ' Only accepted lines reach here, so i counts lines with a name and a numeric
                ' count, matched or not.
                i = i + 1
            End While
            ' The reader is closed before the message, so the log file is released once the
            ' conversion is reported.
            sr.Close()
            MessageBox.Show("変換終了")
        End If
    End Sub


    Private Sub TextBox1_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.EnabledChanged

    End Sub
End Class
