Imports FenbeRex
Imports FenbeRex.Classes

Public Class ConvertTests
    <Fact>
    Public Sub Convert_writes_each_event_with_its_triggers_and_actions()
        Dim mdb As String = CopyOfData("hs2.mdb")
        Dim hsd As String = Path.Combine(Path.GetDirectoryName(mdb), "home.hsd")
        Dim converted As String = Path.Combine(Path.GetDirectoryName(mdb), "home_converted.hsd")
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    form.Show()
                    form.TxtIn.Text = mdb
                    form.TxtOut.Text = hsd
                    form.Convert.PerformClick()
                    ' A second Convert in the same session, into the output of the first.
                    form.TxtOut.Text = converted
                    form.Convert.PerformClick()
                    form.Close()
                End Sub)

        Dim events = XDocument.Load(converted).Root.Elements("event").ToList()
        Dim Describe = Function(name As String) String.Join(" ", events.Single(Function(e) e.@name = name).Elements().Select(Function(i) i.@type))
        Assert.Equal(4, events.Count)
        Assert.Equal("time speak wait", Describe("Morning"))
        Assert.Equal("07:30:00", events(0).Element("trigger").@time)
        Assert.Equal("sun launch email", Describe("Porch"))
        Assert.Equal("5", events(1).Element("trigger").@sun_type)
        Assert.Equal("-01:30:00", events(1).Element("trigger").@offset)
        Assert.Equal("recurring wave audio", Describe("Poll"))
        Assert.Equal("01:30:05", events(2).Element("trigger").@interval)
        Assert.Equal("true", events(2).Element("trigger").@every_hour)
        ' An event whose time is empty is kept, without a time trigger.
        Assert.Equal("", Describe("Blank time"))

        ' The second output holds the first's events, then each HS2 event once more with its actions.
        Dim Summary = Function(file As String) XDocument.Load(file).Root.Elements("event").Select(Function(e) e.@name & ": " & String.Join(" ", e.Elements().Select(Function(i) i.@type))).ToList()
        Dim once = Summary(converted)
        Assert.Equal(once.Concat(once), Summary(Path.ChangeExtension(converted, Nothing) & "_converted.hsd"))
    End Sub

    <Fact>
    Public Sub LoadConfigDB_refuses_what_it_cannot_read_and_loads_devices_and_run_event_references()
        Dim mdb As String = CopyOfData("hs2.mdb")
        Dim newer As String = CopyOfData("hs2_v47.mdb")
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    Assert.False(form.LoadConfigDB(newer))
                    Assert.Contains("newer", form.TxtLog.Text)
                    Assert.False(form.LoadConfigDB(Path.ChangeExtension(mdb, ".txt")))
                    Assert.False(form.LoadConfigDB(Path.Combine(Path.GetDirectoryName(mdb), "missing.mdb")))

                    Assert.True(form.LoadConfigDB(mdb))
                    Dim poll As EventClass = EventListSL("K3")
                    Dim run_refs = poll.actions.Cast(Of EventActionClass)().Where(Function(a) a.action_type = action_type_value.ACTION_RUN_EVENT).Select(Function(a) a.run_event_ref)
                    ' "Lights||Morning||77" names an event already loaded, "Lights||Later||77" none.
                    Assert.Equal({1, 77}, run_refs)
                    ' The device's command-class text reads back through the library's Types.
                    Assert.Equal("SwitchBinary, SwitchMultiLevel, Battery", CType(DeviceListSL("K1"), DeviceClass).ZWave_Classes_Get_Names)
                End Sub)
    End Sub

    <Fact>
    Public Sub Select_buttons_put_the_chosen_files_in_the_boxes()
        Dim mdb As String = CopyOfData("hs2.mdb")
        Dim hsd As String = Path.Combine(Path.GetDirectoryName(mdb), "new.hsd")
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    form.Show()
                    FileToChoose = mdb
                    form.ButInFile.PerformClick()
                    Assert.Equal(mdb, form.TxtIn.Text)
                    FileToChoose = hsd
                    form.ButOutFile.PerformClick()
                    Assert.Equal(hsd, form.TxtOut.Text)
                    form.Close()
                End Sub)
    End Sub
End Class
