' Trains and scores Morse reception: the serial port reports mark and gap durations as
' CR-terminated numbers, which SerialPort1_DataReceived parses and posts to SigTreat on the UI
' thread. SigTreat packs marks into ReceiveSig, a leading 1 plus one bit per mark (1 when longer
' than SignalAverage), and retunes the thresholds every 15 marks. On a long gap it hands the
' character to ExtendedRead1. ExtendedRead1 and ExtendedRead2 split runs that match no table entry
' at long gaps and look each piece up through ExtendedOneWord, which appends to RichTextBox2.
' Timer1_Tick closes a character after silence longer than stann5, and Button4 scores RichTextBox2
' against the normalized question in RichTextBox1.
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '受信した文字列を逆変換 交信ビット列 > 各文字
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'キーF1を押すと"モールス発信開始"
        If e.KeyCode = Keys.F1 Then
            Button1.PerformClick() '発信開始
        End If
        'キーF2を押すと"モールス発信解除"
        If e.KeyCode = Keys.F2 Then
            Button2.PerformClick() '発信解除
        End If
        'キーF3を押すと"終了"
        If e.KeyCode = Keys.F3 Then
            Button3.PerformClick() '終了
        End If
    End Sub
    ''' <summary>
    ''' Closes a port opened by an earlier selection before renaming it, since a SerialPort's name
    ''' cannot change while it is open; hComSet records that a port has been chosen, which Button1
    ''' checks.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If hComSet Then
            SerialPort1.Close()
            hComSet = Not hComSet
        End If
        SerialPort1.PortName = ComboBox1.Items.Item(ComboBox1.SelectedIndex)
        hComSet = True
        OpenSerialPort()
    End Sub
    ''' <summary>
    ''' Looks up one packed value and appends its character. Returns 0 on success and 1 when the
    ''' value is outside 2..2991 or the table entry is "*". The Japanese entry follows Hira_Kana,
    ''' and codes 82 and 109 also switch tables for later lookups.
    ''' </summary>
    Private Function ExtendedOneWord(NewSignal As Integer) As Integer
        If NewSignal > 1 AndAlso NewSignal < 2992 Then
            ' Set for any in-range value, even one whose lookup then fails.
            OneWordOutFlag = True
            If EnglishMode Then
                If EnglishTable(NewSignal) = "*" Then
                    Return 1
                Else
                    AppendTextToRichTextBox(EnglishTable(NewSignal))
                    If NewSignal = 82 Then
                        EnglishMode = False
                    End If
                    Return 0
                End If
            Else
                If JapaneseTable(NewSignal) = "*" Then
                    Return 1
                Else
                    If Hira_Kana = 0 Then
                        AppendTextToRichTextBox(JapaneseTable(NewSignal))
                    Else
                        AppendTextToRichTextBox(KatakanaTable(NewSignal))
                    End If
                    If NewSignal = 109 Then
                        EnglishMode = True
                    End If
                    Return 0
                End If
            End If
        End If
        Return 1
    End Function
    '最初にスペースで一文字分の信号に分ける(1)ExtendedRead1　
    'その後その一文字分を当てはまる文字と入れてゆき
    '次にスペースを評価してその中身が文字だったら分割しながら
    '打ち込んでゆく(2)を除く
    Private Sub ExtendedRead2()
        Dim ext1, i, j, k, startbit, maxT2, ss, ReceiveSig2 As Integer
        Dim maxT1, maxA As Double
        Dim SN As Integer 'スペースの始まり
        ' ss is the first gap still in play; it starts at 1 because mark 0 has no gap inside the
        ' segment.
        ss = 1
        ReceiveSig2 = ReceiveSigH
        Do While SpaceC <> 0
            '次の文字に当てはまるか調べる
            ext1 = ExtendedOneWord(ReceiveSig2)
            If ext1 = 0 Then
                SigStart = False
                Exit Do
            End If
            SN = SpaceC
            Do
                SN = SN - 1
                maxT1 = 0
                If SN < 2 Then
                    Exit Sub
                End If
                For i = ss To SN
                    maxT1 = maxT1 + Space2(i)
                Next i
                maxA = SN - ss + 1
                ' Gaps 10, 10, 40 give a mean of 20 and a threshold of 28, so only the third
                ' qualifies; because of >= a later gap of equal length wins a tie.
                maxT2 = maxT1 * 1.4 / maxA
                startbit = SN
                For i = ss To SN
                    If Space2(i) >= maxT2 Then
                        startbit = i
                        maxT2 = Space2(i)
                    End If
                Next
                'ext1は同じ信号の数を計っているから（SpaceC - startbit）ビットをマスクすればいい
                ext1 = SpaceC - startbit 'これだけのビットをマスクする
                ' j ends as 2 to the power ext1, so the integer division drops the ext1 marks
                ' after the chosen gap and keeps the leading 1 and the earlier marks.
                j = 2 'ビットをマスクする為の値
                For i = 1 To (ext1 - 1)
                    j = j * 2
                Next i
                If ReceiveSig2 = 0 Then
                    Exit Sub
                End If
                '次へ進むために一歩戻る（２）を消す）
                k = (ReceiveSig2 \ j) 'ReceiveSig <- 00011110(30) k <- 00000110(6)
                SN = startbit 'ReceiveSig <- 000011(3) k <- 110(6) value <- 110
                ext1 = ExtendedOneWord(k)
            Loop While ext1 <> 0
            ' Same stripping as in ExtendedRead1: the decoded prefix is subtracted after shifting
            ' it past the remaining marks, then a new leading 1 is added above them.
            ss = startbit + 1
            For i = 0 To (SpaceC - startbit - 1)
                k = k * 2
            Next i
            'ReceiveSig <- 00010(2) k <- 1100(12)
            ReceiveSig2 = ReceiveSig2 - k
            ext1 = 2
            For i = 1 To (SpaceC - startbit - 1)
                ext1 = ext1 * 2
            Next i
            ReceiveSig2 = ReceiveSig2 + ext1
            If SpaceC = startbit Then
                Exit Do
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Removes the last decoded character, stepping over one trailing space (" " or "　") so the
    ''' space stays.
    ''' Invoke blocks until the UI thread has done it.
    ''' </summary>
    Private Sub ProcessTeisei()
        If RichTextBox2.InvokeRequired Then
            RichTextBox2.Invoke(Sub()
                                    ProcessTeisei()
                                End Sub)
            Return
        ElseIf RichTextBox2.TextLength > 0 Then
            Dim pos As Integer = RichTextBox2.TextLength - 1
            If RichTextBox2.Text(pos) = " " OrElse RichTextBox2.Text(pos) = "　" Then
                pos = pos - 1
            End If
            If pos >= 0 Then
                RichTextBox2.Select(pos, 1)
                RichTextBox2.SelectedText = ""
            End If
        End If
        ' Counted even when nothing was removed, and only once per call, since the marshalled
        ' branch returns before reaching here.
        teisei = teisei + 1
    End Sub
    '最初にスペースで一文字分の信号に分ける(1)　それを入れる為に次の関数を用意する(2)
    'ExtendedRead1はSpaceLenにスペースの長さが入っている（後の計測に使う）
    '信号の数とスペースの数を求めてビットに変換これはExtendedRead2の数値を入力する為
    Private Sub ExtendedRead1()
        Dim i, j, m, n, k As Integer
        Dim ReceiveSig3 As Integer
        ReceiveSig3 = ReceiveSig
        If ReceiveSig3 <= 1 Then
            Exit Sub
        End If
        If Not (EnglishMode) Then
            ' In Japanese mode the value 34 is not looked up; it deletes the previous decoded
            ' character instead.
            If ReceiveSig3 = 34 Then
                ProcessTeisei()
                Exit Sub
            End If
        End If
        If SpaceCount = 1 Then '一文字分の大きさ
            If ExtendedOneWord(ReceiveSig3) = 0 Then
                SigStart = False
            End If
            Exit Sub
        Else
            ReceiveSigH = 1
            For i = 0 To (SpaceCount - 1)
                ReceiveSigH = ReceiveSigH * 2
                ' Rebuilds the layout of ReceiveSig, with the first mark in the highest bit below
                ' the leading 1.
                If SigLen(i) > SignalAverage Then
                    ReceiveSigH = ReceiveSigH + 1
                End If
            Next
            ReceiveSig3 = ReceiveSigH
            ' SpaceLen(i) is the gap before mark i; SpaceLen(0), the gap before the first mark, is
            ' left out.
            For i = 1 To (SpaceCount - 1)
                Space2(i) = SpaceLen(i)
            Next
            'Space2という配列にスペースの長さを入れて置く
            m = 0
            For i = 1 To (SpaceCount - 1)
                If (SpaceLen(i) >= SpaceAve) Then
                    ' j counts the marks after gap i, so dividing by 2^j keeps the prefix: marks
                    ' 1,0,1,1 pack to 27 (11011), and a long gap at i = 2 gives n = 4 and
                    ' ReceiveSigH = 6 (110).
                    j = SpaceCount - i
                    n = 2
                    For k = 1 To (j - 1)
                        n = n * 2
                    Next k
                    ReceiveSigH = ReceiveSig3 \ n
                    ' The segment's mark count, measured from the previous cut m.
                    SpaceC = i - m
                    m = i
                    ExtendedRead2()
                    k = 0
                    For j = i To (SpaceCount - 1)
                        Space2(k) = Space2(j)
                        k = k + 1
                    Next j
                    ' Continuing the example: 27 - 6 * 4 = 3, plus 4 gives 7 (111), a leading 1
                    ' followed by the two remaining marks.
                    k = ReceiveSigH
                    For j = 0 To (SpaceCount - i - 1)
                        k = k * 2
                    Next
                    ReceiveSig3 = ReceiveSig3 - k
                    n = 2
                    For j = 1 To (SpaceCount - i - 1)
                        n = n * 2
                    Next

                    ReceiveSig3 = ReceiveSig3 + n
                End If
            Next
            ' After the loop i equals SpaceCount, so the last segment holds SpaceCount - m marks.
            ReceiveSigH = ReceiveSig3
            ' When called because 30 marks filled the buffers, the last segment is not decoded
            ' here; its gaps are moved to the front of SpaceLen instead.
            If Not (Space30) Then
                SpaceC = i - m
                ExtendedRead2()
            Else
                SpaceCount = i - m
                For i = 1 To (SpaceCount - 1)
                    SpaceLen(i) = SpaceLen(30 - SpaceCount + i)
                Next i
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the speed measured in SigTreat into NumericUpDown1 on the UI thread, ignoring values
    ''' outside 20..199. Setting it runs NumericUpDown1_ValueChanged, which resets all thresholds
    ''' and their saved copies.
    ''' </summary>
    Private Sub SetNumericUpDownValue()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf SetNumericUpDownValue))
            Return
        End If
        If InfValue >= 20 And InfValue < 200 Then
            NumericUpDown1.Value = InfValue
        End If
    End Sub
    ''' <summary>
    ''' At a setting of 100, SignalAverage and SpaceAve become 60000 / 500 = 120 and stann5 becomes
    ''' 5.5 * 120 / 2 = 330. The Previous copies are what Button1 restores, so SigTreat's retuning
    ''' lasts one run unless Button2 feeds it back.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown1.ValueChanged
        Dim i As Integer
        i = NumericUpDown1.Value
        SignalAverage = 60000 / (i * 5)
        PreviousSigAve = SignalAverage
        SpaceAve = SignalAverage
        PreviousSpaceAve = SpaceAve
        stann5 = 5.5 * SpaceAve / 2 '（スペースは一文字か？３文字か？７文字か？をこの値を切れ目として判定する）テレコ
        Previousstann5 = stann5
    End Sub
    ''' <summary>
    ''' Only characters Char.IsLower reports as lowercase change, so digits, marks and kana pass
    ''' through untouched.
    ''' </summary>
    Private Function ConvertToUpperCaseMixed(ByVal input As String) As String
        Dim sb As New StringBuilder()
        For Each c As Char In input
            If Char.IsLower(c) Then
                sb.Append(Char.ToUpper(c))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Symbols such as + or $ are neither letters nor punctuation, so they are dropped.
    ''' </summary>
    Private Function RemoveInvisibleCharacters(ByVal input As String) As String
        Dim sb As New StringBuilder()
        For Each c As Char In input
            ' 文字・数字・句読点・空白・制御文字以外を除去する
            If Char.IsLetterOrDigit(c) OrElse
                Char.IsPunctuation(c) OrElse
                Char.IsWhiteSpace(c) OrElse
                Char.IsControl(c) Then
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Characters with no entry in the small-kana table come back as the null char and are kept as
    ''' they are.
    ''' </summary>
    Private Function ConvertHiraganaToUpperCase(ByVal input As String) As String
        Dim sb As New StringBuilder()
        For Each c As Char In input
            If "ぁ" <= c AndAlso c <= "ゖ" Then ' ひらがなの範囲内であれば
                Dim hiraganaUpper As Char = ConvertToHiraganaUpper(c)
                If hiraganaUpper <> vbNullChar Then
                    c = hiraganaUpper
                End If
            End If
            sb.Append(c)
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Returns Nothing, the null char for Char, when c is not a small kana; callers treat that as
    ''' no change.
    ''' </summary>
    Private Function ConvertToHiraganaUpper(ByVal c As Char) As Char
        ' ひらがな 小/通 への対応表
        Dim hiraganaSmall As String = "ぁぃぅぇぉっゕゖゃゅょゎ"
        Dim hiraganaBase As String = "あいうえおつかけやゆよわ"
        Dim index As Integer = hiraganaSmall.IndexOf(c)
        If index >= 0 Then
            Return hiraganaBase(index)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' ヵ and ヶ sit after ン in Unicode, outside the tested range, so they are handled on their own.
    ''' </summary>
    Private Function ConvertKatakanaToUpperCase(ByVal input As String) As String
        Dim sb As New StringBuilder()
        For Each c As Char In input
            If "ァ" <= c AndAlso c <= "ン" Then ' カタカナの範囲内であれば
                Dim katakanaUpper As Char = ConvertToKatakanaUpper(c)
                If katakanaUpper <> vbNullChar Then
                    c = katakanaUpper
                End If
            ElseIf c = "ヵ" Then
                c = "カ"
            ElseIf c = "ヶ" Then
                c = "ケ"
            End If
            sb.Append(c)
        Next
        Return sb.ToString()
    End Function
    Private Function ConvertToKatakanaUpper(ByVal c As Char) As Char
        ' カタカナ 小/通 への対応表
        Dim katakanaSmall As String = "ァィゥェォッャュョヮ"
        Dim katakanaBase As String = "アイウエオツヤユヨワ"

        Dim index As Integer = katakanaSmall.IndexOf(c)
        If index >= 0 Then
            Return katakanaBase(index)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes each voiced or semi-voiced kana as its base kana plus a separate ゛ or ゜, turning one
    ''' character into two. It reads and writes RichTextBox1 itself, so it must run after the
    ''' converted text is stored there.
    ''' </summary>
    Private Sub ConvertDakutenAndHandakuten()
        Dim inputStr As String = RichTextBox1.Text
        Dim sb As New StringBuilder()
        For i As Integer = 0 To inputStr.Length - 1
            Dim c As Char = inputStr(i)
            Select Case c
                Case "が"
                    sb.Append("か゛")
                Case "ぎ"
                    sb.Append("き゛")
                Case "ぐ"
                    sb.Append("く゛")
                Case "げ"
                    sb.Append("け゛")
                Case "ご"
                    sb.Append("こ゛")
                Case "ざ"
                    sb.Append("さ゛")
                Case "じ"
                    sb.Append("し゛")
                Case "ず"
                    sb.Append("す゛")
                Case "ぜ"
                    sb.Append("せ゛")
                Case "ぞ"
                    sb.Append("そ゛")
                Case "だ"
                    sb.Append("た゛")
                Case "ぢ"
                    sb.Append("ち゛")
                Case "づ"
                    sb.Append("つ゛")
                Case "で"
                    sb.Append("て゛")
                Case "ど"
                    sb.Append("と゛")
                Case "ば"
                    sb.Append("は゛")
                Case "び"
                    sb.Append("ひ゛")
                Case "ぶ"
                    sb.Append("ふ゛")
                Case "べ"
                    sb.Append("へ゛")
                Case "ぼ"
                    sb.Append("ほ゛")
                Case "ガ"
                    sb.Append("カ゛")
                Case "ギ"
                    sb.Append("キ゛")
                Case "グ"
                    sb.Append("ク゛")
                Case "ゲ"
                    sb.Append("ケ゛")
                Case "ゴ"
                    sb.Append("コ゛")
                Case "ザ"
                    sb.Append("サ゛")
                Case "ジ"
                    sb.Append("シ゛")
                Case "ズ"
                    sb.Append("ス゛")
                Case "ゼ"
                    sb.Append("セ゛")
                Case "ゾ"
                    sb.Append("ソ゛")
                Case "ダ"
                    sb.Append("タ゛")
                Case "ヂ"
                    sb.Append("チ゛")
                Case "ヅ"
                    sb.Append("ツ゛")
                Case "デ"
                    sb.Append("テ゛")
                Case "ド"
                    sb.Append("ト゛")
                Case "バ"
                    sb.Append("ハ゛")
                Case "ビ"
                    sb.Append("ヒ゛")
                Case "ブ"
                    sb.Append("フ゛")
                Case "ベ"
                    sb.Append("ヘ゛")
                Case "ボ"
                    sb.Append("ホ゛")
                Case "ぱ"
                    sb.Append("は゜")
                Case "ぴ"
                    sb.Append("ひ゜")
                Case "ぷ"
                    sb.Append("ふ゜")
                Case "ぺ"
                    sb.Append("へ゜")
                Case "ぽ"
                    sb.Append("ほ゜")
                Case "パ"
                    sb.Append("ハ゜")
                Case "ピ"
                    sb.Append("ヒ゜")
                Case "プ"
                    sb.Append("フ゜")
                Case "ペ"
                    sb.Append("ヘ゜")
                Case "ポ"
                    sb.Append("ホ゜")
                Case Else
                    sb.Append(c)
            End Select
        Next
        RichTextBox1.Text = sb.ToString()
    End Sub
    ''' <summary>
    ''' Reloads the raw question from mondai and normalizes it while hanteiFlag keeps
    ''' RichTextBox1_TextChanged from overwriting mondai. It then resets the decoding state to the
    ''' thresholds saved from NumericUpDown1 and starts Timer1; startflag lets serial data through
    ''' from now on.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TimingIndex = 0
        If hComSet = False Then
            MessageBox.Show("COMポートがまだ選択されていません。")
            Return '処理を中止する
        End If
        If TextBox2.Text = "" Then
            MessageBox.Show("お名前/コールサイン未設定です。")
            Return '処理を中止する
        End If
        hanteiFlag = True
        RichTextBox1.Text = mondai

        Dim input As String = RichTextBox1.Text

        ' 先頭と末尾の空白を削除
        input = input.Trim()
        RichTextBox1.Text = input
        Dim cleanedInput As String = RemoveInvisibleCharacters(input)
        If EnglishMode Then
            RichTextBox1.Text = ConvertToUpperCaseMixed(cleanedInput)
        Else
            If Hira_Kana = 0 Then
                RichTextBox1.Text = ConvertHiraganaToUpperCase(cleanedInput)
            Else
                RichTextBox1.Text = ConvertKatakanaToUpperCase(cleanedInput)
            End If
            ConvertDakutenAndHandakuten()
        End If
        hanteiFlag = False
        SigCount = 0
        SigAveCount = 0
        SignalAverage = PreviousSigAve
        SpaceAve = PreviousSpaceAve
        stann5 = Previousstann5
        BlankN = 0
        RichTextBox2.Text = ""
        TextBox1.Text = 0
        startflag = True
        BlankFlag = True
        Timer1.Enabled = True '信号間隔計測開始
        Ncount = 0

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Timer1.Enabled = False '信号間隔計測終了
        ' With startflag False, incoming serial data is still read but discarded.
        startflag = False
        ' 次の発信は測定した速度から始める
        SetNumericUpDownValue()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Score is the share of matching positions over the longer text: ABCD against ABXD gives 3 *
    ''' 100 \ 4 = 75. A missing or extra character shifts every later position.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' 空白を除いて同じ位置の文字を比べる
        Dim q As String = String.Concat(RichTextBox1.Text.Where(Function(c) Not Char.IsWhiteSpace(c)))
        Dim a As String = String.Concat(RichTextBox2.Text.Where(Function(c) Not Char.IsWhiteSpace(c)))
        Dim score As Integer = 0
        For i As Integer = 0 To Math.Min(q.Length, a.Length) - 1
            If q(i) = a(i) Then
                score = score + 1
            End If
        Next
        If score > 0 Then
            score = score * 100 \ Math.Max(q.Length, a.Length)
        End If
        Dim kekka As String = "得点　" & score & "点　速度　" & TextBox1.Text & "字/分"
        If score >= gokakuten Then
            ' Label1 keeps its own text, with the name from TextBox2 put in front.
            Using f As New Form2()
                f.Label1.Text = TextBox2.Text & f.Label1.Text
                f.Label3.Text = kekka
                f.ShowDialog(Me)
            End Using
        Else
            MessageBox.Show(kekka & vbCrLf & "合格点に達しませんでした。", "判定")
        End If
    End Sub
    ''' <summary>
    ''' Only user edits are saved as the question; Button1's rewrites happen while hanteiFlag is
    ''' True.
    ''' </summary>
    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged
        If Not hanteiFlag Then
            mondai = RichTextBox1.Text
        End If
    End Sub
    ''' <summary>
    ''' Values above 5000 are gaps of value - 5000, others are marks, and both are doubled. A mark
    ''' shifts ReceiveSig left and adds 1 when long, so short then long gives 1, 2, 5. A gap longer
    ''' than SpaceAve after at least one mark ends the character, and one longer than stann5 also
    ''' appends a word space.
    ''' </summary>
    Public Sub SigTreat(ByVal data_n As Integer)
        Dim sigmax, sigmin, sigmax_tmp, sigmin_tmp As Integer
        Dim heikin, sigAveNew, spacemin, spacemax, spaceAveNew As Integer
        Dim ndtsuki As Integer
        If data_n > 5000 Then 'スペース
            data_n = data_n - 5000
            data_n = data_n * 2
            SpaceLen(SigCount) = data_n
            SpaceAveLen(SigAveCount) = data_n
            spaceari(TimingIndex) = data_n
            '平均スペースより大きい場合 対してReceiveSigはトレースした場合、1はスタートビット専用で絶対にスペースになる理屈（別で対応済）
            '信号の処理（サウンドカードから取り込んだのではないのでDataReceivedされてから実行すべき？））
            If Not (SigStart) Then
                SigStart = True
                ReceiveSig = 1
                BlankFlag = False
                BlankN = 0
                OneSpaceOutFlag = False
            Else
                If (data_n > SpaceAve And ReceiveSig > 1) Then
                    '信号の処理(スペースが一文字分なのかまたは、それ以上の長さなのかを一文字分だけ求めるルーチン)
                    '同じ信号がどこまで続いているか判定
                    ExtendedRead1()
                    'ExtendedRead2()で絞り込んどいた文字列をスペースの種類によって分ける）
                    '信号をチェックした後にスペースの長さをチェックしている
                    If data_n > stann5 Then
                        If (EnglishMode) Then
                            AppendTextToRichTextBox(" ")
                        Else
                            AppendTextToRichTextBox("　")
                        End If
                    End If
                    ReceiveSig = 1
                    SigCount = 0
                    SpaceCount = 0
                    ' この間隔の終わりは次の文字の最初の信号の始まり
                    SigStart = True
                    OneWordOutFlag = True
                    OneSpaceOutFlag = False
                    Space30 = False
                    BlankN = 0
                    BlankFlag = False
                End If
            End If
        Else '信号
            data_n = data_n * 2
            '信号/スペースの大きい=1/小さい=0をまとめて入れる(1)
            'ReceiveSigという数値にスペースと信号の違いを入れておく
            ReceiveSig = ReceiveSig * 2
            If data_n > SignalAverage Then 'ReceiveSig.1信号は１になる
                ReceiveSig = ReceiveSig + 1
            End If
            BlankN = 0
            BlankFlag = True
            SigLen(SigCount) = data_n
            sigari(TimingIndex) = data_n
            TimingIndex = TimingIndex + 1
            SigCount = SigCount + 1
            SpaceCount = SpaceCount + 1
            OneWordOutFlag = False
            ' After 30 marks without a break the run is decoded with Space30 set and the buffers
            ' restart.
            If SigCount > 29 Then
                Space30 = True
                ExtendedRead1()
                Space30 = False
                SigStart = False
                SigCount = 0
                SpaceCount = 0
            End If
            '信号の平均
            SigAveLen(SigAveCount) = data_n
            SigAveCount = SigAveCount + 1
            If SigAveCount >= 15 Then
                SigAveCount = 0
                heikin = 0
                ' Sorted SigAveLen is split where values first exceed the mean of entries 1..14,
                ' leaving out entry 0, the smallest. sigmin comes from the middle of the short
                ' group and sigmax from the middle of the long one.
                Array.Sort(SigAveLen)
                For ndtsuki = 1 To 14
                    heikin = heikin + SigAveLen(ndtsuki)
                Next ndtsuki
                heikin = heikin / 14
                For ndtsuki = 1 To 14
                    If SigAveLen(ndtsuki) > heikin Then
                        sigmin_tmp = ndtsuki - 1
                        sigmax_tmp = ndtsuki
                        Exit For
                    End If
                Next ndtsuki
                ' The split needs more than two short entries and a first long entry below 13; if
                ' no entry exceeds the mean, sigmin_tmp stays 0 and nothing changes.
                If sigmin_tmp > 2 And sigmax_tmp < 13 Then
                    sigmin = SigAveLen((sigmin_tmp / 2))
                    sigmax = SigAveLen(sigmax_tmp + (14 - sigmax_tmp) / 2)
                    heikin = sigmin * 2 '値は２倍まで
                    ' The new mark threshold is the midpoint of sigmin and sigmax, capped at twice
                    ' sigmin.
                    sigAveNew = Int(0.5 + (sigmax + sigmin) / 2)
                    If sigAveNew > heikin Then
                        sigAveNew = heikin
                    End If
                    Dim tanni As Double
                    ' The empty Then rejects the round; it goes on only when sigmax lies between 2
                    ' and 6 times sigmin, inclusive.
                    If heikin > sigmax Or (sigmin * 6) < sigmax Then
                    Else
                        'スペースの平均
                        heikin = 0
                        Array.Sort(SpaceAveLen)
                        For ndtsuki = 1 To 14
                            heikin = heikin + SpaceAveLen(ndtsuki)
                        Next ndtsuki
                        heikin = heikin / 14
                        For ndtsuki = 1 To 14
                            If SpaceAveLen(ndtsuki) > heikin Then
                                sigmin_tmp = ndtsuki - 1
                                sigmax_tmp = ndtsuki
                                Exit For
                            End If
                        Next ndtsuki
                        If sigmin_tmp > 2 And sigmax_tmp < 13 Then
                            spacemin = SpaceAveLen(sigmin_tmp / 2)
                            spacemax = SpaceAveLen(sigmax_tmp + (14 - sigmax_tmp) / 2)
                            heikin = spacemin * 2 '値は２倍まで
                            spaceAveNew = Int(0.5 + (spacemin + spacemax) / 2)
                            If spaceAveNew > heikin Then
                                spaceAveNew = heikin
                            End If
                            If heikin > spacemax Or (spacemin * 6) < spacemax Then
                            Else
                                '信号とスペースの長さからtanniに一単位時間代入
                                tanni = (spacemin * 10.0 + spacemax * 6.0 + sigmin * 10.0 + sigmax * 4.0) * 2.0
                                InfValue = 0.5 + 600000 / tanni
                                ' Only speeds strictly between 20 and 200 replace the thresholds
                                ' and are shown in TextBox1.
                                If InfValue < 200 And InfValue > 20 Then
                                    SignalAverage = sigAveNew
                                    SpaceAve = spaceAveNew
                                    stann5 = spacemin * 5.5
                                    BeginInvoke(Sub()
                                                    TextBox1.Text = InfValue
                                                End Sub)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' DataReceived runs on a worker thread. The bytes are read before the startflag check so data
    ''' arriving while stopped is discarded, not left in the buffer.
    ''' </summary>
    Public Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        Dim i, r As Integer
        Dim ss As String
        ' 前の読み込みで CR まで届かなかった値の頭
        Static rest As String = ""
        Dim dt(SerialPort1.BytesToRead - 1) As Byte
        'ReceiveされたシリアルデータをSerialPort1.Readすると
        'シリアルデータの数になる
        SerialPort1.Read(dt, 0, dt.GetLength(0))
        'シリアルデータ受付前に処理を中止
        If startflag = False Then
            Exit Sub
        End If
        ' Decoded as Shift-JIS and appended to the unparsed tail of the previous read.
        ss = rest & System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(dt)
        Do
            ' Each CR-terminated value is parsed in turn; a value whose CR has not arrived yet is
            ' kept for the next read.
            i = ss.IndexOf(ControlChars.Cr)
            If i > 0 Then
                r = Val(ss.Substring(0, i))
                If r > 0 Then
                    ' SigTreat is posted to the UI thread, where Timer1_Tick runs, so the two never
                    ' change the decoding state at the same time.
                    BeginInvoke(New Action(Of Integer)(AddressOf SigTreat), r)
                    ss = ss.Substring(i + 1)
                End If
            End If
        Loop While r > 0 And i > 0
        ' A tail is kept only when no CR remains; if the loop stops on a CR at index 0 or on a
        ' value Val reads as 0 or less, the remaining text is dropped.
        rest = If(i < 0, ss, "")

    End Sub
    ''' <summary>
    ''' Counts silence no gap report has ended yet: BlankN grows by 10 per tick while BlankFlag is
    ''' set after a mark. Past stann5, the pending character is decoded and one space appended.
    ''' OneSpaceOutFlag limits that to once until the next gap report clears it.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If BlankFlag Then
            BlankN = BlankN + 10
            If BlankN > 256000 Then 'オーバーフローしないようにここで切ってしまう
                BlankN = 120000 'ブランクスタート
            End If
            If BlankN > stann5 Then
                If Not OneSpaceOutFlag Then 'スペースをまだ入れていなければ
                    If ReceiveSig > 1 Then
                        ExtendedRead1()
                        ReceiveSig = 1
                        SigCount = 0
                        SpaceCount = 0
                        SigStart = False
                        OneWordOutFlag = True
                        OneSpaceOutFlag = False
                        Space30 = False
                        ' Each silence that closes a character is logged in BlankNvalue.
                        BlankNvalue(Ncount) = BlankN
                        Ncount = Ncount + 1
                    End If
                    If EnglishMode Then
                        AppendTextToRichTextBox(" ")
                    Else
                        AppendTextToRichTextBox("　")
                    End If
                    BlankN = 0
                    SigCount = 0
                    SpaceCount = 0
                    SigStart = False
                    OneSpaceOutFlag = True
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Picks the table ExtendedOneWord uses and the normalization Button1 applies; English mode
    ''' leaves Hira_Kana unchanged.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        EnglishMode = True
    End Sub

    ''' <summary>
    ''' Hira_Kana 0 selects the hiragana table and conversions, 1 the katakana ones.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        EnglishMode = False
        Hira_Kana = 0 'ひらがな
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        EnglishMode = False
        Hira_Kana = 1 'カタカナ
    End Sub
End Class
