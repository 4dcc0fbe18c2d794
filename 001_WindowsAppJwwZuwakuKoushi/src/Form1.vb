''' <summary>
''' Dialog that collects the drawing name and the scale or scales for the registered frame, then
''' writes the frame into the drawing's data file. The fields carry values read in Form1_Load over
''' to Button1_Click and ZumenwakuMain.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Number of leading characters cut from the drawing file name; the rules are in Form1_Load.
    ''' </summary>
    Dim GetiKetaNum As Integer
    ''' <summary>
    ''' Scale from the fourth settings line, or 1 when that line is blank. Every text-position limit
    ''' is divided by it.
    ''' </summary>
    Dim iScale As Double

    ''' <summary>
    ''' Set in Form1_Load to the text chosen as the drawing name. ComboBox1 preselects the same
    ''' text. It stays Nothing when no collected text passes the name tests, and then nothing is
    ''' preselected.
    ''' </summary>
    Dim CndName As String
    ''' <summary>
    ''' Copied from ComboBox1.Text in Button1_Click just before ZumenwakuMain runs. ZumenwakuMain
    ''' puts it after the first double quote of each renamed frame text, so it replaces the old text
    ''' entirely rather than being inserted into it.
    ''' </summary>
    Dim ZmnName As String
    ''' <summary>
    ''' Third settings line. ZumenwakuMain renames a frame text in two cases: when the text, with
    ''' quotes removed and both sides trimmed, equals this value; or when the whole "ch" line
    ''' contains it literally. An empty value turns renaming off.
    ''' </summary>
    Dim GetZmnName As String
    ''' <summary>
    ''' Group and layer written into the frame's "lg" and "ly" lines, so the frame lands on the
    ''' drawing's current group and layer.
    ''' </summary>
    Dim sCngLayerG As String
    ''' <summary>
    ''' Layer counterpart of sCngLayerG. Button1_Click copies it from sLayerY, and ZumenwakuMain
    ''' writes it as the frame's "ly" line.
    ''' </summary>
    Dim sCngLayerY As String
    ''' <summary>
    ''' Holds either the drawing's last "hs" line or the built-in sixteen-value fallback. LayerSep
    ''' splits it in Button1_Click to find the current group's scale.
    ''' </summary>
    Dim sLayerScale As String
    ''' <summary>
    ''' Last character of the drawing's first "lg" line, or Nothing when the file has none.
    ''' Button1_Click copies it into sCngLayerG and turns it into a group number 0 to 15.
    ''' </summary>
    Dim sLayerG As String
    ''' <summary>
    ''' Last character of the drawing's last "ly" line. Button1_Click copies it into sCngLayerY.
    ''' </summary>
    Dim sLayerY As String
    ''' <summary>
    ''' Scale text copied from the boxes in Button1_Click and written into the frame by
    ''' ZumenwakuMain.
    ''' </summary>
    Dim A1_2_Scl As String
    ''' <summary>
    ''' Scale text for the A3/A4 part of the frame, copied from TextBox3 for frame types 2/3 and
    ''' 4/5. Only the A3/A4 and two-size paths in ZumenwakuMain read it, so for the other types it
    ''' may stay Nothing.
    ''' </summary>
    Dim A3_4_Scl As String
    ''' <summary>
    ''' sTrkG through sTrkCn hold settings lines five to nine, in that order. ZumenwakuMain appends
    ''' the last three straight after the "lc", "lt" and "cn" tags with no space, so a value "2"
    ''' produces the line "lc2".
    ''' </summary>
    Dim sTrkG As String
    Dim sTrkY As String
    Dim sTrkLc As String
    Dim sTrkLt As String
    Dim sTrkCn As String
    ''' <summary>
    ''' Last three characters of the drawing's "hzs" line. They are used as a number in the ZmnSize
    ''' / iScale limits.
    ''' </summary>
    Dim ZmnSize As String
    ''' <summary>
    ''' Same scheme as StrngSep, for an "hs" line with sixteen values, one per layer group 0 to F.
    ''' It needs sixteen spaces after the tag.
    ''' </summary>
    Public Function LayerSep(ByVal sLayerScale As String) As String()
        Dim i As Integer
        ' Positions of the sixteen spaces that stand before the sixteen values. Value i lies
        ' between SpaceIndex(i) and SpaceIndex(i + 1), and the last value runs to the end of the
        ' line.
        Dim SpaceIndex(15) As Integer
        Dim LayerScale(15) As String
        i = 0
        ' Searching from index 2 skips the "hs" tag. In the fallback line the first space found is
        ' at index 2, right after the tag.
        SpaceIndex(0) = sLayerScale.IndexOf(" ", 2)
        For i = 1 To 15
            ' Each search begins one character past the previous space. Two spaces in a row
            ' therefore give an empty value between them, which Val in Button1_Click turns into 0.
            SpaceIndex(i) = sLayerScale.IndexOf(" ", (SpaceIndex(i - 1) + 1))
        Next
        For i = 0 To 14
            ' The length is the gap between two spaces minus one. In the fallback line the first
            ' two spaces are at 2 and 6, so value 0 is Substring(3, 3), which is "100".
            LayerScale(i) = sLayerScale.Substring(SpaceIndex(i) + 1, SpaceIndex(i + 1) - SpaceIndex(i) - 1)
        Next
        i = 15
        ' The last value keeps its leading space. Val, which reads it in Button1_Click, skips
        ' leading spaces.
        LayerScale(i) = sLayerScale.Substring(SpaceIndex(i))
        ' The array always has sixteen entries in group order, so Button1_Click can index the
        ' parsed scales directly by group number.
        Return LayerScale
    End Function


    ''' <summary>
    ''' Splits a "ch" line into five fields. The first four are the space-separated values after the
    ''' two-letter tag. The fifth is everything after the fifth space, so it keeps its leading space
    ''' and any spaces inside the text. The line needs at least five spaces after the tag; otherwise
    ''' the indexes go wrong and Substring can throw.
    ''' </summary>
    Public Function StrngSep(ByVal sChLine As String) As String()
        Dim i As Integer
        ' Five positions: the space after the tag and the next four spaces. The first four fields
        ' are the numbers, and the fifth starts the quoted text.
        Dim SpaceIndex(4) As Integer
        Dim Fields(4) As String
        i = 0
        ' Searching from index 2 skips the two-letter tag, so the first hit is the space right
        ' after it.
        SpaceIndex(0) = sChLine.IndexOf(" ", 2)
        For i = 1 To 4
            ' Each search starts one past the previous space. A doubled space therefore gives an
            ' empty field, and every field after it moves one place along, so Scl(1) would no
            ' longer be the second number.
            SpaceIndex(i) = sChLine.IndexOf(" ", (SpaceIndex(i - 1) + 1))
        Next
        For i = 0 To 3
            ' Field i is the text between space i and space i+1. For example, `ch 10 5 2 0 "A1
            ' 1/50"` gives "10", "5", "2", "0" and ` "A1 1/50"`.
            Fields(i) = sChLine.Substring(SpaceIndex(i) + 1, SpaceIndex(i + 1) - SpaceIndex(i) - 1)
        Next
        i = 4
        ' The last field starts at the fifth space, so it keeps that space and the opening quote.
        Fields(i) = sChLine.Substring(SpaceIndex(i))
        ' The result always has five entries. Callers copy them into Scl(0) to Scl(4) and read
        ' Scl(1), the second number, for the position limit. ZumenwakuMain also reads Scl(4), the
        ' text, for the name match.
        Return Fields
    End Function


    ''' <summary>
    ''' Fills the form from three files: the registered frame, the title settings and the drawing's
    ''' own data. The name list and the scale boxes are pre-filled from text lines in the drawing.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        '------------図面べーす読み込み---------------
        Hairetsu.sArrayD = IO.File.ReadAllLines(Hairetsu.sFilePathD, System.Text.Encoding.Default)

        ' A UBound below 1 means the file holds fewer than two lines, including an empty file
        ' (UBound -1).
        If UBound(Hairetsu.sArrayD) < 1 Then
            MessageBox.Show("図面枠が登録されていません。" & vbCrLf & "作業を中止します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Close does not end the running method, so the Exit Sub below is what stops Load.
            ' Without it Load would go on to read the settings file and the drawing file and fill
            ' a form that is already closing.
            Me.Close()
            Exit Sub
        End If

        '------------表題欄設定読み込み---------------
        Dim sArrayD2() As String = IO.File.ReadAllLines(Hairetsu.sFilePathD2, System.Text.Encoding.Default)
        ' Pads or cuts the settings to nine entries so indexes 0 to 8 always exist. Missing lines
        ' are Nothing, which VB compares equal to "".
        ReDim Preserve sArrayD2(8)
        ' First settings line: the frame type. Every later branch compares it with the YOUSHI
        ' members, so it decides which scale boxes Load fills and which ones Button1_Click and
        ' ZumenwakuMain use.
        Hairetsu.GetiSclTyp = sArrayD2(0)
        ' Implicit conversion to Integer, which throws on non-numeric text.
        GetiKetaNum = sArrayD2(1)
        ' Kept as read. ZumenwakuMain trims it only for the exact comparison, so spaces around it
        ' in the settings file matter for the substring match but not for the exact one.
        GetZmnName = sArrayD2(2)
        ' A blank fourth line gives 1 instead of reaching CDbl, which throws on empty text.
        If sArrayD2(3) = "" Then
            iScale = 1
        Else
            iScale = CDbl(sArrayD2(3))
        End If
        sTrkG = sArrayD2(4)
        sTrkY = sArrayD2(5)
        ' When the settings file has fewer than seven lines, this is Nothing. The & operator turns
        ' Nothing into empty text, so ZumenwakuMain then writes a bare "lc" line. The same holds
        ' for sTrkLt and sTrkCn with "lt" and "cn".
        sTrkLc = sArrayD2(6)
        sTrkLt = sArrayD2(7)
        sTrkCn = sArrayD2(8)

        '------------全グループレイヤ読み込み---------------
        Dim strLinesArray() As String = IO.File.ReadAllLines(Hairetsu.sFilePathJ, System.Text.Encoding.Default)

        Dim i As Integer
        Dim Cnt As Integer
        Dim Line As String
        ' Only a one-character search string here: a double quote while texts are collected, then
        ' "/" when scale text is cut in the box-filling pass.
        Dim FielNmae As String
        Dim iKeta As Integer
        Dim iUmekomi As Integer

        ' Cnt is the last index of the drawing's lines. For an empty file UBound is -1, so each
        ' loop from 0 to Cnt is skipped and no text is collected.
        Cnt = UBound(strLinesArray)
        For i = 0 To Cnt
            Line = strLinesArray(i)
            ' Only the first "lg" line counts, and only its last character, a single group digit,
            ' is kept.
            If Left(Line, 2) = "lg" Then
                ' Right(Line, 1) keeps one character, so "lg3" gives "3" and "lgA" gives "A".
                ' Button1_Click turns those into groups 3 and 10.
                sLayerG = Right(Line, 1)
                Exit For
            End If
        Next

        Cnt = UBound(strLinesArray)
        For i = 0 To Cnt
            Line = strLinesArray(i)
            ' There is no Exit For, so the last "ly" line in the file wins.
            If Left(Line, 2) = "ly" Then
                ' As with "lg", only one character is kept: "ly5" gives "5".
                sLayerY = Right(Line, 1)
            End If
        Next

        ' Fallback used when the file has no "hs" line: sixteen values, one per group 0 to F, in
        ' the form LayerSep expects.
        sLayerScale = "hs 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100 1"
        For i = 0 To Cnt
            Line = strLinesArray(i)
            ' The last "hs" line wins.
            If Left(Line, 2) = "hs" Then
                sLayerScale = Line
            End If
        Next

        Dim sChLineA() As String
        ' Index of the last stored "ch" text. It starts at -1, so the first text goes into slot 0
        ' and iLastCh + 1 is always the number stored.
        Dim iLastCh As Integer
        Dim ChTextA() As String
        Cnt = UBound(strLinesArray)
        For i = 0 To Cnt
            Line = strLinesArray(i)
            If Left(Line, 3) = "hzs" Then
                ' Only the last three characters of the "hzs" line are kept; they feed every
                ' ZmnSize / iScale limit.
                ZmnSize = Right(Line, 3)
            End If
        Next

        ' One slot per file line is always enough, since at most every line is a "ch" line.
        ReDim ChTextA(Cnt)
        ReDim sChLineA(Cnt)
        iUmekomi = 0

        Cnt = UBound(strLinesArray)
        For i = 0 To Cnt
            Line = strLinesArray(i)
            ' The whole block runs once for each "file" line met before the first "#". The name is
            ' picked from the path, then trimmed by the rules below, and the result is kept in
            ' Hairetsu.FileName.
            If Left(Line, 4) = "file" Then


                ' The tag stays joined to the first part. `file C:\jww\101平面図.jww` splits into
                ' "file C:", "jww" and "101平面図.jww", and only the last of these passes the test
                ' below.
                Dim sArrayfile() As String = Split(Line, "\")
                For Each f As String In sArrayfile
                    ' Takes the path part that ends in "jww", in any case, and contains a dot,
                    ' skipping a folder named exactly "jww". For example, `C:\jww\101平面図.jww` gives
                    ' "101平面図". If several parts qualify, the last one wins.
                    If f <> "jww" AndAlso (LCase(Right(f, 3)) = "jww" And f.IndexOf(".") > -1) Then
                        ' Keeps the text before the first dot, so "101平面図.jww" gives "101平面図" and
                        ' "a.b.jww" gives "a".
                        Hairetsu.FileName = Left(f, f.IndexOf("."))
                    End If
                Next

                ' Four or more leading characters are always stripped. Fewer are stripped only
                ' when the name starts with a digit: GetiKetaNum 3 turns "101平面図" into "平面図" but
                ' leaves "平面図" whole. Remove throws when GetiKetaNum exceeds the name length.
                If Not GetiKetaNum < 4 Then
                    If GetiKetaNum <> 0 Then
                        Hairetsu.FileName = Hairetsu.FileName.Remove(0, GetiKetaNum)
                    End If
                Else
                    ' Only the first character is checked. With GetiKetaNum 2, "1A平面図" starts with
                    ' a digit and loses "1A", giving "平面図". With GetiKetaNum 0, nothing is removed
                    ' in either branch.
                    If IsNumeric(Left(Hairetsu.FileName, 1)) Then
                        If GetiKetaNum <> 0 Then
                            Hairetsu.FileName = Hairetsu.FileName.Remove(0, GetiKetaNum)
                        End If
                    End If
                End If


                ' Drops one leading separator left after the number: a half- or full-width space
                ' or underscore. A second one stays.
                If Left(Hairetsu.FileName, 1) = " " Or Left(Hairetsu.FileName, 1) = "　" Or Left(Hairetsu.FileName, 1) = "_" Or Left(Hairetsu.FileName, 1) = "＿" Then
                    Hairetsu.FileName = Hairetsu.FileName.Remove(0, 1)
                End If
            End If

            ' The "#" test runs after the file-line handling in the same pass. "file" lines after
            ' the first "#" are never read, and iUmekomi marks where the text scan starts.
            If Left(Line, 1) = "#" Then
                iUmekomi = i
                Exit For
            End If
        Next


        ' Holds 0 or 1. Any "BL" line from the scan start onward sets it. When the file has a "#"
        ' line, "BL" lines before it are not looked at.
        Dim BlockFlg As Integer

        iLastCh = -1
        BlockFlg = 0

        ' iUmekomi + i runs from the "#" line to the last line. With no "#" line iUmekomi is 0 and
        ' the whole file is scanned.
        For i = 0 To Cnt - iUmekomi

            ' i stops at Cnt - iUmekomi, so iUmekomi + i never passes Cnt. The "#" line itself
            ' sits at index iUmekomi and is tested as well.
            Line = strLinesArray(iUmekomi + i)
            ' FielNmae holds a double quote here; the text of a "ch" line starts after the first
            ' one.
            FielNmae = """"
            If Left(Line, 2) = "ch" Then
                iLastCh = iLastCh + 1
                ' Keeps the text after the first double quote. sChLineA keeps the whole line
                ' for StrngSep.
                ChTextA(iLastCh) = Line.Remove(0, Line.IndexOf(FielNmae) + 1)
                sChLineA(iLastCh) = Line
            End If
            ' Only sets a flag. The warning is shown at the end of Form1_Load, after the form has
            ' been filled.
            If Left(Line, 2) = "BL" Then
                BlockFlg = 1
            End If
        Next

        ' Cleared first so the list offers only this drawing's texts.
        ComboBox1.Items.Clear()
        ' Text is cleared as well as Items. When no text is preselected below, the box then shows
        ' nothing instead of a value left over from earlier.
        ComboBox1.Text = String.Empty


        ' -1 means no "ch" line was found, and the list and boxes stay empty.
        If iLastCh = -1 Then
            MessageBox.Show("有効な文字データがありません。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' Cuts the arrays to the number of "ch" lines so AddRange gets no Nothing entries.
            ReDim Preserve ChTextA(iLastCh)
            ReDim Preserve sChLineA(iLastCh)
            ComboBox1.Items.AddRange(ChTextA)
            ' The file name goes last so it cannot shift the indexes that SelectedIndex relies on.
            If Hairetsu.FileName Is Nothing = False Then
                ' The file name is offered as an extra choice but never preselected here.
                ' SelectedIndex is only ever set to an index from 0 to iLastCh, and those slots
                ' hold the drawing's own texts.
                ComboBox1.Items.Add(Hairetsu.FileName)
            End If
            Dim Scl() As String
            ' Five slots, one per field StrngSep returns. Every parse below reuses them.
            ReDim Scl(4)

            ' A text that matches neither case below is ignored. When no text qualifies, CndName
            ' stays Nothing and ComboBox1 keeps the empty text set above.
            For i = 0 To iLastCh
                Select Case True
                    ' Select Case True runs only the first case whose expression is True. A text
                    ' containing a listed drawing type never reaches the broader "図" case below.
                    Case Regex.IsMatch(ChTextA(i), "図面リスト|案内図|敷地図|敷地情報図|配置図|特記仕様書|仕上表|工事区分|面積表|求積図|求積表|平面図|立面図|断面図|詳細図|矩計図|展開図|天井伏図|建具表|建具キープラン|家具キープラン|サインキープラン|ユニット図|家具図|サイン図|法規チェック図|外構図|整備図|現況図|撤去図|改修図|範囲図|参考図|設備図|電気図|EV図")
                        ' Continue For also skips the broader case, so such text is not chosen at
                        ' all.
                        If Regex.IsMatch(ChTextA(i), "による") Then
                            Continue For
                        End If
                        ' iKeta counts from 0 to 4 while StrngSep's five fields are copied into
                        ' Scl. StrngSep gets the whole line from sChLineA, since the text in
                        ' ChTextA has lost its numbers.
                        iKeta = 0
                        For Each st In StrngSep(sChLineA(i))
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        ' Scl(1), the second value of the "ch" line, is a string, and so is
                        ' ZmnSize. Option Strict is off, so both sides are compared as Double.
                        ' With ZmnSize "420" and iScale 1 the limit is 420 / 1 / 6 = 70, so only
                        ' text whose second value is below 70 is taken as the name.
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            CndName = ChTextA(i)
                            ' Items were added in the order of ChTextA, and the file name was
                            ' appended after them. Index i in the list is therefore the same text
                            ' as ChTextA(i).
                            ComboBox1.SelectedIndex = i
                            Exit For
                        End If
                    ' There is no Exit For here, unlike the case above. A later text that also
                    ' passes replaces this choice, and a hit in the first case still ends the
                    ' loop.
                    Case Regex.IsMatch(ChTextA(i), "図") AndAlso Regex.IsMatch(ChTextA(i), "製図") = False AndAlso Regex.IsMatch(ChTextA(i), "図面") = False AndAlso Regex.IsMatch(ChTextA(i), "図面名称") = False AndAlso Regex.IsMatch(ChTextA(i), "図面名") = False AndAlso Regex.IsMatch(ChTextA(i), "図名") = False AndAlso Regex.IsMatch(ChTextA(i), "図　名") = False AndAlso Regex.IsMatch(ChTextA(i), "図面番号") = False AndAlso Regex.IsMatch(ChTextA(i), "意匠図") = False AndAlso Regex.IsMatch(ChTextA(i), "図面管理") = False AndAlso Regex.IsMatch(ChTextA(i), "図面枠") = False AndAlso Regex.IsMatch(ChTextA(i), "設計図") = False AndAlso Regex.IsMatch(ChTextA(i), "図面作成") = False AndAlso Regex.IsMatch(ChTextA(i), "図示") = False AndAlso Regex.IsMatch(ChTextA(i), "図書") = False AndAlso Regex.IsMatch(ChTextA(i), "による") = False
                        iKeta = 0
                        For Each st In StrngSep(sChLineA(i))
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        ' Same limit as in the first case. A text outside it leaves any earlier
                        ' choice in place, and a later text may still replace the choice.
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            CndName = ChTextA(i)
                            ComboBox1.SelectedIndex = i
                        End If
                End Select
            Next


            ' A separate pass over the same texts, independent of the name pass, that fills the
            ' scale boxes. The frame-type Select runs once for each text, so a box is disabled as
            ' soon as the loop body has run once.
            For i = 0 To iLastCh
                ' Line is a local copy of ChTextA(i). The cuts below change only this copy, while
                ' StrngSep still parses the full line kept in sChLineA(i).
                Line = ChTextA(i)
                Select Case True
                    ' Frame types 0/1 fill the A1/A2 box, 2/3 the A3/A4 box, 6 a single box, and
                    ' 4/5 both boxes.
                    Case Hairetsu.GetiSclTyp = YOUSHI.A1 Or Hairetsu.GetiSclTyp = YOUSHI.A2
                        ' The marks are plain substring tests in half-width or full-width form, so
                        ' any text containing "A1", for example "A10", also counts.
                        If Regex.IsMatch(Line, "A1") = True Or Regex.IsMatch(Line, "Ａ１") = True Or Regex.IsMatch(Line, "A2") = True Or Regex.IsMatch(Line, "Ａ２") = True Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                ' Order of checks: "図示" first, then the three dash forms, then
                                ' "1/". The first that matches decides what goes into the box.
                                If Regex.IsMatch(Line, "図示") = True Then
                                    TextBox2.Text = "図示"
                                ElseIf Regex.IsMatch(Line, "－") = True Then
                                    TextBox2.Text = "－"
                                ElseIf Regex.IsMatch(Line, "―") = True Then
                                    TextBox2.Text = "―"
                                ElseIf Regex.IsMatch(Line, "-") = True Then
                                    TextBox2.Text = "-"
                                ElseIf Regex.IsMatch(Line, "1/") = True Then
                                    FielNmae = "/"
                                    ' Removes everything before the "1" of the first "/", so "A1
                                    ' 1/100" gives "1/100". A later matching text overwrites the
                                    ' box.
                                    Line = Line.Remove(0, Line.IndexOf(FielNmae) - 1)
                                    TextBox2.Text = Line
                                End If
                            End If
                        ElseIf Regex.IsMatch(Line, "1/") = True And Line.IndexOf(")") = -1 And Line.IndexOf("）") = -1 Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                FielNmae = "/"
                                ' Same cut as in the marked branch. "S=1/200" has its "/" at index
                                ' 3, the cut removes the first 2 characters, and "1/200" remains.
                                Line = Line.Remove(0, Line.IndexOf(FielNmae) - 1)
                                TextBox2.Text = Line
                            End If
                        End If
                        ' Frames of type 0/1 lock the A3/A4 box, and Button1_Click reads only
                        ' TextBox2 for them.
                        TextBox3.Enabled = False
                    ' Same tests as the A1/A2 case, but on A3/A4 marks and filling TextBox3. The
                    ' order of the checks and the bracket rule for unmarked text are unchanged.
                    Case Hairetsu.GetiSclTyp = YOUSHI.A3 Or Hairetsu.GetiSclTyp = YOUSHI.A4
                        If Regex.IsMatch(Line, "A3") = True Or Regex.IsMatch(Line, "Ａ３") = True Or Regex.IsMatch(Line, "A4") = True Or Regex.IsMatch(Line, "Ａ４") = True Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                If Regex.IsMatch(Line, "図示") = True Then
                                    TextBox3.Text = "図示"
                                ElseIf Regex.IsMatch(Line, "－") = True Then
                                    TextBox3.Text = "－"
                                ElseIf Regex.IsMatch(Line, "―") = True Then
                                    TextBox3.Text = "―"
                                ElseIf Regex.IsMatch(Line, "-") = True Then
                                    TextBox3.Text = "-"
                                ElseIf Regex.IsMatch(Line, "1/") = True Then
                                    FielNmae = "/"
                                    Line = Line.Remove(0, Line.IndexOf(FielNmae) - 1)
                                    TextBox3.Text = Line
                                End If
                            End If
                        ElseIf Regex.IsMatch(Line, "1/") = True And Line.IndexOf(")") = -1 And Line.IndexOf("）") = -1 Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                FielNmae = "/"
                                Line = Line.Remove(0, Line.IndexOf(FielNmae) - 1)
                                TextBox3.Text = Line
                            End If
                        End If
                        ' Frames of type 2/3 use TextBox3 alone.
                        TextBox2.Enabled = False
                    ' A single-scale frame takes only a "図示" text or a bracket-free "1/" text. The
                    ' dash forms are not looked at, and both kinds land in TextBox2.
                    Case Hairetsu.GetiSclTyp = YOUSHI.Non
                        If Regex.IsMatch(Line, "図示") = True Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                If Regex.IsMatch(Line, "図示") = True Then
                                    TextBox2.Text = "図示"
                                End If
                            End If
                        ElseIf Regex.IsMatch(Line, "1/") = True And Line.IndexOf(")") = -1 And Line.IndexOf("）") = -1 Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                FielNmae = "/"
                                Line = Line.Remove(0, Line.IndexOf(FielNmae) - 1)
                                TextBox2.Text = Line
                            End If
                        End If
                        ' A single-scale frame shows one box, so the paper-size labels are blanked
                        ' and only TextBox2 is used.
                        Label2.Text = ""
                        Label3.Text = ""
                        TextBox3.Enabled = False
                    ' Both paper-size tests run on each text and neither box is disabled. One text
                    ' holding both an A1/A2 mark and an A3/A4 mark can therefore fill both boxes.
                    Case Hairetsu.GetiSclTyp = YOUSHI.A1A3 Or Hairetsu.GetiSclTyp = YOUSHI.A2A4
                        FielNmae = "/"
                        If Regex.IsMatch(Line, "A1") = True Or Regex.IsMatch(Line, "Ａ１") = True Or Regex.IsMatch(Line, "A2") = True Or Regex.IsMatch(Line, "Ａ２") = True Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                If Regex.IsMatch(Line, "図示") = True Then
                                    TextBox2.Text = "図示"
                                ElseIf Regex.IsMatch(Line, "－") = True Then
                                    TextBox2.Text = "－"
                                ElseIf Regex.IsMatch(Line, "―") = True Then
                                    TextBox2.Text = "―"
                                ElseIf Regex.IsMatch(Line, "-") = True Then
                                    TextBox2.Text = "-"
                                ElseIf Regex.IsMatch(Line, "1/") = True Then
                                    FielNmae = "/"
                                    Line = Line.Remove(0, Line.IndexOf(FielNmae) - 1)
                                    TextBox2.Text = Line
                                End If
                            End If
                        End If
                        ' Line may already have been cut down by the A1/A2 branch above, and this
                        ' test runs on the cut text.
                        If Regex.IsMatch(Line, "A3") = True Or Regex.IsMatch(Line, "Ａ３") = True Or Regex.IsMatch(Line, "A4") = True Or Regex.IsMatch(Line, "Ａ４") = True Then
                            iKeta = 0
                            For Each st In StrngSep(sChLineA(i))
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                If Regex.IsMatch(Line, "図示") = True Then
                                    TextBox3.Text = "図示"
                                ElseIf Regex.IsMatch(Line, "－") = True Then
                                    TextBox3.Text = "－"
                                ElseIf Regex.IsMatch(Line, "―") = True Then
                                    TextBox3.Text = "―"
                                ElseIf Regex.IsMatch(Line, "-") = True Then
                                    TextBox3.Text = "-"
                                ElseIf Regex.IsMatch(Line, "1/") = True Then
                                    FielNmae = "/"
                                    Line = Line.Remove(0, Line.IndexOf(FielNmae) - 1)
                                    TextBox3.Text = Line
                                End If
                            End If
                        End If
                End Select
            Next
        End If

        ' Shown after the form has been filled, so the user still sees the pre-filled values.
        If BlockFlg = 1 Then
            MessageBox.Show("ブロック図形は読み込めません。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Checks the frame scale against the drawing's current group scale, copies the form values and
    ''' writes the frame. The form closes only after ZumenwakuMain returns.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim i As Integer
        '----------------縮尺計算--------------
        Dim iSclA() As Double
        Dim iGrpNmb As Integer

        ReDim iSclA(15)

        ' Button1_Click works on these copies, and ZumenwakuMain writes the copies, not sLayerG
        ' and sLayerY, into the frame's "lg" and "ly" lines.
        sCngLayerG = sLayerG
        sCngLayerY = sLayerY

        ' Group letters a to f, in either case, map to 10-15. Anything else goes through Val: "0"
        ' to "9" give 0 to 9, and an empty or non-numeric value gives 0.
        If sCngLayerG = "a" Or sCngLayerG = "A" Then
            iGrpNmb = 10
        ElseIf sCngLayerG = "b" Or sCngLayerG = "B" Then
            iGrpNmb = 11
        ElseIf sCngLayerG = "c" Or sCngLayerG = "C" Then
            iGrpNmb = 12
        ElseIf sCngLayerG = "d" Or sCngLayerG = "D" Then
            iGrpNmb = 13
        ElseIf sCngLayerG = "e" Or sCngLayerG = "E" Then
            iGrpNmb = 14
        ElseIf sCngLayerG = "f" Or sCngLayerG = "F" Then
            iGrpNmb = 15
        Else
            iGrpNmb = Val(sCngLayerG)
        End If


        i = 0
        ' Fills iSclA(0) to iSclA(15) from the "hs" line, and iGrpNmb picks the current group's
        ' value.
        For Each st In LayerSep(sLayerScale)
            ' Val reads the leading number and ignores the rest, and an empty value gives 0. With
            ' a group scale of 0, 1 / 0 is positive infinity in Double arithmetic, so the match
            ' test below fails and the user is asked.
            iSclA(i) = Val(st)
            i = i + 1
        Next

        ' The frame scale matches when it lies within 0.0001 of 1 / group scale. With iScale 0.01
        ' and a group scale of 100 the frame is written without asking. With iScale 1, or 0.005,
        ' and a group scale of 100 the user is asked.
        If Math.Abs(iScale - 1 / iSclA(iGrpNmb)) < 0.0001 Then
            ' The text ComboBox1 shows at click time is used: the preselected item, another item
            ' chosen by the user, or whatever the box holds.
            ZmnName = ComboBox1.Text
            ' The boxes copied follow the frame type: 0/1 and 6 use TextBox2, 2/3 use TextBox3,
            ' and 4/5 use both.
            If Hairetsu.GetiSclTyp = YOUSHI.A1 Or Hairetsu.GetiSclTyp = YOUSHI.A2 Then
                A1_2_Scl = TextBox2.Text
            ElseIf Hairetsu.GetiSclTyp = YOUSHI.A3 Or Hairetsu.GetiSclTyp = YOUSHI.A4 Then
                A3_4_Scl = TextBox3.Text
            ElseIf Hairetsu.GetiSclTyp = YOUSHI.Non Then
                A1_2_Scl = TextBox2.Text
            ElseIf Hairetsu.GetiSclTyp = YOUSHI.A1A3 Or Hairetsu.GetiSclTyp = YOUSHI.A2A4 Then
                A1_2_Scl = TextBox2.Text
                A3_4_Scl = TextBox3.Text
            End If
            ' ZumenwakuMain reads ZmnName, A1_2_Scl and A3_4_Scl, so they must be set from the
            ' form before this call.
            ZumenwakuMain()
            Me.Close()
        Else
            ' Yes takes the same path as a matching scale. No returns and leaves the form open for
            ' changes.
            If MessageBox.Show("登録図枠と現グループレイヤの縮尺が異なります。" & vbCrLf & "作業を続けますか？", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                ' Same copying as in the matching branch. Both branches must be kept in step when
                ' a frame type is added or changed.
                ZmnName = ComboBox1.Text
                If Hairetsu.GetiSclTyp = YOUSHI.A1 Or Hairetsu.GetiSclTyp = YOUSHI.A2 Then
                    A1_2_Scl = TextBox2.Text
                ElseIf Hairetsu.GetiSclTyp = YOUSHI.A3 Or Hairetsu.GetiSclTyp = YOUSHI.A4 Then
                    A3_4_Scl = TextBox3.Text
                ElseIf Hairetsu.GetiSclTyp = YOUSHI.Non Then
                    A1_2_Scl = TextBox2.Text
                ElseIf Hairetsu.GetiSclTyp = YOUSHI.A1A3 Or Hairetsu.GetiSclTyp = YOUSHI.A2A4 Then
                    A1_2_Scl = TextBox2.Text
                    A3_4_Scl = TextBox3.Text
                End If
                ZumenwakuMain()
                Me.Close()
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' Closes without writing anything. The drawing file is written only through ZumenwakuMain,
        ' which this button never calls.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the drawing data file in this order: its header up to the first "#" line, then the
    ''' lc, lt and cn lines, then every line of the registered frame with group, layer, name and
    ''' scale text replaced, then "hd" and "#". Shows a warning when no name or no scale was placed
    ''' within the text limit.
    ''' </summary>
    Public Sub ZumenwakuMain()

        Dim i As Integer
        Dim Cnt As Integer
        Dim Line As String
        Dim FielNmae As String
        Dim iKeta As Integer

        '----------------"Ｊ" 文字列編集--------------
        Dim strLinesArray() As String = IO.File.ReadAllLines(Hairetsu.sFilePathJ, System.Text.Encoding.Default)
        ' The drawing file is read again at click time, and the header written back comes from
        ' this fresh copy, not from anything Load collected.
        Cnt = UBound(strLinesArray)
        ' Shifts every line up one place and drops the last slot. This removes the file's first
        ' line from what is written back.
        For i = 0 To Cnt - 1
            strLinesArray(i) = strLinesArray(i + 1)
        Next
        ReDim Preserve strLinesArray(Cnt - 1)

        ' The index of the first "#" line in the shifted array, which is one less than that line's
        ' index in the file itself.
        Dim iUmekomi As Integer


        ' Same header rule as in Form1_Load: the first line starting with "#" ends the part that
        ' is kept.
        iUmekomi = 0
        Cnt = UBound(strLinesArray)
        For i = 0 To Cnt
            Line = strLinesArray(i)
            If Left(Line, 1) = "#" Then
                iUmekomi = i
                Exit For
            End If
        Next

        ' Keeps indexes 0 through iUmekomi. With no "#" line iUmekomi stays 0, so only the first
        ' remaining line survives, and lc overwrites it below.
        ReDim Preserve strLinesArray(iUmekomi)
        Cnt = UBound(strLinesArray)

        ' The slot that held the "#" line is reused here. The header written back is every
        ' original line after the first, up to the "#" line, followed by the lc, lt and cn lines.
        strLinesArray(Cnt) = "lc" & sTrkLc
        ' From here on each write fills the last slot and then the array grows by one. The last
        ' element is therefore always the empty slot that the next write fills.
        ReDim Preserve strLinesArray(Cnt + 1)
        Cnt = UBound(strLinesArray)

        strLinesArray(Cnt) = "lt" & sTrkLt
        ReDim Preserve strLinesArray(Cnt + 1)
        Cnt = UBound(strLinesArray)

        ' Example: kept lines "a", "b", "#" become "a", "b", "lc…", "lt…", "cn…" plus one empty
        ' slot. The first frame line fills that slot.
        strLinesArray(Cnt) = "cn" & sTrkCn
        ReDim Preserve strLinesArray(Cnt + 1)

        '------------図面べーす読み込み(存在しないと処理終了)---------------
        Dim Scl() As String

        ' The frame is read again, so a frame removed since Form1_Load is caught before anything
        ' is written.
        Hairetsu.sArrayD = IO.File.ReadAllLines(Hairetsu.sFilePathD, System.Text.Encoding.Default)

        ' Shared by every StrngSep copy below. Five slots suffice because StrngSep always returns
        ' exactly five fields.
        ReDim Scl(4)

        Dim DBase As Integer
        ' DBase is the last frame index, and the loop below walks the frame from 0 to DBase.
        DBase = UBound(Hairetsu.sArrayD)

        ' Fewer than two lines counts as no registered frame, as in Form1_Load.
        If DBase < 1 Then
            MessageBox.Show("図面枠が登録されていません。" & vbCrLf & "作業を中止します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Application.Exit ends the whole program, unlike the Load check, which only closes
            ' the form. At this point the drawing file has not been written; only the header
            ' exists in memory.
            Application.Exit()
            Exit Sub
        End If

        ' Both flags stay 0 unless some edited line passes the position limit. A single such line
        ' is enough to suppress the matching warning at the end.
        Dim iCng As Integer
        Dim iTxtcng As Integer
        iCng = 0
        iTxtcng = 0
        ' Every frame line goes through the edits below in order and is then appended. A line can
        ' be renamed and then also have its scale replaced.
        For i = 0 To DBase
            ' Line is a separate variable, so the edits below never change Hairetsu.sArrayD. Only
            ' the rebuilt strLinesArray receives them.
            Line = Hairetsu.sArrayD(i)

            ' Moves the frame onto the drawing's current group and layer, taken from the drawing's
            ' "lg" and "ly" lines.
            If Left(Line, 2) = "lg" Then
                ' The whole line is rebuilt, so a frame line "lg0" becomes "lg" plus sCngLayerG,
                ' for example "lg3". If the drawing had no "lg" line, sCngLayerG is Nothing and
                ' the result is a bare "lg".
                Line = "lg" & sCngLayerG
            End If
            If Left(Line, 2) = "ly" Then
                Line = "ly" & sCngLayerY
            End If


            ' With no registered name in the settings, no text is renamed, and the name warning at
            ' the end always shows.
            If Left(Line, 2) = "ch" AndAlso GetZmnName <> "" Then
                ' Fields of the frame's own "ch" line. Scl(4) holds its text, still with the
                ' leading space and the opening quote.
                iKeta = 0
                For Each st In StrngSep(Line)
                    Scl(iKeta) = st
                    iKeta = iKeta + 1
                Next

                ' Quotes are stripped and both sides trimmed. The leading space that StrngSep
                ' leaves on the text therefore does not block an exact match.
                If Scl(4).Replace("""", "").Trim = GetZmnName.Trim Then
                    FielNmae = """"
                    ' Keeps the line through its first double quote and replaces the whole text
                    ' with the chosen name. For example, `ch 10 5 2 0 "平面図` becomes `ch 10 5 2 0
                    ' "` followed by ZmnName.
                    Line = Left(Line, Line.IndexOf(FielNmae) + 1) & ZmnName

                    iKeta = 0
                    For Each st In StrngSep(Line)
                        Scl(iKeta) = st
                        iKeta = iKeta + 1
                    Next
                    ' The name counts as placed only when the line's second value is below the
                    ' same ZmnSize / iScale / 6 limit used in Form1_Load.
                    If (Scl(1)) < (ZmnSize / iScale / 6) Then
                        iTxtcng = 1
                    End If
                ElseIf Regex.IsMatch(Line, Regex.Escape(GetZmnName)) Then
                    FielNmae = """"
                    ' Everything after the first double quote is replaced, so any text around the
                    ' matched name is lost. With registered name "平面図", the text "1階平面図" becomes
                    ' just ZmnName.
                    Line = Left(Line, Line.IndexOf(FielNmae) + 1) & ZmnName

                    iKeta = 0
                    For Each st In StrngSep(Line)
                        Scl(iKeta) = st
                        iKeta = iKeta + 1
                    Next
                    If (Scl(1)) < (ZmnSize / iScale / 6) Then
                        iTxtcng = 1
                    End If
                End If
            End If

            ' Scale replacement by frame type. Within a type the tests run in order, and only the
            ' first matching pattern edits the line.
            If Hairetsu.GetiSclTyp = YOUSHI.A1 Or Hairetsu.GetiSclTyp = YOUSHI.A2 Then
                ' Only "ch" text lines are candidates. Other frame lines pass through with nothing
                ' changed except the group and layer edits above. The same holds in each of the
                ' type blocks below.
                If Left(Line, 2) = "ch" Then
                    ' Plain substring tests, so texts such as "A10" also count as carrying a
                    ' paper-size mark.
                    If Regex.IsMatch(Line, "A1") = True Or Regex.IsMatch(Line, "Ａ１") = True Or Regex.IsMatch(Line, "A2") = True Or Regex.IsMatch(Line, "Ａ２") = True Then
                        ' Only a marker that occurs exactly once is replaced. Text with two "1/"
                        ' falls through to the later tests and may be left unchanged.
                        If Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") Then
                            ' The cut point is one character before the first "/". That character
                            ' is the "1" of "1/" only when no other "/" comes earlier in the line.
                            FielNmae = "/"
                            ' A closing bracket is restored only when two things hold: the scale
                            ' is not directly followed by a bracket ("0(" or "0 ("), and the
                            ' bracket does not end an A1/A2 note. In every other case the line
                            ' ends at the new scale, so "1/50 (A1)" becomes just the new scale.
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                ' Cuts at IndexOf("/") - 1, the position of the "1" in "1/", and
                                ' appends the chosen scale. With A1_2_Scl "1/100", the text
                                ' "(1/50)" becomes "(1/100)". It has no "0(", ends in ")" and does
                                ' not end in "A1)" or "A2)", so the bracket is put back. Anything
                                ' else after the old scale is dropped.
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                ' Full-width form of the bracket rule: no "0（" anywhere, a
                                ' trailing "）", and no full-width A1/A2 note just before it. With
                                ' A1_2_Scl "1/100", "（1/50）" becomes "（1/100）".
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            ' The fields are read from the edited line, so the position limit is
                            ' checked on the line exactly as it will be written.
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                ' iCng records that at least one scale was written inside the text
                                ' limit. Without it a warning follows at the end.
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１／") > -1 And Line.IndexOf("１／") = Line.LastIndexOf("１／") Then
                            FielNmae = "／"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                ' IndexOf(":") + 1 is the length up to and including the colon.
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ１:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ１：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                            ' Example: "A2 1:50" matches no slash form and no paper-size colon
                            ' form, so it reaches here. It becomes "A2 " followed by A1_2_Scl, for
                            ' example "A2 1/100".
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                ' Here the cut starts one character before the colon. "1:50" is
                                ' replaced whole by the chosen scale, e.g. "1/100".
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１:") > -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１：") > -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        End If
                    ElseIf Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") Then
                        FielNmae = "/"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１／") > -1 And Line.IndexOf("１／") = Line.LastIndexOf("１／") Then
                        FielNmae = "／"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                        FielNmae = ":"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１:") > -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                        FielNmae = ":"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                        FielNmae = "："
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１：") > -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                        FielNmae = "："
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("図示") > -1 Then
                        FielNmae = "示"
                        ' The cut starts one character before "示", that is at "図". "S=図示" becomes
                        ' "S=" followed by A1_2_Scl, and no bracket is restored on this path.
                        Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    End If
                End If
            ElseIf Hairetsu.GetiSclTyp = YOUSHI.A3 Or Hairetsu.GetiSclTyp = YOUSHI.A4 Then
                ' Same structure as the A1/A2 block, but on A3/A4 marks with A3_4_Scl. The bracket
                ' exceptions name A3 and A4 instead of A1 and A2.
                If Left(Line, 2) = "ch" Then
                    If Regex.IsMatch(Line, "A3") = True Or Regex.IsMatch(Line, "Ａ３") = True Or Regex.IsMatch(Line, "A4") = True Or Regex.IsMatch(Line, "Ａ４") = True Then
                        If Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") Then
                            FielNmae = "/"
                            ' With A3_4_Scl "1/200", "A3 (1/100)" becomes "A3 (1/200)". It has no
                            ' "0(", it ends in ")", and its last three characters are "00)", which
                            ' is not an A3/A4 note.
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If

                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１／") > -1 And Line.IndexOf("１／") = Line.LastIndexOf("１／") Then
                            FielNmae = "／"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A3:") > -1 And Line.IndexOf("3:") = Line.LastIndexOf("3:") Then
                            ' The position test here is on "3:", the pair inside "A3:" itself, so
                            ' a second "3:" anywhere in the line blocks the edit.
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A3：") > -1 And Line.IndexOf("3：") = Line.LastIndexOf("3：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ３:") > -1 And Line.IndexOf("Ａ３:") = Line.LastIndexOf("Ａ３:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ３：") > -1 And Line.IndexOf("Ａ３：") = Line.LastIndexOf("Ａ３：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１:") > -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                            ' Half-width "1" with a full-width colon: "A3 1：50" becomes "A3 " plus
                            ' A3_4_Scl.
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１：") > -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        End If
                    ElseIf Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") Then
                        FielNmae = "/"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１／") > -1 And Line.IndexOf("１／") = Line.LastIndexOf("１／") Then
                        FielNmae = "／"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                        FielNmae = ":"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１:") > -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                        FielNmae = ":"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                        FielNmae = "："
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１：") > -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                        FielNmae = "："
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("図示") > -1 Then
                        FielNmae = "示"
                        ' On an A3/A4 frame, "図示" is replaced by A3_4_Scl in the same way, from
                        ' the "図" onward.
                        Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    End If
                End If
            ElseIf Hairetsu.GetiSclTyp = YOUSHI.Non Then
                ' A single-scale frame uses A1_2_Scl, which Button1_Click fills from TextBox2 for
                ' this type.
                If Left(Line, 2) = "ch" Then
                    ' A single-scale frame replaces any lone scale marker without checking for a
                    ' paper size.
                    If Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") Then
                        FielNmae = "/"
                        ' Here the bracket is restored without the paper-size exception.
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            ' Example: "S=1/50 (A1)" contains "0 (", so it lands here and becomes
                            ' "S=" followed by A1_2_Scl; the bracketed note is dropped.
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If

                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１／") > -1 And Line.IndexOf("１／") = Line.LastIndexOf("１／") Then
                        FielNmae = "／"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("A1:") = -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                        FielNmae = ":"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１:") > -1 And Line.IndexOf("Ａ１:") = -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                        FielNmae = ":"
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("A1：") = -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                        FielNmae = "："
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("１：") > -1 And Line.IndexOf("Ａ１：") = -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                        FielNmae = "："
                        If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                        ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" Then
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                        Else
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        End If
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    ElseIf Line.IndexOf("図示") > -1 Then
                        FielNmae = "示"
                        Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                        iKeta = 0
                        For Each st In StrngSep(Line)
                            Scl(iKeta) = st
                            iKeta = iKeta + 1
                        Next
                        If (Scl(1)) < (ZmnSize / iScale / 6) Then
                            iCng = 1
                        End If
                    End If
                End If
            ElseIf Hairetsu.GetiSclTyp = YOUSHI.A1A3 Or Hairetsu.GetiSclTyp = YOUSHI.A2A4 Then
                ' Two-size frames make two passes over the same line: A1/A2 first, then A3/A4 on
                ' the result.
                If Left(Line, 2) = "ch" Then
                    ' The A1/A2 part of the two-pass edit uses the same marked forms as the A1/A2
                    ' block, with a "図示" test added at the end.
                    If Regex.IsMatch(Line, "A1") = True Or Regex.IsMatch(Line, "Ａ１") = True Or Regex.IsMatch(Line, "A2") = True Or Regex.IsMatch(Line, "Ａ２") = True Then
                        If Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") Then
                            FielNmae = "/"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１／") > -1 And Line.IndexOf("１／") = Line.LastIndexOf("１／") Then
                            FielNmae = "／"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ１:") > -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ１：") > -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１:") > -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１：") > -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("図示") > -1 Then
                            FielNmae = "示"
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        End If
                    Else
                        ' Text without a paper size is changed here only when it also holds a
                        ' bracket.
                        If Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") And Line.IndexOf("(") > -1 Then
                            FielNmae = "/"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") And Line.IndexOf("（") > -1 Then
                            FielNmae = "/"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf(":") > -1 And Line.IndexOf("A1:") = -1 And Line.IndexOf("Ａ１:") = -1 And Line.IndexOf(":") = Line.LastIndexOf(":") And Line.IndexOf("(") > -1 Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf(":") > -1 And Line.IndexOf("A1:") = -1 And Line.IndexOf("Ａ１:") = -1 And Line.IndexOf(":") = Line.LastIndexOf(":") And Line.IndexOf("（") > -1 Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("：") > -1 And Line.IndexOf("A1：") = -1 And Line.IndexOf("Ａ１：") = -1 And Line.IndexOf("：") = Line.LastIndexOf("：") And Line.IndexOf("(") > -1 Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("：") > -1 And Line.IndexOf("A1：") = -1 And Line.IndexOf("Ａ１：") = -1 And Line.IndexOf("：") = Line.LastIndexOf("：") And Line.IndexOf("（") > -1 Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A1)" And Right(Line, 3) <> "A2)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ１）" And Right(Line, 3) <> "Ａ２）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A1_2_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") And Left(Line.Remove(0, Line.IndexOf("""") + 1), 1) = "1" Then
                            FielNmae = "/"
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") And Left(Line.Remove(0, Line.IndexOf("""") + 1), 1) = "1" Then
                            FielNmae = ":"
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") And Left(Line.Remove(0, Line.IndexOf("""") + 1), 1) = "1" Then
                            FielNmae = "："
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        End If
                    End If

                    ' Runs on Line as already edited by the A1/A2 pass above.
                    If Regex.IsMatch(Line, "A3") = True Or Regex.IsMatch(Line, "Ａ３") = True Or Regex.IsMatch(Line, "A4") = True Or Regex.IsMatch(Line, "Ａ４") = True Then
                        If Line.IndexOf("1/") > -1 And Line.IndexOf("1/") = Line.LastIndexOf("1/") Then
                            FielNmae = "/"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１／") > -1 And Line.IndexOf("１／") = Line.LastIndexOf("１／") Then
                            FielNmae = "／"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A3:") > -1 And Line.IndexOf("3:") = Line.LastIndexOf("3:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("A3：") > -1 And Line.IndexOf("3：") = Line.LastIndexOf("3：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ３:") > -1 And Line.IndexOf("３:") = Line.LastIndexOf("３:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("Ａ３：") > -1 And Line.IndexOf("３：") = Line.LastIndexOf("３：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) + 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1:") > -1 And Line.IndexOf("1:") = Line.LastIndexOf("1:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１:") > -1 And Line.IndexOf("１:") = Line.LastIndexOf("１:") Then
                            FielNmae = ":"
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("1：") > -1 And Line.IndexOf("1：") = Line.LastIndexOf("1：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("１：") > -1 And Line.IndexOf("１：") = Line.LastIndexOf("１：") Then
                            FielNmae = "："
                            If Line.IndexOf("0(") = -1 And Line.IndexOf("0 (") = -1 And Right(Line, 1) = ")" And Right(Line, 3) <> "A3)" And Right(Line, 3) <> "A4)" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & ")"
                            ElseIf Line.IndexOf("0（") = -1 And Right(Line, 1) = "）" And Right(Line, 3) <> "Ａ３）" And Right(Line, 3) <> "Ａ４）" Then
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl & "）"
                            Else
                                Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            End If
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        ElseIf Line.IndexOf("図示") > -1 Then
                            FielNmae = "示"
                            Line = Left(Line, Line.IndexOf(FielNmae) - 1) & A3_4_Scl
                            iKeta = 0
                            For Each st In StrngSep(Line)
                                Scl(iKeta) = st
                                iKeta = iKeta + 1
                            Next
                            If (Scl(1)) < (ZmnSize / iScale / 6) Then
                                iCng = 1
                            End If
                        End If
                    End If
                End If
            End If

            Cnt = UBound(strLinesArray)
            ' Every frame line lands in the spare slot, changed or not. The array then grows again
            ' to keep the one-spare-slot rule.
            strLinesArray(Cnt) = Line
            ReDim Preserve strLinesArray(Cnt + 1)
        Next

        ' Shown when no renamed text fell inside the limit, including when no name was registered.
        If iTxtcng = 0 Then
            MessageBox.Show("図面名称の記載については確認が必要です。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Shown when no scale was written inside the limit.
        If iCng = 0 Then
            MessageBox.Show("縮尺の記載については確認が必要です。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' The file closes with "hd" followed by "#".
        Cnt = UBound(strLinesArray)
        strLinesArray(Cnt) = "hd"
        ReDim Preserve strLinesArray(Cnt + 1)

        Cnt = UBound(strLinesArray)
        ' The closing "#" goes into the empty slot without growing the array again, so the file
        ' ends on "#" with no trailing empty line.
        strLinesArray(Cnt) = "#"

        ' Overwrites the drawing data file in the same encoding it was read with.
        IO.File.WriteAllLines(Hairetsu.sFilePathJ, strLinesArray, System.Text.Encoding.Default)

    End Sub

    ''' <summary>
    ''' Leaves each shared array with one empty element. UBound then gives 0, so the "fewer than two
    ''' lines" checks treat the frame as not registered.
    ''' </summary>
    Public Sub Purge()
        ReDim Hairetsu.sArrayD(0)
        ' Emptied the same way. Form1_Load reads its settings into a local array, not into this
        ' field.
        ReDim Hairetsu.sArrayD2(0)
    End Sub

    ''' <summary>
    ''' The string functions that the bare Left and Right calls in this form mean; without these,
    ''' the names bind to the form's own Left and Right properties.
    ''' </summary>
    Private Shadows Function Left(ByVal str As String, ByVal Length As Integer) As String
        ' Strings.Left returns the whole string when Length exceeds it, returns an empty string
        ' for Nothing, and throws on a negative Length.
        Return Strings.Left(str, Length)
    End Function

    Private Shadows Function Right(ByVal str As String, ByVal Length As Integer) As String
        ' Strings.Right likewise returns the whole string when it is shorter than Length, so the
        ' three-character ending tests still work on short lines.
        Return Strings.Right(str, Length)
    End Function
End Class
