Imports System.Text.RegularExpressions
Imports System.IO

''' <summary>
''' Dialog that picks the drawing group and layer, checks the group's scale against the registered
''' scale, and hands the name and scale to Form2. ZumenwakuMain then writes the title block into the
''' exchange file.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' One Form2 instance is reused, so text typed into it stays there if OK is pressed again after
    ''' a No.
    ''' </summary>
    Private NewForm2 As Form2 = New Form2
    ''' <summary>
    ''' Number of leading characters that Form1_Load strips from the drawing file name. It is read
    ''' from settings entry 1.
    ''' </summary>
    Private GetiKetaNum As Integer
    ''' <summary>
    ''' Registered scale as a fraction of one. Button1_Click compares it with 1 over the group's hs
    ''' value, so 0.01 matches an hs entry of 100. ZumenwakuMain divides by it in the position test.
    ''' </summary>
    Private iScale As Double

    ''' <summary>
    ''' Name confirmed in Form2's first text box. ZumenwakuMain writes it after the first quote of
    ''' each ch line that carries the registered name.
    ''' </summary>
    Private ZmnName As String
    ''' <summary>
    ''' Registered drawing name from settings entry 2. ZumenwakuMain searches the ch lines of the
    ''' block for it. When it is empty, no name is replaced.
    ''' </summary>
    Private GetZmnName As String

    ''' <summary>
    ''' Group written into the new lg lines when the group is chosen by hand. It is either the
    ''' single character typed in TextBox1, kept in the case it was typed, or the current group read
    ''' from the exchange file.
    ''' </summary>
    Private sCngLayerG As String
    ''' <summary>
    ''' Layer chosen by hand. It is filled the same way from TextBox2 or from the current layer, and
    ''' written into the new ly lines.
    ''' </summary>
    Private sCngLayerY As String
    ''' <summary>
    ''' Whole hs line with the 16 per-group scales. LayerSep splits it again on every press of OK.
    ''' </summary>
    Private sLayerScale As String
    ''' <summary>
    ''' Last character of the first lg line in the exchange file, taken as the current group.
    ''' Example: "lgA" gives "A".
    ''' </summary>
    Private sLayerG As String
    ''' <summary>
    ''' Last character of the first ly line, taken as the current layer in the same way.
    ''' </summary>
    Private sLayerY As String
    ''' <summary>
    ''' Scale text for A1 and A2 labels, such as "1/100", copied from Form2's second text box. The
    ''' rewrites in ZumenwakuMain append it unchanged, so it must carry its own "1/".
    ''' </summary>
    Private A1_2_Scl As String
    ''' <summary>
    ''' Scale text for A3 and A4 labels, copied from Form2's third text box. ZumenwakuMain appends
    ''' it unchanged in the same way.
    ''' </summary>
    Private A3_4_Scl As String
    ''' <summary>
    ''' Last three characters of the last hzs line. Button1_Click compares it with "594" and "297".
    ''' ZumenwakuMain converts it to a number in the position test.
    ''' </summary>
    Private ZmnSize As String
    ''' <summary>
    ''' Registered group from settings entry 4. When the checkbox is set, it is written as "lg" plus
    ''' this value, and its hex digit picks the hs entry used for the scale check.
    ''' </summary>
    Private sTrkG As String
    ''' <summary>
    ''' Registered layer from settings entry 5. It is written as "ly" plus this value when the
    ''' checkbox is set.
    ''' </summary>
    Private sTrkY As String
    ''' <summary>
    ''' Value from settings entry 6. ZumenwakuMain always writes it as "lc" plus this value,
    ''' whatever the checkbox state.
    ''' </summary>
    Private sTrkLc As String
    ''' <summary>
    ''' Value from settings entry 7. ZumenwakuMain always writes it as "lt" plus this value.
    ''' </summary>
    Private sTrkLt As String
    ''' <summary>
    ''' Value from settings entry 8. ZumenwakuMain always writes it as "cn" plus this value, just
    ''' before the copied block.
    ''' </summary>
    Private sTrkCn As String

    ''' <summary>
    ''' Splits an hs line into its 16 per-group scale values, indexed 0 to 15 to match the group
    ''' digits 0-9 and A-F. It expects at least 16 spaces after the two-letter tag. Example: the
    ''' default line "hs 100 ... 100 1" gives entries 0-14 of "100" and entry 15 of " 1".
    ''' </summary>
    Public Function LayerSep(sLayerScale As String) As String()
        ' Positions of the first 16 spaces in the line, in order from left to right.
        Dim spcArray(15) As Integer
        Dim strArray(15) As String
        Dim i As Integer = 0
        ' The search starts at index 2 so that it skips the two-letter tag and lands on the space
        ' right after it. Each later search starts one past the previous space.
        spcArray(0) = sLayerScale.IndexOf(" ", 2)
        ' When no space is left, IndexOf returns -1 and the next search restarts at index 0. The
        ' entry just before the missing space then gets a negative length, and Substring throws
        ' ArgumentOutOfRangeException.
        For i = 1 To 15
            spcArray(i) = sLayerScale.IndexOf(" ", spcArray(i - 1) + 1)
        Next i

        For i = 0 To 14

            ' Each entry is the text strictly between two neighbouring spaces. Example: in "hs 50
            ' 100 ..." the spaces sit at 2 and 5, so entry 0 is Substring(3, 2) = "50". Two spaces
            ' in a row give an empty entry, which Val later reads as 0.
            strArray(i) = sLayerScale.Substring((spcArray(i)) + 1, spcArray(i + 1) - spcArray(i) - 1)

        Next i
        i = 15
        ' The last entry runs to the end of the line and keeps its leading space, for example "
        ' 1". Val skips leading blanks, so the callers still read it as a number.
        strArray(i) = sLayerScale.Substring((spcArray(i)))

        ' Exactly 16 entries are returned, which fill Button1_Click's 16-slot array from index 0
        ' to 15.
        Return strArray

    End Function
    ''' <summary>
    ''' Splits a ch line into five fields: four space-separated values, then everything from the
    ''' fifth space to the end. Because the last field takes the rest of the line, the quoted text
    ''' may itself contain spaces. Example: "ch 10 20 3 0 "A1 1/50" gives "10", "20", "3", "0" and "
    ''' "A1 1/50".
    ''' </summary>
    Public Function StrngSep(sChLine As String) As String()
        ' Positions of the first five spaces. A ch line with fewer than five spaces makes a
        ' Substring length negative and throws, as in LayerSep.
        Dim spcArray(4) As Integer
        Dim strArray(4) As String
        Dim i As Integer = 0
        spcArray(0) = sChLine.IndexOf(" ", 2)
        For i = 1 To 4
            spcArray(i) = sChLine.IndexOf(" ", spcArray(i - 1) + 1)
        Next i

        For i = 0 To 3

            ' Entry 1 is the second number on the line, which ZumenwakuMain tests against the
            ' position limit. Example: "ch 10 20 3 0 ..." gives "20" there.
            strArray(i) = sChLine.Substring((spcArray(i)) + 1, spcArray(i + 1) - spcArray(i) - 1)

        Next i
        i = 4
        ' The text field keeps its leading space and opening quote. Callers remove the quotes and
        ' trim before comparing it.
        strArray(i) = sChLine.Substring((spcArray(i)))

        ' Five entries are returned, matching the five slots of Fields in ZumenwakuMain.
        Return strArray

    End Function

    ''' <summary>
    ''' Everything Button1_Click and ZumenwakuMain rely on is set here: the group mode, the scale
    ''' type, the digit count, the registered name, scale and values, the current group and layer,
    ''' the hs and hzs values, and the drawing file name. The block file is checked first, so a
    ''' missing block stops the dialog before the other files are read.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Fills the shared block array only for the emptiness check below. ZumenwakuMain reads the
        ' file again before copying the block.
        sArrayD = File.ReadAllLines(sFilePathD, System.Text.Encoding.Default)
        ' Fewer than two lines in the block file means no block is registered.
        If UBound(sArrayD) < 1 Then
            ' The message and the Close below run while the form is still loading, so the dialog
            ' is never used.
            MessageBox.Show("図面枠が登録されていません。" & vbCrLf & "作業を中止します。",
                   "エラー",
                   MessageBoxButtons.OK,
                   MessageBoxIcon.Error)
            ' Exit Sub keeps the rest of Load from running once Close is requested.
            Close()
            Exit Sub
        End If

        ' This local array hides the shared one of the same name, which Button1_Click writes and
        ' Purge clears.
        Dim sArrayD4() As String
        sArrayD4 = File.ReadAllLines(sFilePathD4, System.Text.Encoding.Default)
        ' A file with no lines becomes one Nothing entry. VB compares Nothing equal to "", so the
        ' checkbox then starts checked.
        ReDim Preserve sArrayD4(0)
        ' "1" marks the registered-group mode and any other non-empty text the hand-chosen mode.
        ' These match the "1" and "0" that Button1_Click writes back. Example: a file holding "0"
        ' leaves the box unchecked.
        If sArrayD4(0) = "" Or sArrayD4(0) = "1" Then
            ' Setting Checked raises CheckedChanged only when the value changes. Checking the box
            ' here therefore disables the text boxes, while leaving it unchecked keeps them
            ' enabled.
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        ' This local settings array is separate from the shared one that Purge clears.
        Dim sArrayD2() As String
        sArrayD2 = File.ReadAllLines(sFilePathD2, System.Text.Encoding.Default)
        ' Pads the settings to nine entries so that a short file does not cause index errors.
        ' Missing entries are Nothing.
        ReDim Preserve sArrayD2(8)
        ' Entry 0 is the scale type. It is compared against the YOUSHI values to choose which
        ' Form2 boxes are filled and which label rewrites run in ZumenwakuMain.
        GetiSclTyp = sArrayD2(0)
        ' Converted to Integer here. A padded entry is Nothing and gives 0, while text that is not
        ' a whole number, including an empty string, throws InvalidCastException.
        GetiKetaNum = sArrayD2(1)
        ' Kept as read. ZumenwakuMain trims it only for the exact-match test on ch lines.
        GetZmnName = sArrayD2(2)
        ' A blank scale defaults to 1. A non-numeric value throws on conversion to Double.
        If sArrayD2(3) = "" Then
            ' Because 1 matches only an hs entry of 1, a blank scale normally leads to the
            ' mismatch prompt in Button1_Click.
            iScale = 1
        Else
            ' The text converts to Double, so "0.01" gives 0.01, the value matched by a group
            ' scale of 100.
            iScale = sArrayD2(3)
        End If

        ' Entries 4 to 8 stay text and are appended straight after their tags, so "3" becomes
        ' "lg3" with no space in between.
        sTrkG = sArrayD2(4)
        sTrkY = sArrayD2(5)
        sTrkLc = sArrayD2(6)
        sTrkLt = sArrayD2(7)
        sTrkCn = sArrayD2(8)


        'レイヤーグループ・レイヤー・縮尺を取得する処理

        Dim sArrayJ() As String
        ' Local copy of the exchange file, used only to fill the fields below. ZumenwakuMain reads
        ' the file again when it writes.
        sArrayJ = File.ReadAllLines(sFilePathJ, System.Text.Encoding.Default)

        Dim i As Integer
        Dim s As String

        'レイヤーグループ
        For i = 0 To UBound(sArrayJ)

            ' Strings.Left returns the whole string when it is shorter than two characters, so
            ' short or blank lines are simply skipped.
            s = sArrayJ(i)
            If Strings.Left(s, 2) = "lg" Then
                ' Only the last character is kept, so the group is assumed to be a single hex
                ' digit. The Exit For below makes the first lg line win.
                sLayerG = Strings.Right(s, 1)
                Exit For
            End If

        Next

        'レイヤー
        For i = 0 To UBound(sArrayJ)

            s = sArrayJ(i)
            ' Same scan for the first ly line. Its last character becomes the current layer.
            If Strings.Left(s, 2) = "ly" Then
                sLayerY = Strings.Right(s, 1)
                Exit For
            End If

        Next

        '縮尺

        sLayerScale = "hs 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100 1"

        ' No Exit For here, so the last hs line in the file wins. The default line above stays
        ' when there is none.
        For i = 0 To UBound(sArrayJ)

            s = sArrayJ(i)
            If Strings.Left(s, 2) = "hs" Then
                ' Replaces the default with the whole line, which LayerSep later splits.
                sLayerScale = s
            End If

        Next

        ' Requires lg and ly lines in the exchange file. Without them sLayerG or sLayerY is
        ' Nothing, and ToUpper throws NullReferenceException.
        TextBox1.Text = sLayerG.ToUpper
        ' The current layer is shown in upper case, the same way as the group above.
        TextBox2.Text = sLayerY.ToUpper

        ' The last hzs line wins. Only its final three characters are kept, and the "594" and
        ' "297" checks in Button1_Click compare against exactly those three characters.
        For i = 0 To UBound(sArrayJ)

            s = sArrayJ(i)
            If Strings.Left(s, 3) = "hzs" Then
                ' Strings.Right returns the whole string when it is shorter than three characters.
                ZmnSize = Strings.Right(s, 3)
            End If

        Next
        For i = 0 To UBound(sArrayJ)

            s = sArrayJ(i)
            ' Every line starting with "file" is processed. A later one replaces the FileName set
            ' by an earlier one.
            If Strings.Left(s, 4) = "file" Then

                ' Takes the path segment ending in "jww" that contains a dot, and keeps the part
                ' before the first dot. Example: "file C:\work\A-101.jww" gives "A-101". A bare
                ' "jww" segment is skipped.
                Dim values As String() = Split(s, "\")
                ' Splitting on "\" gives each folder name and the file name as separate segments.
                For Each sidx As String In values
                    If sidx <> "jww" Then
                        ' LCase makes the extension test ignore case, so "A-101.JWW" also matches.
                        ' The dot test skips a folder name that merely ends in those letters.
                        If LCase(Strings.Right(sidx, 3)) = "jww" And sidx.IndexOf(".") > -1 Then
                            ' Cuts at the first dot, so "A.B.jww" gives "A". When several segments
                            ' match, the last one wins.
                            FileName = Strings.Left(sidx, sidx.IndexOf("."))
                        End If
                    End If
                Next sidx
                ' Runs only when a name was found. FileName is the value Button1_Click puts into
                ' Form2's first text box.
                If FileName <> "" Then
                    ' With four or more digits configured, that many leading characters are always
                    ' removed. Example: 4 turns "1234Plan" into "Plan". With fewer than four, they
                    ' are removed only when the name starts with a digit. Remove throws
                    ' ArgumentOutOfRangeException when the name is shorter than the count.
                    If GetiKetaNum >= 4 Then

                        If GetiKetaNum = 0 Then

                        Else
                            FileName = FileName.Remove(0, GetiKetaNum)

                        End If

                    Else

                        ' Example: with 2 digits configured, "12-A" becomes "-A", while "AB-1"
                        ' stays whole because its first character is not a digit.
                        If IsNumeric(Strings.Left(FileName, 1)) = True Then
                            If GetiKetaNum <> 0 Then
                                FileName = FileName.Remove(0, GetiKetaNum)
                            End If
                        End If

                    End If
                    ' Strips one leading half-width or full-width space or underscore left after
                    ' the digits. Example: 3 digits turn "123_Plan" into "_Plan", and then into
                    ' "Plan". Only one character is removed.
                    If Strings.Left(FileName, 1) = " " Or Strings.Left(FileName, 1) = "　" Or Strings.Left(FileName, 1) = "_" Or Strings.Left(FileName, 1) = "＿" Then
                        ' Example: "_Plan" becomes "Plan", but "__Plan" becomes "_Plan".
                        FileName = FileName.Remove(0, 1)
                    End If
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves the checkbox state, resolves the group index from the text box or the registered
    ''' group, and splits hs into 16 scales. It then compares iScale with 1 over that group's scale,
    ''' prefills Form2 and shows it. On OK it copies the name and scale text into fields and calls
    ''' ZumenwakuMain. The check-and-dialog flow appears twice, once for each group mode.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Index from 0 to 15 into the hs scales, taken from the group's hex digit.
        Dim iLayerG As Integer
        ' One slot per group, filled in order from LayerSep.
        Dim sArrayG_Scl(15) As Double

        If CheckBox1.Checked Then
            ' ZumenwakuMain reads DefaultGY to choose which lg and ly values to write, and whether
            ' to rewrite the lg and ly lines inside the block.
            DefaultGY = 1
        Else
            DefaultGY = 0
        End If
        ' The checkbox state is saved before any validation. The choice persists even if the user
        ' later answers No or cancels Form2.
        ReDim sArrayD4(0)
        ' Writes "1" or "0" as a single line. Form1_Load reads it next time to restore the
        ' checkbox.
        sArrayD4(0) = DefaultGY.ToString
        System.IO.File.WriteAllLines(sFilePathD4, sArrayD4, System.Text.Encoding.Default)
        ' With the registered setting, sCngLayerG and sCngLayerY are left as they were, and
        ' ZumenwakuMain writes sTrkG and sTrkY instead.
        If DefaultGY = 0 Then
            ' An empty box is not an error. It falls back to the current group and shows a notice.
            If TextBox1.Text = "" Then
                MessageBox.Show("描画グループは現グループとします。", "注意")
                sCngLayerG = sLayerG
            ElseIf TextBox1.Text = "0" Or TextBox1.Text = "1" Or TextBox1.Text = "2" Or TextBox1.Text = "3" Or TextBox1.Text = "4" Or TextBox1.Text = "5" Or TextBox1.Text = "6" Or TextBox1.Text = "7" Or TextBox1.Text = "8" Or TextBox1.Text = "9" Or TextBox1.Text.ToUpper = "A" Or TextBox1.Text.ToUpper = "B" Or TextBox1.Text.ToUpper = "C" Or TextBox1.Text.ToUpper = "D" Or TextBox1.Text.ToUpper = "E" Or TextBox1.Text.ToUpper = "F" Then
                ' The accepted text is exactly one hex digit in either case. Lower-case letters
                ' are kept as typed, so "a" produces the line "lga".
                sCngLayerG = TextBox1.Text
            Else
                ' Anything else, such as "10" or "G", falls back to the current group with the
                ' same notice.
                MessageBox.Show("描画グループは現グループとします。", "注意")
                sCngLayerG = sLayerG
            End If

            ' The layer box follows the same three-way rule as the group box.
            If TextBox2.Text = "" Then
                MessageBox.Show("描画レイヤーは現レイヤーとします。", "注意")
                sCngLayerY = sLayerY
            ElseIf TextBox2.Text = "0" Or TextBox2.Text = "1" Or TextBox2.Text = "2" Or TextBox2.Text = "3" Or TextBox2.Text = "4" Or TextBox2.Text = "5" Or TextBox2.Text = "6" Or TextBox2.Text = "7" Or TextBox2.Text = "8" Or TextBox2.Text = "9" Or TextBox2.Text.ToUpper = "A" Or TextBox2.Text.ToUpper = "B" Or TextBox2.Text.ToUpper = "C" Or TextBox2.Text.ToUpper = "D" Or TextBox2.Text.ToUpper = "E" Or TextBox2.Text.ToUpper = "F" Then
                ' The typed layer is kept as typed, so "b" produces "lyb".
                sCngLayerY = TextBox2.Text
            Else
                ' Input that is not a single hex digit falls back to the current layer.
                MessageBox.Show("描画レイヤーは現レイヤーとします。", "注意")
                sCngLayerY = sLayerY
            End If
            ' Letters map to 10-15 so that the group indexes the 16-entry scale array as a hex
            ' digit. Example: "B" gives 11.
            If sCngLayerG = "a" Or sCngLayerG = "A" Then
                iLayerG = 10
            ElseIf sCngLayerG = "b" Or sCngLayerG = "B" Then
                iLayerG = 11
            ElseIf sCngLayerG = "c" Or sCngLayerG = "C" Then
                iLayerG = 12
            ElseIf sCngLayerG = "d" Or sCngLayerG = "D" Then
                iLayerG = 13
            ElseIf sCngLayerG = "e" Or sCngLayerG = "E" Then
                iLayerG = 14
            ElseIf sCngLayerG = "f" Or sCngLayerG = "F" Then
                iLayerG = 15
            Else
                ' Digits give their own value. A current group read from the file that is not a
                ' hex digit gives Val 0, which selects entry 0.
                iLayerG = Val(sCngLayerG)
            End If
        End If
        ' Val reads each hs value as a number. Non-numeric text gives 0, which then reaches the
        ' 1/x in the scale check.
        Dim iCount As Integer = 0
        For Each sidx As String In LayerSep(sLayerScale)
            ' Val reads leading digits and stops at the first other character. "100" gives 100, "
            ' 1" gives 1 and "1/2" gives 1.
            sArrayG_Scl(iCount) = Val(sidx)
            iCount = iCount + 1
        Next

        ' Registered-group mode: the text boxes are ignored and the group comes from the settings
        ' file.
        If DefaultGY = 1 Then

            ' Same letter-to-index mapping as above, applied to the registered group from the
            ' settings file.
            If sTrkG = "a" Or sTrkG = "A" Then
                iLayerG = 10
            ElseIf sTrkG = "b" Or sTrkG = "B" Then
                iLayerG = 11
            ElseIf sTrkG = "c" Or sTrkG = "C" Then
                iLayerG = 12
            ElseIf sTrkG = "d" Or sTrkG = "D" Then
                iLayerG = 13
            ElseIf sTrkG = "e" Or sTrkG = "E" Then
                iLayerG = 14
            ElseIf sTrkG = "f" Or sTrkG = "F" Then
                iLayerG = 15
            Else
                ' Digits and any other text go through Val, so "7" gives 7.
                iLayerG = Val(sTrkG)
            End If

            ' The check passes when iScale lies within 0.0001 of 1/scale. Example: iScale 0.01
            ' with group scale 100 passes, and iScale 0.02 or 0.005 fails. A group scale of 0
            ' makes 1/0 positive infinity in Double arithmetic, so the check fails.
            If Math.Abs(iScale - 1 / sArrayG_Scl(iLayerG)) < 0.0001 Then

                ' Group scale from hs, used to build the proposed "1/x" text.
                Dim iScaleTmp As Double
                ' The proposed scale is taken from the chosen group's entry of the hs values.
                ' Example: with "hs 50 100 ..." the dialog offers 1/100 for group 1.
                iScaleTmp = sArrayG_Scl(iLayerG)

                ' Types A1 and A2 fill only the second box. The third box keeps any earlier text,
                ' because NewForm2 is reused.
                If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then

                    ' Double.ToString uses the current culture, so 100 gives "1/100" and 12.5
                    ' gives "1/12.5" with that culture's decimal mark.
                    NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

                ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then

                    ' For types 2 and 3, a ZmnSize of "594" or "297" doubles the proposed scale.
                    ' Example: 100 gives "1/200".
                    If ZmnSize = "594" Or ZmnSize = "297" Then

                        ' Example: group scale 100 with ZmnSize "297" proposes "1/200".
                        NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

                    Else
                        ' Any other size keeps the group's own scale, so 100 proposes "1/100".
                        NewForm2.TextBox3.Text = "1/" & iScaleTmp.ToString

                    End If
                ElseIf GetiSclTyp = YOUSHI.Non Then

                    ' Type Non uses the second box, like A1 and A2.
                    NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

                ElseIf (GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4) Then
                    ' Types 4 and 5 propose both scales, with the second one always doubled.
                    NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString
                    NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

                End If

                ' Prefills the name with the file name worked out in Form1_Load. The user may edit
                ' it before pressing OK.
                NewForm2.TextBox1.Text = FileName
                ' ShowDialog blocks until Form2 closes. The flg value read below shows how it was
                ' closed.
                NewForm2.ShowDialog()


                ' Only flg = 1 collects the dialog values and writes the file. Any other value
                ' closes the form without writing.
                If NewForm2.flg = 1 Then

                    ' The edited name is taken as typed. ZumenwakuMain writes it after the first
                    ' quote of matching ch lines.
                    ZmnName = NewForm2.TextBox1.Text

                    ' Each scale type reads only the text boxes it filled. The other scale string
                    ' keeps whatever value it had before.
                    If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then
                        ' Only the box this type filled is read. The other scale field keeps its
                        ' previous value.
                        A1_2_Scl = NewForm2.TextBox2.Text
                    ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then
                        A3_4_Scl = NewForm2.TextBox3.Text
                    ElseIf GetiSclTyp = YOUSHI.Non Then
                        A1_2_Scl = NewForm2.TextBox2.Text
                    ElseIf GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4 Then
                        A1_2_Scl = NewForm2.TextBox2.Text
                        A3_4_Scl = NewForm2.TextBox3.Text

                    End If

                    ' Runs only after the fields above are set, because ZumenwakuMain reads
                    ' ZmnName, A1_2_Scl, A3_4_Scl and DefaultGY.
                    ZumenwakuMain()
                Else
                    If NewForm2.flg = 0 Then
                    End If
                End If
                ' The form closes after the dialog whether or not the file was written.
                Close()


            Else
                ' Answering No returns without closing, so the user can change the group and press
                ' OK again.
                If MessageBox.Show("登録図枠と縮尺が異なりますが宜しいですか？", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    ' After Yes, the proposal still uses the group's own hs value, not iScale.
                    ' Example: iScale 0.01 with group scale 50 proposes "1/50".
                    Dim iScaleTmp As Double
                    iScaleTmp = sArrayG_Scl(iLayerG)

                    ' Same text-box filling by scale type as in the matching case above.
                    If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then

                        NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

                    ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then

                        If ZmnSize = "594" Or ZmnSize = "297" Then

                            NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

                        Else
                            NewForm2.TextBox3.Text = "1/" & iScaleTmp.ToString

                        End If
                    ElseIf GetiSclTyp = YOUSHI.Non Then

                        NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

                    ElseIf (GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4) Then
                        NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString
                        NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

                    End If

                    ' The file name is prefilled again, so any earlier edit in Form2 is replaced.
                    NewForm2.TextBox1.Text = FileName
                    ' The dialog is shown only after the user accepts the mismatch.
                    NewForm2.ShowDialog()


                    If NewForm2.flg = 1 Then

                        ' Name and scale texts are collected exactly as in the matching case.
                        ZmnName = NewForm2.TextBox1.Text

                        If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then
                            A1_2_Scl = NewForm2.TextBox2.Text
                        ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then
                            A3_4_Scl = NewForm2.TextBox3.Text
                        ElseIf GetiSclTyp = YOUSHI.Non Then
                            A1_2_Scl = NewForm2.TextBox2.Text
                        ElseIf GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4 Then
                            A1_2_Scl = NewForm2.TextBox2.Text
                            A3_4_Scl = NewForm2.TextBox3.Text

                        End If

                        ' Writes the exchange file with the accepted scale text.
                        ZumenwakuMain()
                    Else
                        If NewForm2.flg = 0 Then
                        End If
                    End If
                    ' Closes after Yes whether or not the file was written. Answering No skips
                    ' this, so the dialog stays open.
                    Close()
                End If
            End If


            ' Ends the registered-group path, so the code below runs only for groups chosen by
            ' hand.
            Exit Sub
        End If

        ' Same check and dialog flow as the registered-group branch above, but iLayerG here comes
        ' from the group typed in TextBox1, or from the current group when that entry was
        ' rejected.
        If Math.Abs(iScale - 1 / sArrayG_Scl(iLayerG)) < 0.0001 Then

            ' In this mode iLayerG was set inside the hand-chosen block above, from TextBox1 or
            ' the current group.
            Dim iScaleTmp As Double
            iScaleTmp = sArrayG_Scl(iLayerG)

            ' Same text-box filling by scale type as in the registered-group branch.
            If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then

                NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

            ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then

                ' Example: group scale 50 with ZmnSize "594" proposes "1/100" in the third box.
                If ZmnSize = "594" Or ZmnSize = "297" Then

                    NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

                Else
                    NewForm2.TextBox3.Text = "1/" & iScaleTmp.ToString

                End If
            ElseIf GetiSclTyp = YOUSHI.Non Then

                NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

            ElseIf (GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4) Then
                NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString
                NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

            End If

            ' The file name from Form1_Load is prefilled. The user can change it in Form2.
            NewForm2.TextBox1.Text = FileName
            ' Modal dialog. The flg value it leaves decides whether anything is written.
            NewForm2.ShowDialog()


            If NewForm2.flg = 1 Then

                ' The drawing name typed in Form2 is kept for ZumenwakuMain.
                ZmnName = NewForm2.TextBox1.Text

                ' Each type reads back only the boxes it filled before the dialog.
                If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then
                    A1_2_Scl = NewForm2.TextBox2.Text
                ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then
                    A3_4_Scl = NewForm2.TextBox3.Text
                ElseIf GetiSclTyp = YOUSHI.Non Then
                    A1_2_Scl = NewForm2.TextBox2.Text
                ElseIf GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4 Then
                    A1_2_Scl = NewForm2.TextBox2.Text
                    A3_4_Scl = NewForm2.TextBox3.Text

                End If

                ' Writes the exchange file using the hand-chosen group and layer.
                ZumenwakuMain()
            Else
                If NewForm2.flg = 0 Then
                End If
            End If
            ' Closes whether or not the file was written.
            Close()


        Else
            ' Answering No leaves the dialog open with the text boxes enabled, so another group
            ' can be typed and OK pressed again.
            If MessageBox.Show("登録図枠と縮尺が異なりますが宜しいですか？", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then

                Dim iScaleTmp As Double
                ' Example: typing group "2" with hs entry 2 of 200 proposes "1/200", even though
                ' iScale points elsewhere.
                iScaleTmp = sArrayG_Scl(iLayerG)

                ' Same filling rules as above, one branch per scale type.
                If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then

                    NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

                ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then

                    If ZmnSize = "594" Or ZmnSize = "297" Then

                        NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

                    Else
                        NewForm2.TextBox3.Text = "1/" & iScaleTmp.ToString

                    End If
                ElseIf GetiSclTyp = YOUSHI.Non Then

                    NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString

                ElseIf (GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4) Then
                    NewForm2.TextBox2.Text = "1/" & iScaleTmp.ToString
                    NewForm2.TextBox3.Text = "1/" & (iScaleTmp * 2).ToString

                End If

                ' The name box is refilled from FileName each time the dialog opens.
                NewForm2.TextBox1.Text = FileName
                ' The modal dialog opens only after the mismatch is accepted.
                NewForm2.ShowDialog()


                ' Only flg 1 leads to ZumenwakuMain; any other value just closes.
                If NewForm2.flg = 1 Then

                    ' The name the user confirmed in Form2's first text box.
                    ZmnName = NewForm2.TextBox1.Text

                    If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then
                        A1_2_Scl = NewForm2.TextBox2.Text
                    ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then
                        A3_4_Scl = NewForm2.TextBox3.Text
                    ElseIf GetiSclTyp = YOUSHI.Non Then
                        A1_2_Scl = NewForm2.TextBox2.Text
                    ElseIf GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4 Then
                        A1_2_Scl = NewForm2.TextBox2.Text
                        A3_4_Scl = NewForm2.TextBox3.Text

                    End If

                    ' Writes the file with the accepted scale text.
                    ZumenwakuMain()
                Else
                    If NewForm2.flg = 0 Then
                    End If
                End If
                ' Closes the form after Yes, whether or not the file was written.
                Close()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Closes without writing any file. The checkbox state is not saved either, because that
    ''' happens only in Button1_Click.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the command exchange file. It keeps the header lines up to the first "#", appends
    ''' group, layer, colour, line-type and character lines, then appends each registered block line
    ''' with the drawing name and scale rewritten, and ends with "#".
    ''' </summary>
    Public Sub ZumenwakuMain()

        Dim i As Integer
        Dim j As Integer
        Dim LastNum As Integer
        Dim sArrayG_Scl(15) As Double
        ' Holds the line being worked on: first the header lines, then each block line as it is
        ' rewritten and appended.
        Dim Separator As String
        ' This local hides the field of the same name, so the rewrites below do not change the
        ' field.
        Dim CndName As String
        ' Set to 1 when any rewritten scale label sits below the position limit. It stays 0
        ' otherwise and triggers the scale warning at the end.
        Dim A1_4_SclFlg As Integer
        ' Five slots for the StrngSep fields of the current ch line.
        Dim Fields(4) As String
        ' Index of the first "#" line after the shift. It stays 0 when there is none.
        Dim iUmekomi As Integer
        Dim sArrayJ() As String
        ' Read again so that the output starts from the file as it is on disk now, not from Load's
        ' copy.
        sArrayJ = File.ReadAllLines(sFilePathJ, System.Text.Encoding.Default)
        LastNum = UBound(sArrayJ)
        ' Shifts every line down by one and trims the end, which drops the first line of the file.
        ' Example: [L0, L1, "#", ...] becomes [L1, "#", ...]. The file must have at least one
        ' line, because ReDim to an upper bound below -1 throws.
        For i = 0 To LastNum - 1

            ' The shift runs from the top down, so each line is copied before its slot is
            ' overwritten.
            sArrayJ(i) = sArrayJ(i + 1)

        Next
        ' Drops the now-duplicated last slot. Example: upper bound 4 becomes 3.
        ReDim Preserve sArrayJ(LastNum - 1)

        iUmekomi = 0
        ' Upper bound after the first line was dropped.
        LastNum = UBound(sArrayJ)
        For i = 0 To LastNum

            ' Left(…, 1) of an empty line is "", so blank lines never count as the "#" line.
            Separator = sArrayJ(i)
            If Strings.Left(Separator, 1) = "#" Then
                iUmekomi = i
                Exit For
            End If
        Next


        ' Keeps the lines up to and including the first "#" line. The "#" line sits in the last
        ' slot and is overwritten by the lg line below, and the closing "#" is written again at
        ' the end. With no "#" line the index stays 0, so only the first remaining line survives,
        ' and the lg line overwrites it.
        ReDim Preserve sArrayJ(iUmekomi)
        ' DefaultGY is the value Button1_Click just saved.
        If DefaultGY = 0 Then
            LastNum = UBound(sArrayJ)
            ' Each append writes into the last slot and then grows the array by one. The last slot
            ' is therefore always an empty spare, which the next write fills and which the final
            ' "#" fills at the end.
            sArrayJ(LastNum) = "lg" & sCngLayerG
            ' Grows the array so the next append has an empty slot.
            ReDim Preserve sArrayJ(LastNum + 1)
            LastNum = UBound(sArrayJ)
            ' Example: hand-chosen layer "5" produces "ly5".
            sArrayJ(LastNum) = "ly" & sCngLayerY
            ReDim Preserve sArrayJ(LastNum + 1)
        Else
            LastNum = UBound(sArrayJ)
            ' The registered group and layer from the settings file are used, not the current
            ' ones.
            sArrayJ(LastNum) = "lg" & sTrkG
            ' Example: sTrkG "3" produces "lg3".
            ReDim Preserve sArrayJ(LastNum + 1)
            LastNum = UBound(sArrayJ)
            ' Registered layer written after the registered group, in the same order as the
            ' hand-chosen case.
            sArrayJ(LastNum) = "ly" & sTrkY
            ReDim Preserve sArrayJ(LastNum + 1)
        End If
        LastNum = UBound(sArrayJ)
        ' Written in both modes. Example: sTrkLc "2" produces "lc2".
        sArrayJ(LastNum) = "lc" & sTrkLc
        ReDim Preserve sArrayJ(LastNum + 1)
        LastNum = UBound(sArrayJ)
        ' Line-type setting from the settings file, appended after lc.
        sArrayJ(LastNum) = "lt" & sTrkLt
        ReDim Preserve sArrayJ(LastNum + 1)
        LastNum = UBound(sArrayJ)
        ' The last setting line before the copied block.
        sArrayJ(LastNum) = "cn" & sTrkCn
        ReDim Preserve sArrayJ(LastNum + 1)

        ' The registered block is read again from disk, so MLastNum matches the file as it is now.
        sArrayD = File.ReadAllLines(sFilePathD, System.Text.Encoding.Default)
        ' An upper bound of 0 means the file has a single line.
        Dim MLastNum As Integer = UBound(sArrayD)

        ' A block file with fewer than two lines is treated as no block registered.
        If MLastNum < 1 Then
            ' Application.Exit ends the whole program. The WriteAllLines at the end is skipped, so
            ' the exchange file stays unchanged.
            MessageBox.Show("図面枠が登録されていません。" & vbCrLf & "作業を中止します。",
                   "エラー",
                   MessageBoxButtons.OK,
                   MessageBoxIcon.Error)
            Application.Exit()
            Exit Sub
        End If

        ' Set to 1 when a ch line with the registered name passes the position test. It stays 0
        ' otherwise and triggers the name warning.
        Dim A1_4_ZmnNameFlg As Integer
        A1_4_ZmnNameFlg = 0
        ' Both flags start at 0 for each call.
        A1_4_SclFlg = 0
        ' Copies every block line in order, from index 0 to MLastNum, rewriting some on the way.
        For i = 0 To MLastNum

            ' Each block line starts as read and may be changed by the tests below before it is
            ' appended.
            Separator = sArrayD(i)

            ' With group and layer chosen by hand, every lg and ly line inside the registered
            ' block is rewritten too, so the whole block draws on the chosen group and layer. With
            ' the registered setting, the block's own lg and ly lines are kept.
            If DefaultGY = 0 Then

                ' Example: with group A chosen by hand, the block line "lg5" becomes "lgA".
                If Strings.Left(Separator, 2) = "lg" Then
                    Separator = "lg" & sCngLayerG
                End If

                ' Example: with layer 2 chosen by hand, the block line "ly0" becomes "ly2".
                If Strings.Left(Separator, 2) = "ly" Then
                    Separator = "ly" & sCngLayerY
                End If

            End If

            ' Name replacement runs only when a registered name exists. When GetZmnName is empty,
            ' A1_4_ZmnNameFlg stays 0 and the name warning at the end always appears.
            If GetZmnName <> "" AndAlso Strings.Left(Separator, 2) = "ch" Then

                ' Counts the StrngSep fields into the five Fields slots.
                j = 0

                ' StrngSep throws on a ch line with fewer than five spaces.
                For Each sidx As String In StrngSep(Separator)
                    Fields(j) = sidx
                    j = j + 1
                Next

                ' An exact match on the quoted text, after removing quotes and surrounding blanks.
                ' In this branch the flag is set only if the line also passes the position test.
                If Fields(4).Replace("""", "").Trim = GetZmnName.Trim Then
                    ' The quote marks where the line's text begins.
                    CndName = """"

                    ' Keeps everything up to and including the first quote, then appends the new
                    ' name. Example: "ch 10 20 3 0 "OLD" becomes "ch 10 20 3 0 "NewName". A line
                    ' with no quote gives Left(s, 0), so the line becomes the bare name.
                    Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & ZmnName

                    ' VB converts the string field and ZmnSize to Double here. Example: ZmnSize
                    ' "420" with iScale 0.02 gives 420 / 0.02 / 6 = 3500, so a field of "3000"
                    ' sets the flag and "4000" does not.
                    If Fields(1) < ZmnSize / iScale / 6 Then A1_4_ZmnNameFlg = 1

                ElseIf Regex.IsMatch(Separator, Regex.Escape(GetZmnName)) Then

                    ' The registered name is found anywhere in the line, as plain text. In this
                    ' branch the flag ends up 1 regardless of the position test.
                    CndName = """"
                    ' Example: registered name "Plan" inside "ch 5 8 3 0 "Plan-2" gives "ch 5 8 3
                    ' 0 "" followed by ZmnName, so "-2" is dropped too.
                    Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & ZmnName
                    If Fields(1) < ZmnSize / iScale / 6 Then A1_4_ZmnNameFlg = 1

                    ' In this branch the flag is set unconditionally, whatever the position test
                    ' gave.
                    A1_4_ZmnNameFlg = 1

                End If
            End If

            ' Gives Fields five fresh slots on every line, ready for the StrngSep results of the
            ' scale branches below.
            ReDim Fields(4)

            ' Types A1 and A2 rewrite scale labels with A1_2_Scl.
            If GetiSclTyp = YOUSHI.A1 Or GetiSclTyp = YOUSHI.A2 Then

                ' Only ch lines are examined for scale labels.
                If Strings.Left(Separator, 2) = "ch" Then

                    ' These regex patterns are plain text, so "A1" also matches inside "A10".
                    ' Half-width and full-width tags both count.
                    If Regex.IsMatch(Separator, "A1") = True Or Regex.IsMatch(Separator, "Ａ１") = True Or Regex.IsMatch(Separator, "A2") = True Or Regex.IsMatch(Separator, "Ａ２") = True Then

                        ' The line must contain exactly one "1/". IndexOf and LastIndexOf agree
                        ' only then, so only one ratio is ever rewritten per line.
                        If Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") Then

                            ' The ratio is located by the first "/" on the line.
                            CndName = "/"

                            ' The closing ")" is put back only when the line ends with it, has no
                            ' "0(" or "0 (", and the parenthesis does not close an "A1)" or "A2)"
                            ' tag. Example: "A2 (1/50)" becomes "A2 (1/100)". Lines that fail
                            ' these tests go to the last branch, which drops everything after the
                            ' old ratio, parenthesis included.
                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                ' The cut falls one character before the first "/", which drops
                                ' the "1" of the old ratio, and A1_2_Scl then supplies its own
                                ' "1/". Example: "ch 0 0 3 0 "A1 1/50" becomes "ch 0 0 3 0 "A1 "
                                ' plus "1/100". The replacement text must therefore begin with
                                ' "1/".
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                ' Full-width variant that keeps the closing "）". Example:
                                ' "Ａ２（1/50）" becomes "Ａ２（" plus "1/100" plus "）".
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                ' Example: "A1 1/50 (ref)" contains "0 (", so it becomes "A1
                                ' 1/100" and the trailing " (ref)" is lost.
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            ' The rewritten line is split again so that the position test reads
                            ' its second field. Only text after the quote changed, so that field
                            ' keeps its old value.
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            ' Sets the flag when the line's second field is below ZmnSize / iScale
                            ' / 6. Example: ZmnSize "594" and iScale 0.01 give 594 / 0.01 / 6 =
                            ' 9900, so a line at 5000 counts and one at 12000 does not. One
                            ' qualifying line is enough.
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１／") > -1 And Separator.IndexOf("１／") = Separator.LastIndexOf("１／") Then

                            ' The full-width slash marks the ratio.
                            CndName = "／"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                ' Example: "A1 (１／50)" becomes "A1 (1/100)".
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                            ' The first ":" on the line sets the cut point.
                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                ' Here the cut falls after the colon and keeps it. Example:
                                ' "A1:50" becomes "A1:" plus "1/100", which gives "A1:1/100".
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                ' Keeps the colon and the full-width "）". Example: "（A1:50）"
                                ' becomes "（A1:" plus A1_2_Scl plus "）".
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                ' Everything after the colon is replaced, so "A1:50" becomes
                                ' "A1:1/100".
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                            ' The full-width colon sets the cut point.
                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ１:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                            ' The half-width colon after the full-width tag sets the cut point.
                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ１：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                            ' The full-width colon after the full-width tag sets the cut point.
                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                            ' The first ":" sets the cut point, one character before it.
                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１:") > -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                            ' The half-width colon sets the cut point.
                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１：") > -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        End If

                    ElseIf Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") Then

                        CndName = "/"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１／") > -1 And Separator.IndexOf("１／") = Separator.LastIndexOf("１／") Then

                        CndName = "／"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１:") > -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１：") > -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("図示") > -1 Then

                        CndName = "示"
                        ' The closing-parenthesis checks do not apply here, so anything after the
                        ' marker is lost.
                        Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl

                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    End If

                End If

            ElseIf GetiSclTyp = YOUSHI.A3 Or GetiSclTyp = YOUSHI.A4 Then

                If Strings.Left(Separator, 2) = "ch" Then

                    ' Plain substring tests again, so "A3" also matches inside "A30".
                    If Regex.IsMatch(Separator, "A3") = True Or Regex.IsMatch(Separator, "Ａ３") = True Or Regex.IsMatch(Separator, "A4") = True Or Regex.IsMatch(Separator, "Ａ４") = True Then

                        If Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") Then

                            CndName = "/"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                ' Example: "A3 (1/50)" with A3_4_Scl "1/200" becomes "A3 (1/200)".
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            ' The same position limit and the same shared flag as for A1 and A2.
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１／") > -1 And Separator.IndexOf("１／") = Separator.LastIndexOf("１／") Then

                            CndName = "／"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A3:") > -1 And Separator.IndexOf("3:") = Separator.LastIndexOf("3:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A3：") > -1 And Separator.IndexOf("3：") = Separator.LastIndexOf("3：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ３:") > -1 And Separator.IndexOf("Ａ３:") = Separator.LastIndexOf("Ａ３:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ３：") > -1 And Separator.IndexOf("Ａ３：") = Separator.LastIndexOf("Ａ３：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１:") > -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１：") > -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        End If

                    ElseIf Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") Then

                        CndName = "/"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１／") > -1 And Separator.IndexOf("１／") = Separator.LastIndexOf("１／") Then

                        CndName = "／"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１:") > -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１：") > -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("図示") > -1 Then

                        CndName = "示"
                        Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    End If

                End If

            ElseIf GetiSclTyp = YOUSHI.Non Then
                ' SCALE=1/100
                'ch"(A1)　縮尺　"1/100
                If Strings.Left(Separator, 2) = "ch" Then

                    ' Type Non needs no A-size tag. Any ch line with a single "1/" is rewritten
                    ' with A1_2_Scl.
                    If Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") Then

                        CndName = "/"

                        ' Without the tag tests, a line ending in ")" keeps it. Example: "(1/50)"
                        ' becomes "(1/100)".
                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１／") > -1 And Separator.IndexOf("１／") = Separator.LastIndexOf("１／") Then

                        CndName = "／"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("A1:") = -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１:") > -1 And Separator.IndexOf("Ａ１:") = -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("A1：") = -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("１：") > -1 And Separator.IndexOf("Ａ１：") = -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("図示") > -1 Then

                        CndName = "示"
                        Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    End If

                End If

            ElseIf GetiSclTyp = YOUSHI.A1A3 Or GetiSclTyp = YOUSHI.A2A4 Then

                ' Types 4 and 5 fill both scales: A1_2_Scl for A1/A2 lines, and A3_4_Scl for A3/A4
                ' lines and for lines whose text starts with "1".
                If Strings.Left(Separator, 2) = "ch" Then

                    ' First pass: lines tagged A1 or A2 receive A1_2_Scl.
                    If Regex.IsMatch(Separator, "A1") = True Or Regex.IsMatch(Separator, "Ａ１") = True Or Regex.IsMatch(Separator, "A2") = True Or Regex.IsMatch(Separator, "Ａ２") = True Then

                        ' Same single-"1/" rule as for types A1 and A2.
                        If Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") Then

                            CndName = "/"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１／") > -1 And Separator.IndexOf("１／") = Separator.LastIndexOf("１／") Then

                            CndName = "／"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ１:") > -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ１：") > -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１:") > -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１：") > -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("図示") > -1 Then

                            CndName = "示"
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        End If

                    ElseIf Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") And Separator.IndexOf("(") > -1 Then

                        CndName = "/"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") And Separator.IndexOf("（") > -1 Then

                        CndName = "/"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf(":") > -1 And Separator.IndexOf("A1:") = -1 And Separator.IndexOf("Ａ１:") = -1 And Separator.IndexOf(":") = Separator.LastIndexOf(":") And Separator.IndexOf("(") > -1 Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf(":") > -1 And Separator.IndexOf("A1:") = -1 And Separator.IndexOf("Ａ１:") = -1 And Separator.IndexOf(":") = Separator.LastIndexOf(":") And Separator.IndexOf("（") > -1 Then

                        CndName = ":"

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("：") > -1 And Separator.IndexOf("A1：") = -1 And Separator.IndexOf("Ａ１：") = -1 And Separator.IndexOf("：") = Separator.LastIndexOf("：") And Separator.IndexOf("(") > -1 Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("：") > -1 And Separator.IndexOf("A1：") = -1 And Separator.IndexOf("Ａ１：") = -1 And Separator.IndexOf("：") = Separator.LastIndexOf("：") And Separator.IndexOf("（") > -1 Then

                        CndName = "："

                        If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A1)" And Strings.Right(Separator, 3) <> "A2)" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & ")"
                        ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ１）" And Strings.Right(Separator, 3) <> "Ａ２）" Then
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl & "）"
                        Else
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A1_2_Scl
                        End If
                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") And Strings.Left(Separator.Remove(0, Separator.IndexOf("""") + 1), 1) = "1" Then

                        ' Handles lines whose text starts with "1" right after the first quote,
                        ' and gives them A3_4_Scl. Example: ""1/50" is cut to the quote, which
                        ' gives ""1/200" when A3_4_Scl is "1/200". A line without a quote has
                        ' IndexOf -1, so Remove(0, 0) leaves it starting with "c" and this branch
                        ' cannot match.
                        CndName = "/"

                        ' No parenthesis handling here, so anything after the old ratio is
                        ' dropped.
                        Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl

                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") And Strings.Left(Separator.Remove(0, Separator.IndexOf("""") + 1), 1) = "1" Then

                        CndName = ":"

                        Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl

                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") And Strings.Left(Separator.Remove(0, Separator.IndexOf("""") + 1), 1) = "1" Then

                        CndName = "："

                        Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl

                        Dim i3 As Integer = 0
                        For Each sidx As String In StrngSep(Separator)
                            Fields(i3) = sidx
                            i3 = i3 + 1
                        Next
                        If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                    End If

                    ' This second test runs on the line as already rewritten by the A1/A2 section
                    ' above. A line that names both A1/A2 and A3/A4 therefore passes through both
                    ' rewrites.
                    If Regex.IsMatch(Separator, "A3") = True Or Regex.IsMatch(Separator, "Ａ３") = True Or Regex.IsMatch(Separator, "A4") = True Or Regex.IsMatch(Separator, "Ａ４") = True Then

                        ' Second pass for A3/A4-tagged lines, applying the same patterns with
                        ' A3_4_Scl.
                        If Separator.IndexOf("1/") > -1 And Separator.IndexOf("1/") = Separator.LastIndexOf("1/") Then

                            CndName = "/"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１／") > -1 And Separator.IndexOf("１／") = Separator.LastIndexOf("１／") Then

                            CndName = "／"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A3:") > -1 And Separator.IndexOf("3:") = Separator.LastIndexOf("3:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("A3：") > -1 And Separator.IndexOf("3：") = Separator.LastIndexOf("3：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ３:") > -1 And Separator.IndexOf("３:") = Separator.LastIndexOf("３:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("Ａ３：") > -1 And Separator.IndexOf("３：") = Separator.LastIndexOf("３：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) + 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1:") > -1 And Separator.IndexOf("1:") = Separator.LastIndexOf("1:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１:") > -1 And Separator.IndexOf("１:") = Separator.LastIndexOf("１:") Then

                            CndName = ":"

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("1：") > -1 And Separator.IndexOf("1：") = Separator.LastIndexOf("1：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("１：") > -1 And Separator.IndexOf("１：") = Separator.LastIndexOf("１：") Then

                            CndName = "："

                            If Separator.IndexOf("0(") = -1 And Separator.IndexOf("0 (") = -1 And Strings.Right(Separator, 1) = ")" And Strings.Right(Separator, 3) <> "A3)" And Strings.Right(Separator, 3) <> "A4)" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & ")"
                            ElseIf Separator.IndexOf("0（") = -1 And Strings.Right(Separator, 1) = "）" And Strings.Right(Separator, 3) <> "Ａ３）" And Strings.Right(Separator, 3) <> "Ａ４）" Then
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl & "）"
                            Else
                                Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            End If
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        ElseIf Separator.IndexOf("図示") > -1 Then

                            CndName = "示"
                            Separator = Strings.Left(Separator, Separator.IndexOf(CndName) - 1) & A3_4_Scl
                            Dim i3 As Integer = 0
                            For Each sidx As String In StrngSep(Separator)
                                Fields(i3) = sidx
                                i3 = i3 + 1
                            Next
                            If Fields(1) < ZmnSize / iScale / 6 Then A1_4_SclFlg = 1

                        End If

                    End If

                End If

            End If

            ' Every block line is appended, rewritten or not, into the spare last slot.
            LastNum = UBound(sArrayJ)
            sArrayJ(LastNum) = Separator
            ' Keeps one empty spare slot for the next line or for the closing "#".
            ReDim Preserve sArrayJ(LastNum + 1)
        Next
        ' Each warning appears when no line set its flag during the loop. The file is still
        ' written either way.
        If A1_4_ZmnNameFlg = 0 Then
            ' Name warning shown when no ch line set the name flag.
            MessageBox.Show("図面名称の記載について確認が必要です。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        If A1_4_SclFlg = 0 Then
            ' Scale warning shown when no rewritten scale label passed the position test.
            MessageBox.Show("縮尺の記載については確認が必要です。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' Fills the spare last slot, closing the block with the "#" line that was overwritten near
        ' the top.
        LastNum = UBound(sArrayJ)
        sArrayJ(LastNum) = "#"

        ' Encoding.Default is the system ANSI code page on .NET Framework. Every read and write of
        ' these files uses it, so the text goes back in the encoding it was read in.
        System.IO.File.WriteAllLines(sFilePathJ, sArrayJ, System.Text.Encoding.Default)

    End Sub
    ''' <summary>
    ''' Shrinks the three shared arrays to a single empty slot each.
    ''' </summary>
    Private Sub Purge()
        ' ReDim without Preserve drops the old contents of each array.
        ReDim sArrayD(0)
        ReDim sArrayD2(0)
        ReDim sArrayD4(0)
    End Sub


    ''' <summary>
    ''' The text boxes are disabled while the registered group is used, because Button1_Click
    ''' ignores them in that case.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            ' The boxes are locked while the registered group and layer are used.
            TextBox1.Enabled = False
            TextBox2.Enabled = False
        Else
            ' Unlocking lets the user type a group and layer that Button1_Click will read.
            TextBox1.Enabled = True
            TextBox2.Enabled = True

        End If
    End Sub
End Class
