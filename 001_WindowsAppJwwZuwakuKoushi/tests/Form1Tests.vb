''' <summary>
''' Drives the real Form1 as the program starts it: the data files lie in a folder of the test's
''' own, Show runs Form1_Load, the buttons are pressed with PerformClick and the message boxes
''' are answered by Dialogs.
''' </summary>
Public Class Form1Tests
    Inherits FormTest

    ''' <summary>
    ''' Sixteen scale entries, one for each group, all equal, so the choice of group cannot change
    ''' the scale read here; GroupLetterPicksItsOwnScale writes a line of its own.
    ''' </summary>
    Private Const Scales As String = "hs 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100"
    ''' <summary>
    ''' The header runs up to "#", and the data follow: a name text, an A3 ratio text and one line.
    ''' The Cancel test expects the file to equal this array unchanged.
    ''' </summary>
    Private Shared ReadOnly Drawing As String() = {"hq", "file C:\jww\101平面図.jww", Scales, "hzs 420", "lg1", "ly5", "#",
        "ch 1000 300 350 0 ""1階平面図", "ch 20000 300 350 0 ""A3 1/200", " 0 0 1000 1000"}

    ''' <summary>
    ''' Each path points into this test's folder. Later Place calls with the same file name
    ''' overwrite the very file Hairetsu already points to, so a test changes its data without
    ''' resetting these paths.
    ''' </summary>
    Public Sub New()
        Hairetsu.sFilePathD = PlaceShipped("DATA.ini")
        Hairetsu.sFilePathD2 = PlaceShipped("DATA2.ini")
        Hairetsu.sFilePathJ = Place("jwc_temp.txt", Drawing)
    End Sub

    ''' <summary>DATA2.ini with the shipped group, layer, colour, line type and text kind.</summary>
    Private Sub Settings(type As Integer, digits As Integer, name As String, scale As String)
        ' Nine lines in order: frame type, digits to drop from the file name, registered name and
        ' registered scale, then group, layer, colour, line type and text kind.
        Place("DATA2.ini", type.ToString(), digits.ToString(), name, scale, "0", "0", "1", "1", "1")
    End Sub

    Private Function Open() As Form1
        Dim form As New Form1()
        ' The form is recorded before Show so FormTest disposes it even if Show throws. Show runs
        ' Form1_Load, whose message boxes the Dialogs timer must already be watching for.
        Shown.Add(form)
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub StartFillsNameAndScaleFromDrawing()
        Using dialogs As New Dialogs()
            Dim form = Open()
            ' The name comes from the drawing's 1階平面図 text. The last combo item is the file name
            ' 101平面図.jww without its leading 101 and its extension.
            Assert.Equal("1階平面図", form.ComboBox1.Text)
            Assert.Equal("平面図", form.ComboBox1.Items(form.ComboBox1.Items.Count - 1))
            Assert.Equal("1/200", form.TextBox2.Text)
            Assert.False(form.TextBox3.Enabled)
            Assert.Empty(dialogs.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub StartWarnsOnNoTextAndOnBlockData()
        ' The drawing has no file line, no hs line and no ch text, but has a BL line, so both
        ' warnings are expected, in this order.
        Place("jwc_temp.txt", "hq", "hzs 420", "lg1", "ly5", "#", "BL 0 0 ""block", " 0 0 1000 1000")
        Using dialogs As New Dialogs()
            Open()
            Assert.Equal({"注意: 有効な文字データがありません。", "注意: ブロック図形は読み込めません。"}, dialogs.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub StartStopsWithoutRegisteredFrame()
        ' A frame file holding only hq counts as no registered frame: one error, and the form
        ' closes itself during load.
        Place("DATA.ini", "hq")
        Using dialogs As New Dialogs()
            Dim form = Open()
            Assert.Equal("エラー: 図面枠が登録されていません。" & vbCrLf & "作業を中止します。", dialogs.Messages.Single())
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OkWritesFrameWithNameAndScale()
        Using dialogs As New Dialogs()
            Dim form = Open()
            form.Button1.PerformClick()
            Assert.Empty(dialogs.Messages)
            Assert.False(form.Visible)
        End Using
        ' The header is kept without its leading hq and without "#", followed by the lc, lt and cn
        ' lines. Then comes the frame block, carrying the name and "A1 " with TextBox2's 1/200,
        ' then hd and "#". The drawing's data lines after "#" are not kept.
        Assert.Equal({"file C:\jww\101平面図.jww", Scales, "hzs 420", "lg1", "ly5", "lc1", "lt1", "cn1",
                      "hq", "lg1", "ly5", " 0 0 42000 0", "ch 30000 1000 250 0 ""1階平面図", "ch 35000 500 250 0 ""A1 1/200",
                      "hd", "#"}, Written())
    End Sub

    <Fact>
    Public Sub OkWarnsWhenNameOrScaleNotPlaced()
        ' The registered name is empty and the frame has no A1 or A3 text, so neither can be
        ' placed. Both warnings come, and the frame's name text stays as registered.
        Settings(0, 3, "", "0.01")
        Place("DATA.ini", "hq", "lg0", "ly0", " 0 0 42000 0", "ch 30000 1000 250 0 ""図面名")
        Using dialogs As New Dialogs()
            Open().Button1.PerformClick()
            Assert.Equal({"注意: 図面名称の記載については確認が必要です。", "注意: 縮尺の記載については確認が必要です。"}, dialogs.Messages)
        End Using
        Assert.Contains("ch 30000 1000 250 0 ""図面名", Written())
    End Sub

    <Fact>
    Public Sub CancelLeavesDataFileAsItWas()
        Using New Dialogs()
            Dim form = Open()
            form.Button2.PerformClick()
            Assert.False(form.Visible)
        End Using
        Assert.Equal(Drawing, Written())
    End Sub

    <Fact>
    Public Sub StrngSepAndLayerSepSplitAfterTheTag()
        Using New Dialogs()
            Dim form = Open()
            ' The text after the fourth number keeps its leading space and quote, and its inner
            ' spaces do not split it. LayerSep likewise leaves a leading space on its 16th field.
            Assert.Equal({"10", "5", "2", "0", " ""A1 1/50 図"}, form.StrngSep("ch 10 5 2 0 ""A1 1/50 図"))
            Dim groups = form.LayerSep("hs 1 2 3 4 5 6 7 8 9 10 11 12 13 14 15 16")
            Assert.Equal({"1", "2", "15", " 16"}, {groups(0), groups(1), groups(14), groups(15)})
        End Using
    End Sub

    ''' <summary>
    ''' 101_ loses its digits and the underscore; ABC is kept with three digits to drop, while ABCD
    ''' goes with four; an upper-case .JWW extension is stripped as well.
    ''' </summary>
    <Theory>
    <InlineData("101_平面図.jww", 3, "平面図")>
    <InlineData("ABC平面図.jww", 3, "ABC平面図")>
    <InlineData("ABCD平面図.jww", 4, "平面図")>
    <InlineData("ABCD立面図.JWW", 4, "立面図")>
    Public Sub FileNameLosesDigitsAsSettingsSay(name As String, digits As Integer, expected As String)
        Settings(0, digits, "図面名", "0.01")
        ' ToArray copies the shared array, so changing the file line does not leak into other
        ' tests.
        Dim lines = Drawing.ToArray()
        lines(1) = "file C:\jww\" & name
        Place("jwc_temp.txt", lines)
        Using New Dialogs()
            Dim form = Open()
            Assert.Equal(expected, Hairetsu.FileName)
            Assert.Equal(expected, form.ComboBox1.Items(form.ComboBox1.Items.Count - 1))
        End Using
    End Sub

    ''' <summary>
    ''' Type 0 fills only the A1 box, type 2 only the A3 box, type 4 both, and type 6 puts 図示 in the
    ''' A1 box. The last three arguments follow "A1 " or "A3 " on each written text, so type 2
    ''' leaves the A3 図示 text alone while type 4 replaces it.
    ''' </summary>
    <Theory>
    <InlineData(0, True, "1/100", False, "", "1/100", "1/100", "1/100")>
    <InlineData(2, False, "", True, "1/200", "1/200", "1/200", "図示")>
    <InlineData(4, True, "1/100", True, "1/200", "1/100", "1/200", "1/200")>
    <InlineData(6, True, "図示", False, "", "図示", "図示", "図示")>
    Public Sub FrameTypeChoosesScaleBoxes(type As Integer, enabled2 As Boolean, box2 As String, enabled3 As Boolean, box3 As String,
                                          a1 As String, a3 As String, a3Shown As String)
        Settings(type, 3, "図面名", "0.01")
        Place("DATA.ini", "hq", "ch 35000 500 250 0 ""A1 1/50", "ch 35000 1000 250 0 ""A3 1/100", "ch 35000 1500 250 0 ""A3 図示")
        Place("jwc_temp.txt", "hq", Scales, "hzs 420", "lg1", "ly5", "#",
              "ch 1000 300 350 0 ""(A1) 1/100", "ch 1000 600 350 0 ""(A3) 1/200", "ch 1000 900 350 0 ""図示")
        Using New Dialogs()
            Dim form = Open()
            Assert.Equal({enabled2, box2, enabled3, box3},
                         {form.TextBox2.Enabled, form.TextBox2.Text, form.TextBox3.Enabled, form.TextBox3.Text})
            form.Button1.PerformClick()
        End Using
        Assert.Equal({"ch 35000 500 250 0 ""A1 " & a1, "ch 35000 1000 250 0 ""A3 " & a3, "ch 35000 1500 250 0 ""A3 " & a3Shown},
                     Written().Where(Function(line) line.StartsWith("ch")))
    End Sub

    ''' <summary>
    ''' Dialogs answers the scale question with the queued result, and either registered scale
    ''' raises the question. No keeps Form1 open and writes nothing; Yes writes the frame, which the
    ''' hd line shows.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.Yes, "")>
    <InlineData(DialogResult.No, "")>
    <InlineData(DialogResult.No, "0.005")>
    Public Sub ScaleQuestionDecidesWhetherToWrite(answer As DialogResult, scale As String)
        Settings(0, 3, "図面名", scale)
        Using dialogs As New Dialogs(answer)
            Dim form = Open()
            form.Button1.PerformClick()
            Assert.Equal("注意: 登録図枠と現グループレイヤの縮尺が異なります。" & vbCrLf & "作業を続けますか？", dialogs.Messages.First())
            Assert.Equal(answer = DialogResult.No, form.Visible)
        End Using
        Assert.Equal(answer = DialogResult.Yes, Written().Contains("hd"))
    End Sub

    <Fact>
    Public Sub FullWidthA3RatioTakesTheA3Scale()
        Settings(2, 3, "図面名", "0.01")
        ' The full-width one and slash in the registered A3 text are still recognised. The text is
        ' rewritten with the drawing's half-width 1/200.
        Place("DATA.ini", "hq", "ch 35000 1000 250 0 ""A3 １／100")
        Using New Dialogs()
            Open().Button1.PerformClick()
        End Using
        Assert.Contains("ch 35000 1000 250 0 ""A3 1/200", Written())
    End Sub

    <Fact>
    Public Sub GroupLetterPicksItsOwnScale()
        ' Only the twelfth entry, index 11 for group b, is 100. No message is expected, which ties
        ' the scale read to the current group b rather than to group 1's 200.
        Place("jwc_temp.txt", "hq", "hs 200 200 200 200 200 200 200 200 200 200 200 100 200 200 200 200", "hzs 420", "lgb", "lyb", "#",
              "ch 20000 300 350 0 ""A1 1/100")
        Using dialogs As New Dialogs()
            Open().Button1.PerformClick()
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Contains("lgb", Written())
    End Sub
End Class
