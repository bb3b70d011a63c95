' These tests drive the real Form1 on a separate STA thread through RunOnUi, setting its text
' boxes and clicking its buttons as a user would, then read back what the conversion saved. Each
' test starts from a fresh copy of a test database, so tests never share files. Message boxes are
' answered by RunOnUi's timer and their titles collect in Answered, which the failure test reads.
' The stub hsapplication keeps one shared event list, so what a Convert saves depends on what
' earlier Converts in the same session left there.
Imports FenbeRex
Imports FenbeRex.Classes

Public Class ConvertTests
    <Fact>
    Public Sub Convert_writes_each_event_with_its_triggers_and_actions()
        Dim mdb As String = CopyOfData("hs2.mdb")
        ' The folder's name holds the file's base name; only the file is renamed.
        Dim hsd As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(mdb), "home")).FullName, "home.hsd")
        ' Appending "_converted" to "home.hsd" gives the name under which the first Convert is
        ' expected to save, and that file is also the target of the second Convert.
        Dim converted As String = Path.Combine(Path.GetDirectoryName(hsd), "home_converted.hsd")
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
        ' Single throws when no event, or more than one, has the name, so a missing or doubled
        ' event fails here. Triggers and actions come out in the order they were added: "Morning"
        ' gives "time speak wait", one time trigger and then two actions.
        Dim Describe = Function(name As String) String.Join(" ", events.Single(Function(e) e.@name = name).Elements().Select(Function(i) i.@type))
        Assert.Equal(4, events.Count)
        Assert.Equal("time speak wait", Describe("Morning"))
        ' Indexing by position relies on the events being saved in the order Morning, Porch, Poll.
        ' The stub writes times as "HH:mm:ss".
        Assert.Equal("07:30:00", events(0).Element("trigger").@time)
        Assert.Equal("sun launch email", Describe("Porch"))
        ' 5 lies in the stub's sunrise range of 4 to 6, and the offset is a negative TimeSpan
        ' written by its ToString: minus one and a half hours gives "-01:30:00".
        Assert.Equal("5", events(1).Element("trigger").@sun_type)
        Assert.Equal("-01:30:00", events(1).Element("trigger").@offset)
        Assert.Equal("recurring wave audio", Describe("Poll"))
        Assert.Equal("01:30:05", events(2).Element("trigger").@interval)
        ' XAttribute writes a Boolean in lowercase, so True is saved as "true".
        Assert.Equal("true", events(2).Element("trigger").@every_hour)
        ' An event whose time is empty is kept, without a time trigger.
        Assert.Equal("", Describe("Blank time"))

        ' The second output holds the first's events, then each HS2 event once more with its actions.
        Dim Summary = Function(file As String) XDocument.Load(file).Root.Elements("event").Select(Function(e) e.@name & ": " & String.Join(" ", e.Elements().Select(Function(i) i.@type))).ToList()
        Dim once = Summary(converted)
        ' Stripping the extension from ".../home_converted.hsd" and appending "_converted.hsd"
        ' names the second output, ".../home_converted_converted.hsd".
        Assert.Equal(once.Concat(once), Summary(Path.ChangeExtension(converted, Nothing) & "_converted.hsd"))
    End Sub

    <Fact>
    Public Sub Convert_saves_nothing_from_an_input_it_cannot_load_and_reports_a_failed_save()
        Dim newer As String = CopyOfData("hs2_v47.mdb")
        Dim hsd As String = Path.Combine(Path.GetDirectoryName(newer), "home.hsd")
        Dim unwritable As String = Path.Combine(Path.GetDirectoryName(newer), "missing", "home.hsd")
        ' Answered is shared module state, so it is cleared first; that way Last can only see
        ' boxes opened by this test.
        Answered.Clear()
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    form.Show()
                    form.TxtIn.Text = newer
                    form.TxtOut.Text = hsd
                    form.Convert.PerformClick()
                    ' An assertion that fails here throws on the form's thread, and RunOnUi
                    ' rethrows it wrapped in its own exception.
                    Assert.False(File.Exists(Path.ChangeExtension(hsd, Nothing) & "_converted.hsd"))
                    Assert.Equal("Conversion failed", Answered.Last())

                    form.TxtIn.Text = CopyOfData("hs2.mdb")
                    ' The "missing" folder is never created, so the stub's SaveDB catches the
                    ' exception and returns False.
                    form.TxtOut.Text = unwritable
                    Answered.Clear()
                    form.Convert.PerformClick()
                    Assert.Equal("Conversion failed", Answered.Last())
                    form.Close()
                End Sub)
    End Sub

    <Fact>
    Public Sub LoadConfigDB_refuses_what_it_cannot_read_and_loads_devices_and_run_event_references()
        Dim mdb As String = CopyOfData("hs2.mdb")
        Dim newer As String = CopyOfData("hs2_v47.mdb")
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    Assert.False(form.LoadConfigDB(newer))
                    Assert.Contains("newer", form.TxtLog.Text)
                    ' The refused database is closed again.
                    Assert.DoesNotContain(newer, OpenFiles())
                    ' Only the .mdb is copied, so this path names a file that does not exist.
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
    Public Sub Deleting_a_child_device_takes_only_its_own_reference_out_of_its_siblings()
        ' The device list is shared by every test in the process, so it is emptied before devices
        ' are added.
        DV_Request(Module1.DeviceList_Request.z_Clear_Device_List, 0)
        ' Each of the three children lists the other two as associated devices, so deleting 3
        ' should leave 13 and 30 pointing only at each other.
        For Each child In {New With {.ref = 3, .others = "13,30"}, New With {.ref = 13, .others = "3,30"}, New With {.ref = 30, .others = "3,13"}}
            Dim dev As New DeviceClass With {.ref = child.ref, .misc = 262144}
            dev.AssociatedDevices = child.others
            Assert.True(DV_Request(Module1.DeviceList_Request.Add_Device, dev))
        Next
        Assert.True(DV_Request(Module1.DeviceList_Request.Delete_Device, 3))
        Assert.Equal("30", CType(DeviceListSL("K13"), DeviceClass).AssociatedDevices)
        Assert.Equal("13", CType(DeviceListSL("K30"), DeviceClass).AssociatedDevices)
    End Sub

    <Fact>
    Public Sub Select_buttons_put_the_chosen_files_in_the_boxes()
        Dim mdb As String = CopyOfData("hs2.mdb")
        Dim hsd As String = Path.Combine(Path.GetDirectoryName(mdb), "new.hsd")
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    form.Show()
                    ' RunOnUi's timer types FileToChoose into the file dialog that the button
                    ' opens, then clicks its Open or Save button.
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
