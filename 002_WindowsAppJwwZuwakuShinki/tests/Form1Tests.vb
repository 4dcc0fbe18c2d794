''' <summary>
''' Drives the real Form1 and Form2 as the program starts them: the data files lie in a folder of
''' the test's own, Show runs Form1_Load, the buttons are pressed with PerformClick, and Dialogs
''' answers the message boxes and hands Form2 to the test when Form1 shows it.
''' </summary>
Public Class Form1Tests
    Inherits FormTest

    Private Const Scales As String = "hs 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100"
    ''' <summary>
    ''' The drawing carries a name text but no A1 or A3 ratio text.
    ''' </summary>
    Private Shared ReadOnly Drawing As String() = {"hq", "file C:\jww\101平面図.jww", Scales, "hzs 420", "lg1", "ly5", "#",
        "ch 1000 300 350 0 ""1階平面図", " 0 0 1000 1000"}

    Public Sub New()
        Hairetsu.sFilePathD = PlaceShipped("DATA.ini")
        Hairetsu.sFilePathD2 = PlaceShipped("DATA2.ini")
        ' DATA4.ini holds the saved checkbox state, which the OK tests read back.
        Hairetsu.sFilePathD4 = PlaceShipped("DATA4.ini")
        Hairetsu.sFilePathJ = Place("jwc_temp.txt", Drawing)
    End Sub

    ''' <summary>DATA2.ini with the shipped colour, line type and text kind.</summary>
    Private Sub Settings(type As Integer, scale As String, Optional group As String = "0", Optional layer As String = "0")
        ' Digits are fixed at 3 and the name at 図面名. The frame goes on the given group and layer
        ' when the saved checkbox is checked, as CheckedBoxPlacesFrameOnRegisteredGroupAndLayer
        ' shows.
        Place("DATA2.ini", type.ToString(), "3", "図面名", scale, group, layer, "1", "1", "1")
    End Sub

    Private Function Open() As Form1
        Dim form As New Form1()
        Shown.Add(form)
        form.Show()
        Return form
    End Function

    ''' <summary>Answers Form2 with the button given, after noting what it offered.</summary>
    Private Shared Function Answer(dialogs As Dialogs, offered As List(Of String), ok As Boolean) As Dialogs
        ' OnForm runs from the Dialogs timer inside Form2's modal loop. The boxes are read before
        ' the click because Button1 and Button2 set flg and close Form2, ending its modal display.
        dialogs.OnForm = Sub(shown)
                             Dim form2 = DirectCast(shown, Form2)
                             offered.AddRange({form2.TextBox1.Text, form2.TextBox2.Text, form2.TextBox3.Text})
                             If ok Then form2.Button1.PerformClick() Else form2.Button2.PerformClick()
                         End Sub
        Return dialogs
    End Function

    ''' <summary>
    ''' Only "0" leaves the checkbox clear; "1" and an empty file both check it, and a checked box
    ''' disables both entry boxes.
    ''' </summary>
    <Theory>
    <InlineData("0", False)>
    <InlineData("1", True)>
    <InlineData("", True)>
    Public Sub StartShowsCurrentGroupLayerAndSavedCheckbox(saved As String, registered As Boolean)
        Place("DATA4.ini", saved)
        Using dialogs As New Dialogs()
            Dim form = Open()
            Assert.Equal({"1", "5"}, {form.TextBox1.Text, form.TextBox2.Text})
            Assert.Equal({registered, Not registered, Not registered}, {form.CheckBox1.Checked, form.TextBox1.Enabled, form.TextBox2.Enabled})
            ' The file name 101平面図.jww without three digits and its extension.
            Assert.Equal("平面図", Hairetsu.FileName)
            Assert.Empty(dialogs.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub CheckboxTurnsGroupAndLayerBoxesOffAndOn()
        Using New Dialogs()
            Dim form = Open()
            ' Setting Checked in code raises the same change handling as a click, switching both
            ' boxes.
            form.CheckBox1.Checked = True
            Assert.False(form.TextBox1.Enabled Or form.TextBox2.Enabled)
            form.CheckBox1.Checked = False
            Assert.True(form.TextBox1.Enabled And form.TextBox2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StartStopsWithoutRegisteredFrame()
        Place("DATA.ini", "hq")
        Using dialogs As New Dialogs()
            Dim form = Open()
            Assert.Equal("エラー: 図面枠が登録されていません。" & vbCrLf & "作業を中止します。", dialogs.Messages.Single())
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OkAndForm2OkWriteFrameOnChosenGroupAndLayer()
        Dim offered As New List(Of String)
        Using dialogs = Answer(New Dialogs(), offered, True)
            Dim form = Open()
            ' Both typed values are accepted, so no warning appears.
            form.TextBox1.Text = "2"
            form.TextBox2.Text = "A"
            form.Button1.PerformClick()
            Assert.Equal({"平面図", "1/100", ""}, offered)
            Assert.Empty(dialogs.Messages)
            Assert.False(form.Visible)
        End Using
        ' An unchecked box is saved as 0.
        Assert.Equal("0", File.ReadAllText(Hairetsu.sFilePathD4).Trim())
        ' lg2 and lyA follow the current lg1 ly5 in the header and again head the frame block. The
        ' name and A1 scale are those Form2 offered, and no hd line comes before "#".
        Assert.Equal({"file C:\jww\101平面図.jww", Scales, "hzs 420", "lg1", "ly5", "lg2", "lyA", "lc1", "lt1", "cn1",
                      "hq", "lg2", "lyA", " 0 0 42000 0", "ch 30000 1000 250 0 ""平面図", "ch 35000 500 250 0 ""A1 1/100",
                      "#"}, Written())
    End Sub

    <Fact>
    Public Sub Form2CancelWritesNothing()
        Dim offered As New List(Of String)
        Using Answer(New Dialogs(), offered, False)
            Dim form = Open()
            form.Button1.PerformClick()
            ' Form2 was shown and read, yet its Cancel leaves the drawing file as it was and Form1
            ' closed.
            Assert.NotEmpty(offered)
            Assert.False(form.Visible)
        End Using
        Assert.Equal(Drawing, Written())
    End Sub

    <Fact>
    Public Sub CancelWritesNothing()
        Using New Dialogs()
            Dim form = Open()
            form.Button2.PerformClick()
            Assert.False(form.Visible)
        End Using
        Assert.Equal(Drawing, Written())
    End Sub

    ''' <summary>
    ''' b and c are accepted. G is refused and falls back to the current group 1 with a warning, as
    ''' an empty entry does for group or layer.
    ''' </summary>
    <Theory>
    <InlineData("b", "c", "lgb", "lyc")>
    <InlineData("G", "5", "lg1", "ly5", "注意: 描画グループは現グループとします。")>
    <InlineData("", "", "lg1", "ly5", "注意: 描画グループは現グループとします。", "注意: 描画レイヤーは現レイヤーとします。")>
    Public Sub GroupAndLayerEntriesFallBackToCurrent(group As String, layer As String, lg As String, ly As String, ParamArray warnings() As String)
        Using dialogs = Answer(New Dialogs(), New List(Of String), True)
            Dim form = Open()
            form.TextBox1.Text = group
            form.TextBox2.Text = layer
            form.Button1.PerformClick()
            Assert.Equal(warnings, dialogs.Messages)
        End Using
        ' Skip(2) drops the current pair in the header, leaving the inserted pair and the frame
        ' block's pair.
        Assert.Equal({lg, ly, lg, ly}, Written().Where(Function(line) line.StartsWith("lg") Or line.StartsWith("ly")).Skip(2))
    End Sub

    <Fact>
    Public Sub CheckedBoxPlacesFrameOnRegisteredGroupAndLayer()
        ' With registered group 3 and layer 4 and a saved checked box, the inserted pair becomes
        ' lg3 ly4, while the frame block's pair here is lg0 ly0. The saved state stays 1.
        Settings(0, "0.01", "3", "4")
        Place("DATA4.ini", "1")
        Using Answer(New Dialogs(), New List(Of String), True)
            Open().Button1.PerformClick()
        End Using
        Assert.Equal("1", File.ReadAllText(Hairetsu.sFilePathD4).Trim())
        Assert.Equal({"lg3", "ly4", "lg0", "ly0"}, Written().Where(Function(line) line.StartsWith("lg") Or line.StartsWith("ly")).Skip(2))
    End Sub

    ''' <summary>
    ''' Skip(1) drops the name and leaves the A1 and A3 boxes. Types 0 and 6 fill only A1, and type
    ''' 4 fills both. Type 2 fills only A3: 1/200 on a 594 sheet, 1/100 on a 420 one.
    ''' </summary>
    <Theory>
    <InlineData(0, "420", "1/100", "")>
    <InlineData(2, "594", "", "1/200")>
    <InlineData(2, "420", "", "1/100")>
    <InlineData(4, "420", "1/100", "1/200")>
    <InlineData(6, "420", "1/100", "")>
    Public Sub ProposedScaleFollowsFrameType(type As Integer, sheet As String, box2 As String, box3 As String)
        Settings(type, "0.01")
        Place("jwc_temp.txt", "hq", Scales, "hzs " & sheet, "lg1", "ly5", "#")
        Dim offered As New List(Of String)
        Using Answer(New Dialogs(), offered, False)
            Open().Button1.PerformClick()
        End Using
        Assert.Equal({box2, box3}, offered.Skip(1))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ProposedScaleIsTheGroupsOwn(registered As Boolean)
        ' The registered group 2 has 200 as its hs entry, the third. Whether the group is
        ' registered or typed, A1 is offered 1/200 and no scale question appears.
        Settings(0, "0.005", "2")
        Place("DATA4.ini", If(registered, "1", "0"))
        Place("jwc_temp.txt", "hq", "hs 100 100 200 100 100 100 100 100 100 100 100 100 100 100 100 100", "hzs 420", "lg1", "ly5", "#")
        Dim offered As New List(Of String)
        Using dialogs = Answer(New Dialogs(), offered, False)
            Dim form = Open()
            form.TextBox1.Text = "2"
            form.Button1.PerformClick()
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Equal("1/200", offered(1))
    End Sub

    ''' <summary>
    ''' Type 4 rewrites the A1 and A3 ratio texts, 図示 included; type 0 rewrites the name text and
    ''' the A1 ratio. Only the text after the first quote is compared, so coordinates go unchecked.
    ''' </summary>
    <Theory>
    <InlineData(4, "A1 1/100|A3 1/200", "hq", "ch 35000 500 250 0 ""A1 1/50", "ch 35000 1000 250 0 ""A3 図示")>
    <InlineData(0, "平面図|A1 1/100", "ch 30000 1000 250 0 ""図面名", "ch 35000 500 250 0 ""A1 1/50")>
    Public Sub FrameTextsGetNameAndScales(type As Integer, texts As String, ParamArray frame() As String)
        Settings(type, "0.01")
        Place("DATA.ini", frame)
        Using Answer(New Dialogs(), New List(Of String), True)
            Open().Button1.PerformClick()
        End Using
        Assert.Equal(texts.Split("|"c), Written().Where(Function(line) line.StartsWith("ch")).Select(Function(line) line.Substring(line.IndexOf("""") + 1)))
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes, "")>
    <InlineData(DialogResult.No, "")>
    <InlineData(DialogResult.No, "0.005")>
    Public Sub ScaleQuestionDecidesWhetherToGoOn(answer As DialogResult, scale As String)
        Settings(0, scale)
        Dim offered As New List(Of String)
        ' The class name is needed because the parameter answer hides the shared Answer function
        ' inside this method.
        Using dialogs = Form1Tests.Answer(New Dialogs(answer), offered, True)
            Dim form = Open()
            form.Button1.PerformClick()
            Assert.Equal("注意: 登録図枠と縮尺が異なりますが宜しいですか？", dialogs.Messages.First())
            Assert.Equal(answer = DialogResult.No, form.Visible)
        End Using
        ' Yes goes on to Form2 and the write, marked by lc1; No stops before Form2 and leaves
        ' Form1 open.
        Assert.Equal(answer = DialogResult.Yes, offered.Any())
        Assert.Equal(answer = DialogResult.Yes, Written().Contains("lc1"))
    End Sub
End Class
