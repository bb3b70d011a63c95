' Reads an MDB database of devices and events into in-memory lists, then replays a subset of its
' events into a new or existing output database through the import calls on
' Scheduler.hsapplication. When the form loads, it stops the program if either of two named
' processes is running. It then fills the input path, the output path and a Z-Wave key from the
' settings.ini files of two installations located through the registry. Convert_Click calls
' CreateHS3DB. That method confirms with the user, initialises the import target, writes the key,
' calls LoadConfigDB, maps each loaded event's trigger and supported actions, and saves a copy
' with "_converted" in its name. LoadConfigDB fills DeviceListSL and EventListSL through
' DV_Request and EV_Request, loading devices first and then events. The helpers GetDeviceRef,
' CheckEvRefUnused, FindRunEventActionReference, GenEvActOrder and GenEvCondOrder read those same
' lists while events are being built.
Imports System.IO
Imports System.Text
Imports FenbeRex.Classes

''' <summary>
''' The two path text boxes and the two fields below are filled by the load handler and read later
''' by CreateHS3DB, so they carry state from form start to conversion.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Copies one INI value into the caller's StringBuilder, with nSize giving the buffer size in
    ''' characters. When the key or the file is missing, the lpDefault text is copied instead. Every
    ''' call here passes an empty default, so a missing value arrives as an empty string rather than
    ''' as an error.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" _
  (ByVal lpAppName As String, _
  ByVal lpKeyName As String, _
  ByVal lpDefault As String, _
  ByVal lpReturnedString As StringBuilder, _
  ByVal nSize As Int32, _
  ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Writes or replaces one INI value, creating the section or file if needed. This declaration
    ''' binds the ANSI entry point by alias, unlike the Auto reader above, so the written text goes
    ''' through the system code page.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" _
(ByVal lpApplicationName As String, _
ByVal lpKeyName As String, _
ByVal lpString As String, _
ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Stays empty unless the load handler finds the second installation's registry key.
    ''' CreateHS3DB swaps the file name in this path to Z-Wave.ini to decide where the key is
    ''' written.
    ''' </summary>
    Dim hs3_settings_file_path As String = ""
    ''' <summary>
    ''' Filled from the first installation's settings.ini at load. CreateHS3DB writes it out only
    ''' when it is not empty.
    ''' </summary>
    Dim zwave_key As String = ""

    ''' <summary>
    ''' Runs once when the form opens. The two process checks come first, so End can stop the
    ''' program before any registry or file access. Each installation is looked up independently, so
    ''' one can be found without the other. A missing installation leaves its text box and fields at
    ''' their start values.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' MsgBox blocks until it is dismissed, and End then terminates the whole process at once,
        ' so no further form code runs.
        If IsBravoBexRunning() Then MsgBox("BravoBex HS2 is running, HS2 cannot be running in order to run this tool!", MsgBoxStyle.Critical) : End
        If IsHS3Running() Then MsgBox("BravoBex HS3 is running, HS3 cannot be running in order to run this tool!", MsgBoxStyle.Critical) : End
        Dim registry_path As String
        'hs2
        registry_path = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\BravoBex Technologies\BravoBex 2", "installdir", Nothing)
        ' GetValue returns Nothing when the key is absent, which triggers this retry under
        ' Wow6432Node, where 32-bit programs on 64-bit Windows keep their registry entries.
        If registry_path Is Nothing Then registry_path = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\BravoBex Technologies\BravoBex 2", "installdir", Nothing)
        If Not registry_path Is Nothing Then
            ' The capacity of 500 is passed as nSize, so longer values are cut short. The same
            ' builder is reused for the key read below, and that second call overwrites its
            ' contents.
            Dim val As StringBuilder = New StringBuilder(500)
            GetPrivateProfileString("settings", "configfile", "", val, val.Capacity, registry_path & "\config\settings.ini")

            ' The configfile value only pre-fills the input box. The user can still replace it
            ' through ButInFile before converting.
            TxtIn.Text = val.ToString

            'zwave
            GetPrivateProfileString("Z-Wave", "Key", "", val, val.Capacity, registry_path & "\config\settings.ini")
            zwave_key = val.ToString
        End If

        'hs3
        registry_path = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\BravoBex Technologies LLC\BravoBex HS3", "installdir", Nothing)
        ' The second installation has its own registry key with the same Wow6432Node fallback. If
        ' neither is found, TxtOut stays empty and hs3_settings_file_path keeps its empty start
        ' value.
        If registry_path Is Nothing Then registry_path = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\BravoBex Technologies LLC\BravoBex HS3", "installdir", Nothing)
        If Not registry_path Is Nothing Then
            ' Kept in a field so that CreateHS3DB can later derive the path of Z-Wave.ini in the
            ' same config folder.
            hs3_settings_file_path = registry_path & "\config\settings.ini"
            Dim val As StringBuilder = New StringBuilder(500)
            ' gConfigFilename becomes the suggested output path. Whether that file exists at
            ' conversion time decides between importing into it and starting a new database.
            GetPrivateProfileString("settings", "gConfigFilename", "", val, val.Capacity, hs3_settings_file_path)
            TxtOut.Text = val.ToString
        End If

    End Sub

    ''' <summary>
    ''' The Boolean result is ignored. CreateHS3DB reports failures and success itself with message
    ''' boxes, while a cancelled dialog just returns.
    ''' </summary>
    Private Sub Convert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Convert.Click
        CreateHS3DB(TxtOut.Text)
    End Sub

    ''' <summary>
    ''' Converts the selected input database into the output file and reports the saved name when
    ''' done. Returns False when the user cancels a dialog, the input does not load or the output is
    ''' not saved.
    ''' </summary>
    Private Function CreateHS3DB(fname As String) As Boolean

        ' The integer that NewEventEx returns on this object identifies each new event. It is
        ' passed to every later trigger and action call for that event.
        Dim hs As New Scheduler.hsapplication
        ' The existence of the chosen output file decides the target. An existing file is passed
        ' to InitDB so that imported events join its contents, while a missing one makes InitDB
        ' start from an empty name. In both cases InitDB runs before any event is added, and the
        ' result is saved only under a new "_converted" name.
        If File.Exists(TxtOut.Text) Then
            Dim res As MsgBoxResult = MsgBox("The file you have selected already exists, so information will be imported into this database and copied to a new file with ""converted"" appended to the name, open this file from HS3 Setup. If you wish to import into a new file, click Cancel and enter a new file name.", MsgBoxStyle.OkCancel Or vbInformation)
            ' Cancel here returns before InitDB, the key write or any read of the input, so
            ' nothing has been touched yet.
            If res = vbCancel Then Return False
            Scheduler.hsapplication.import.InitDB(TxtOut.Text)
        Else
            Dim res As MsgBoxResult = MsgBox("The file you have selected does not exist, so information will be imported into a new file. If you wish to import into an existing file, click Cancel and enter an existing file name.", MsgBoxStyle.OkCancel Or vbInformation)
            If res = vbCancel Then Return False
            Scheduler.hsapplication.import.InitDB("")
        End If

        Dim res2 As MsgBoxResult = MsgBox("Note: This tool can only do a partial import of your HS2 events, this includes event triggers: Time, sunrise, sunset, recurring. Actions imported include: Launch App, Audio control,play wave file, send email, and speak. Devices are not imported, you will need to edit your events once this import has completed. Your Z-Wave security key is also imported.", MsgBoxStyle.OkCancel Or vbInformation)
        ' Cancelling at this notice returns after InitDB has already run, but before the key is
        ' written or the input database is opened.
        If res2 = vbCancel Then Return False

        ' The wait cursor is set before the long load. Each later return path restores the default
        ' cursor before showing its message.
        Cursor = Cursors.WaitCursor

        ' The key is written before LoadConfigDB, so it reaches Z-Wave.ini even when loading the
        ' input then fails. For example, a path ending in \config\settings.ini gives
        ' \config\Z-Wave.ini.
        If Not zwave_key = "" Then
            WritePrivateProfileString("Z-Wave", "Key", zwave_key, hs3_settings_file_path.Replace("settings.ini", "Z-Wave.ini"))

        End If

        ' LoadConfigDB returns True only after both devices and events were read. On False no
        ' event is added to the target, and the cursor is restored before the failure message.
        If Not LoadConfigDB(TxtIn.Text) Then
            Cursor = Cursors.Default
            MsgBox("The input database could not be loaded, nothing was converted: " & TxtIn.Text, MsgBoxStyle.Critical, "Conversion failed")
            Return False
        End If
        ' Both counts come from the lists LoadConfigDB has just filled. Devices are only counted,
        ' and device actions are matched below without adding anything.
        WriteMon("", "HS2 database contains " & EventListSL.Count.ToString & " Events.")
        WriteMon("", "HS2 database contains " & DeviceListSL.Count.ToString & " Devices, devices are NOT imported.")

        ' Events are replayed in EventListSL's enumeration order. Each one gets a new target event
        ' from its name and group, then at most one trigger chosen by ev_abs_time, then its
        ' actions. Actions follow the order in which their rows were read, not action_order. Every
        ' import call sits in its own Try with an empty Catch, so a bad value drops only that
        ' trigger or action and the loop moves on.
        For Each de As DictionaryEntry In EventListSL
            Dim ev As EventClass = de.Value
            WriteMon("Importing Event", "Group:" & ev.group & "Name:" & ev.Name)
            ' The third argument is always empty here. ev2 ties every following trigger and action
            ' call to this new event.
            Dim ev2 As Integer = hs.NewEventEx(ev.Name, ev.group, "")
            ' ev_abs_time selects the trigger kind. A value with no Case below, or a trigger call
            ' that throws, leaves the new event without a trigger.
            Select Case ev.ev_abs_time

                ' A manual event needs no data beyond the event handle.
                Case trigger_type_values.TYPE_MANUAL
                    Try
                        Scheduler.hsapplication.import.AddTriggerManual(ev2)
                    Catch ex As Exception

                    End Try


                Case trigger_type_values.TYPE_TIME
                    Try
                        ' CDate parses the stored text with the current culture, and text it
                        ' cannot parse throws. For example, "7:30 PM" becomes a Date holding
                        ' 19:30, while an empty ev_time throws and the empty Catch leaves the
                        ' event without a time trigger.
                        Dim timevalue As Date = CDate(ev.ev_time)
                        Scheduler.hsapplication.import.AddTriggerTime(ev2, timevalue)
                    Catch ex As Exception

                    End Try


                Case trigger_type_values.TYPE_SUNRISE
                    Try
                        ' DatePart extracts the hour and minute from the offset text parsed as a
                        ' time. Both parts are negated when the offset is before the event, so
                        ' they always share one sign. For example, ev_offset "1:15" with
                        ' ev_offset_before True gives hour -1 and minute -15.
                        Dim offset_hour As Integer = DatePart(DateInterval.Hour, CDate(ev.ev_offset), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                        If ev.ev_offset_before Then offset_hour = 0 - offset_hour
                        Dim offset_min As Integer = DatePart(DateInterval.Minute, CDate(ev.ev_offset), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                        If ev.ev_offset_before Then offset_min = 0 - offset_min
                        Dim evoff As Integer
                        ' The code passed on depends only on the sign: a zero offset gives 4, any
                        ' positive part gives 6 and any negative part gives 5. The example above,
                        ' -1 and -15, takes the last branch and sends 5 with a TimeSpan of minus 1
                        ' hour 15 minutes.
                        If offset_hour = 0 And offset_min = 0 Then
                            evoff = 4
                        ElseIf offset_hour > 0 Or offset_min > 0 Then
                            evoff = 6
                        ElseIf offset_hour < 0 Or offset_min < 0 Then
                            evoff = 5
                        End If
                        ' This TimeSpan constructor takes days, hours, minutes, seconds and
                        ' milliseconds. Only hours and minutes carry the offset, so any seconds in
                        ' ev_offset are dropped.
                        Scheduler.hsapplication.import.AddTriggerSunriseSunset(ev2, evoff, New TimeSpan(0, offset_hour, offset_min, 0, 0))
                    Catch ex As Exception

                    End Try

                Case trigger_type_values.TYPE_SUNSET
                    Try
                        Dim offset_hour As Integer = DatePart(DateInterval.Hour, CDate(ev.ev_offset), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                        If ev.ev_offset_before Then offset_hour = 0 - offset_hour
                        Dim offset_min As Integer = DatePart(DateInterval.Minute, CDate(ev.ev_offset), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                        If ev.ev_offset_before Then offset_min = 0 - offset_min
                        Dim evoff As Integer
                        ' Same sign test as the sunrise case, with its own codes: 7 for no offset,
                        ' 9 for positive and 8 for negative. For example, "0:20" not before gives
                        ' hour 0 and minute 20, so code 9 with a 20-minute span.
                        If offset_hour = 0 And offset_min = 0 Then
                            evoff = 7
                        ElseIf offset_hour > 0 Or offset_min > 0 Then
                            evoff = 9
                        ElseIf offset_hour < 0 Or offset_min < 0 Then
                            evoff = 8
                        End If
                        Scheduler.hsapplication.import.AddTriggerSunriseSunset(ev2, evoff, New TimeSpan(0, offset_hour, offset_min, 0, 0))
                    Catch ex As Exception

                    End Try

                Case trigger_type_values.TYPE_RECURRING
                    Try
                        ' Both flags come from bit tests. mevery tests misc2 against
                        ' MISC2_REC_REF_HOUR_ONCE, and mfirstrun tests misc against
                        ' MISC_REC_REF_HOUR. Any set bit shared with the mask makes the flag True.
                        Dim mevery As Boolean = ((ev.misc2 And MISC2_REC_REF_HOUR_ONCE) <> 0)
                        Dim mfirstrun As Boolean = ((ev.misc And MISC_REC_REF_HOUR) <> 0)
                        ' This four-argument TimeSpan is days, hours, minutes and seconds.
                        ' rec_mins 5 and rec_secs 30 give 5 minutes 30 seconds, and larger values
                        ' roll over, so rec_mins 90 becomes 1 hour 30 minutes.
                        Scheduler.hsapplication.import.AddTriggerRecurring(ev2, mevery, mfirstrun, New TimeSpan(0, 0, ev.rec_mins, ev.rec_secs))
                    Catch ex As Exception

                    End Try


            End Select
            ' Only launch, the four audio changes, wave file, email, wait and speak call the
            ' import object. Every other listed type, and any type with no Case, is passed over
            ' without adding anything to the new event.
            For Each a As EventActionClass In ev.actions
                Select Case a.action_type
                    Case action_type_value.ACTION_PHONE

                    Case action_type_value.ACTION_LAUNCH_APP
                        Try
                            Scheduler.hsapplication.import.AddActionLaunchApp(ev2, a.launch_application, a.launch_application_params)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_PAUSE_AUDIO
                        Try
                            ' The four audio cases share one call and differ only in the code
                            ' passed: 1 for pause, 2 for unpause, 3 for mute and 4 for unmute.
                            ' Each passes the action's audio_host.
                            Scheduler.hsapplication.import.AddActionChangeAudio(ev2, 1, a.audio_host)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_UNPAUSE_AUDIO
                        Try
                            Scheduler.hsapplication.import.AddActionChangeAudio(ev2, 2, a.audio_host)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_MUTE_AUDIO
                        Try
                            Scheduler.hsapplication.import.AddActionChangeAudio(ev2, 3, a.audio_host)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_UNMUTE_AUDIO
                        Try
                            Scheduler.hsapplication.import.AddActionChangeAudio(ev2, 4, a.audio_host)
                        Catch ex As Exception

                        End Try


                    Case action_type_value.ACTION_PLUGIN

                    Case action_type_value.ACTION_SEND_MESSAGE

                    Case action_type_value.ACTION_CANCEL_EVENT

                    Case action_type_value.ACTION_THERMOSTAT

                    Case action_type_value.ACTION_WAVE_FILE
                        Try
                            ' audio_host and audio_wait are passed through exactly as LoadConfigDB
                            ' loaded them, so a null host column arrives as an empty string.
                            Scheduler.hsapplication.import.AddActionPlayWavefile(ev2, a.wave_file, a.audio_host, a.audio_wait)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_SEND_EMAIL
                        Try
                            ' Only the recipient, subject and body are carried over. email_from
                            ' and email_attachment are loaded but not passed on.
                            Scheduler.hsapplication.import.AddActionSendEmail(ev2, a.email_to, a.email_subject, a.email_body)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_INFRARED

                    Case action_type_value.ACTION_WAIT
                        Try
                            ' The wait is passed as its three stored parts, minutes, seconds and
                            ' milliseconds, without combining or normalising them.
                            Scheduler.hsapplication.import.AddActionWait(ev2, a.wait_minutes, a.wait_seconds, a.wait_ms)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_SCRIPT

                    Case action_type_value.ACTION_SPEAK
                        Try
                            ' Speech uses the same host and wait settings as the wave-file case.
                            Scheduler.hsapplication.import.AddActionSpeak(ev2, a.speak_string, a.audio_host, a.audio_wait)
                        Catch ex As Exception

                        End Try

                    Case action_type_value.ACTION_RUN_EVENT

                    Case action_type_value.ACTION_REMOVE_DELAYED_EV

                    Case action_type_value.ACTION_DEVICE

                    Case action_type_value.ACTION_ZWAVE

                    Case action_type_value.ACTION_REMOVE_DELAYED_DV

                End Select
            Next
        Next
        ' oname starts empty so the messages below still have a value if building the name throws.
        ' rsave stays False unless SaveDB returns True.
        Dim oname As String = ""
        Dim rsave As Boolean = False
        Try
            ' Worked example: C:\data\home.hsd has the base name "home" and is saved as
            ' C:\data\home_converted.hsd. Only the file name changes, not the folders.
            Dim obase As String = System.IO.Path.GetFileNameWithoutExtension(TxtOut.Text)
            oname = obase & "_converted"
            ' If TxtOut holds a bare file name, GetDirectoryName returns an empty string and
            ' Path.Combine keeps just the new file name, which then resolves against the current
            ' directory.
            oname = Path.Combine(Path.GetDirectoryName(TxtOut.Text), oname & Path.GetExtension(TxtOut.Text))
            ' An exception from SaveDB or from the path calls above is caught and logged through
            ' WriteMon. rsave then stays False, and the check below turns that into the failure
            ' message.
            rsave = Scheduler.hsapplication.import.SaveDB(oname)
        Catch ex As Exception
            WriteMon("Error", "Saving " & oname & " failed: " & ex.Message)
        End Try
        Cursor = Cursors.Default
        If Not rsave Then
            MsgBox("The output file could not be saved: " & oname, MsgBoxStyle.Critical, "Conversion failed")
            Return False
        End If
        MsgBox("Conversion complete, output file is: " & oname)
        Return True
    End Function

    ''' <summary>
    ''' Returns one more than the largest action_order in ev.actions, or 1 when there are none. For
    ''' example, orders 3 and 7 give 8. The running maximum starts at 1, so actions whose orders are
    ''' all 0 or 1 give 2. LoadConfigDB calls this for rows with a null action_order, and the result
    ''' depends on which of the event's rows were already appended, since rows are taken in table
    ''' order.
    ''' </summary>
    Public Function GenEvActOrder(ByRef ev As EventClass) As Integer
        'generate the next sequencial action order value for a collection of actions for an event

        Dim ev_act_order As Integer = 1 'initialize

        If (ev.actions.Count = 0) Then
            Return ev_act_order
        End If

        For Each a As EventActionClass In ev.actions
            If (a.action_order > ev_act_order) Then
                ev_act_order = a.action_order
            End If
        Next
        ev_act_order = ev_act_order + 1

        Return ev_act_order
    End Function

    ''' <summary>
    ''' Reads the MDB file in a fixed order: name and file checks, the version check, all device
    ''' rows, then all event rows with their actions and conditions. Each list is cleared before it
    ''' is filled, so a second call replaces the earlier contents rather than adding to them. ltmp
    ''' records the column being read, so an exception message names where reading stopped.
    ''' </summary>
    Public Function LoadConfigDB(ByVal filename As String) As Boolean
        'Purpose: Populates all devices and events in config list
        'Inputs : Filename in which to read from

        Dim dev As DeviceClass = Nothing
        Dim tev As EventClass = Nothing
        Dim db_filename As String = ""
        Dim ltmp As String = ""
        Dim EventOK As Boolean = False
        Dim retc As Boolean = False
        Dim msg As String = ""

        Dim vald As Boolean
        Dim tev_count As Int16 = 0
        Dim convert_v4_event_actions_in_memory As Boolean = False

        Dim step_string As String, step_count As Integer

        step_string = "Load Config"
        step_count += 1
        ltmp = ""
        EventOK = False
        vald = False

        ' HSDB is created only when it is still Nothing, so later calls reuse the same object.
        ' SetDB below points it at this call's file.
        If HSDB Is Nothing Then 'if this is the first time, create a new database to work with
            HSDB = New BravoBexDB
        End If

        retc = False
        Try

            db_filename = Trim(filename)
            ' The name is upper-cased before the extension test, so "Home.mdb" passes and
            ' "home.hsd" is logged as an error. A matching name whose file does not exist is
            ' logged as a warning and also ends the load with False.
            If (Strings.Right(db_filename.ToUpper, 4) = ".MDB") Then
                If Not System.IO.File.Exists(db_filename) Then
                    WriteMon("Warning", "Cannot load configuration, file is missing: " & db_filename & " (File will be created)")
                    retc = False
                    GoTo cleanup
                End If
            Else
                WriteMon("Error", "LoadConfig was passed a filename that does not appear to have an MDB extension: " & filename)
                retc = False
                GoTo cleanup
            End If
            HSDB.SetDB(db_filename) 'tell it which file we are working with

        Catch ex As Exception
            ' Exceptions from Trim, the file checks or SetDB land here and end the load with False
            ' through cleanup.
            WriteMon("LoadConfigDB", "Exception error accessing configuration database: " & ex.Message)
            retc = False
            GoTo cleanup 'we are blocked for some reason to leave
        End Try

        ' A version below 1 is logged as a failed version read. This path closes the connection
        ' itself and returns False directly without passing through cleanup, and both branches of
        ' the step_count test return False.
        DBVersion_from_DB = HSDB.GetDBVersion 'Database version support
        If DBVersion_from_DB < 1 Then
            WriteMon("Error", "Failed to get version information from configuration database, data NOT loaded.")
            HSDB.CDConnection()
            If step_count > 4 Then
                WriteMon("Error", "There have been too many attempts to open a restored database - BravoBex is giving up.")
                Return False
            Else
                Return False
            End If
        End If

        ' Only version 46 gets past these two checks. Lower versions get a message box and go to
        ' cleanup with retc False. Higher versions are logged and go to cleanup as well.
        If DBVersion_from_DB < DBVersion Then
            MsgBox("Your database is an older version, please update your HS2 installation to the latest then re-run this tool.", MsgBoxStyle.Critical, "Database version mismatch")
            GoTo cleanup
        End If

        If DBVersion_from_DB > DBVersion Then
            WriteMon("Error", "You cannot use a newer version of the BravoBex database with this version of this software.")
            WriteMon("Error", "Your BravoBex database is newer than what this version of BravoBex expected.")
            WriteMon("Error", "Your BravoBex database is version " & DBVersion_from_DB.ToString & " and this version of this program expected " & DBVersion.ToString)
            GoTo cleanup
        End If

        ' This is the first read of table data, and a Nothing result ends the load with False. The
        ' table is looked up as "devices" here and as "Devices" below, and DataSet table lookup
        ' accepts a case-insensitive match when no exact name exists and only one table matches.
        Dim ds As DataSet = HSDB.GetDevicesBy("location")
        If (ds Is Nothing) Then
            WriteMon("Error", "Configuration database could not be opened: " & db_filename)
            GoTo cleanup
        End If

        ' An empty device table is only logged, and loading carries on to events.
        If (ds.Tables.Item("devices").Rows.Count = 0) Then
            WriteMon("Warning", "Configuration database has no devices in it: " & db_filename)
        End If

        ' The device list is cleared before any row is read. If reading throws partway, the rows
        ' added so far stay in the list when the load ends at cleanup.
        DV_Request(Module1.DeviceList_Request.z_Clear_Device_List, 0) 'clear the devices list

        ' -------------------------------------------
        ' Read in Devices!
        Dim dr As DataRow
        WriteMon("Database", "Loading Devices...")

        Try
            Dim dt As DataTable = ds.Tables.Item("Devices")
            Dim DCS_dt As DataTable = ds.Tables.Item("DeviceCustomStatus")

            ' rows counts every row visited, including rows skipped for a null ref, device code or
            ' house code, so the logged total can exceed the number of devices added. It is an
            ' Int16, so past 32767 rows the increment throws and the outer Catch logs a device
            ' loading error.
            Dim rows As Int16 = 0

            ' Each row builds a fresh DeviceClass. ref, dc and hc are required, and a null in any
            ' of them logs the reason and skips the row before it is added. Every other column
            ' falls back to a fixed default when it is null.
            For Each dr In dt.Rows
                rows = rows + 1 'counter for rows increment
                dev = New DeviceClass

                ' ltmp is set before each column so that the outer Catch can report which column
                ' was being read when a conversion throws.
                ltmp = "dv.ref"
                If CheckNull(dr("ref")) Then
                    WriteMon("Error", "Bad device found in database - reference is null. ")
                    Continue For
                Else
                    dev.ref = CInt(dr.Item("ref"))
                End If

                ltmp = "dv.can_dim"
                If Not CheckNull(dr("can_dim")) Then
                    dev.can_dim = dr.Item("can_dim")
                Else
                    dev.can_dim = False
                End If

                ltmp = "dv.dc"
                If Not CheckNull(dr("dc")) Then
                    dev.dc = Trim(dr("dc"))
                Else
                    WriteMon("Error", "Bad device found in database - device code is null. Ref=" & dev.ref.ToString)
                    Continue For
                End If

                ltmp = "dv.dev_type_string"
                If Not CheckNull(dr("dev_type_string")) Then
                    dev.dev_type_string = Trim(dr("dev_type_string"))
                Else
                    dev.dev_type_string = ""
                End If

                ltmp = "dv.hc"
                If Not CheckNull(dr("hc")) Then
                    dev.hc = Trim(dr("hc"))
                Else
                    WriteMon("Error", "Bad device found in database - house code is null. Ref=" & dev.ref.ToString)
                    Continue For
                End If

                ltmp = "dv.interface"
                If Not CheckNull(dr("interface")) Then
                    dev.interface = Trim(dr("interface"))
                Else
                    dev.interface = ""
                End If

                ltmp = "dv.iomisc"
                If Not CheckNull(dr("iomisc")) Then
                    dev.iomisc = Trim(dr("iomisc"))
                Else
                    dev.iomisc = ""
                End If

                ' Three iomisc keywords are turned into a command class, two of them with an
                ' instance number, and iomisc is then cleared so the keyword is not kept as text.
                ' The match ignores case and outer spaces, so " Temperature " gives
                ' SensorMultiLevel with instance 3. Other text stays in iomisc. For files above
                ' version 38, the ZWave_CommandClass columns read later replace what this step
                ' set.
                If Not String.IsNullOrEmpty(dev.iomisc) Then
                    If dev.iomisc.Trim.ToLower = "battery" Then
                        dev.ZWave_CommandClass = Pridevex.ZWave.CommandClasses.Types.Battery
                        dev.iomisc = ""
                    ElseIf dev.iomisc.Trim.ToLower = "temperature" Then
                        dev.ZWave_CommandClass = Pridevex.ZWave.CommandClasses.Types.SensorMultiLevel
                        dev.ZWave_CommandClass_Instance = 3
                        dev.iomisc = ""
                    ElseIf dev.iomisc.Trim.ToLower = "light" Then
                        dev.ZWave_CommandClass = Pridevex.ZWave.CommandClasses.Types.SensorMultiLevel
                        dev.ZWave_CommandClass_Instance = 2
                        dev.iomisc = ""
                    End If
                End If

                ltmp = "dv.iotype"
                If Not CheckNull(dr("iotype")) Then
                    dev.iotype = dr("iotype")
                Else
                    dev.iotype = 0
                End If

                ltmp = "dv.location"
                If Not CheckNull(dr("location")) Then
                    dev.location = Trim(dr("location"))
                Else
                    dev.location = ""
                End If

                ' Columns added in later database versions are read only when DBVersion_from_DB is
                ' above the version that introduced them. For older files, the field keeps
                ' whatever a new DeviceClass starts with.
                If DBVersion_from_DB > 5 Then
                    ltmp = "dv.location2"
                    If Not CheckNull(dr("location2")) Then
                        dev.location2 = Trim(dr("location2"))
                    Else
                        dev.location2 = ""
                    End If
                End If

                ltmp = "dv.misc"
                If Not CheckNull(dr("misc")) Then
                    dev.misc = dr("misc")
                Else
                    dev.misc = 0
                End If

                ltmp = "dv.name"
                If Not CheckNull(dr("Name")) Then
                    dev.Name = Trim(dr("Name"))
                Else
                    ' A null name gets placeholder text rather than an empty string. This matters
                    ' because GetDeviceRef skips devices whose name is blank.
                    dev.Name = "no name in config"
                End If

                ltmp = "dv.sldim"
                If Not CheckNull(dr("sldim")) Then
                    dev.sldim = dr("sldim")
                Else
                    dev.sldim = 0
                End If

                ltmp = "dv.status_support"
                If Not CheckNull(dr("status_support")) Then
                    dev.status_support = dr("status_support")
                Else
                    dev.status_support = False
                End If

                ltmp = "dv.ui_action"
                If Not CheckNull(dr("ui_action")) Then
                    dev.ui_action = Trim(dr("ui_action"))
                Else
                    dev.ui_action = ""
                End If

                ltmp = "dv.buttons"
                If Not CheckNull(dr("buttons")) Then
                    dev.buttons = Trim(dr("buttons")) 'store these in the SLObject
                Else
                    dev.buttons = ""
                End If

                ltmp = "dv.values"
                If Not CheckNull(dr("values")) Then
                    dev.values = Trim(dr("values")) 'store these in the SLObject
                Else
                    dev.values = ""
                End If

                ltmp = "dv.zwave_nodeid"
                If Not CheckNull(dr("zwave_nodeid")) Then
                    dev.zwave_nodeid = dr("zwave_nodeid")
                Else
                    dev.zwave_nodeid = 0
                End If

                ltmp = "dv.zwave_nodetype"
                If Not CheckNull(dr("zwave_nodetype")) Then
                    dev.zwave_nodetype = dr("zwave_nodetype")
                Else
                    dev.zwave_nodetype = ZW_Constants.ZW_GENERIC_DEVICE_CLASS.GENERIC_TYPE_SPECIFIC_TYPE_NOT_USED
                End If

                ltmp = "dv.zwave_pollrate"
                If Not CheckNull(dr("zwave_pollrate")) Then
                    dev.zwave_pollrate = dr("zwave_pollrate")
                Else
                    dev.zwave_pollrate = 0
                End If

                ltmp = "dv.zwave_polltimer"
                If Not CheckNull(dr("zwave_polltimer")) Then
                    dev.zwave_polltimer = dr("zwave_polltimer")
                Else
                    dev.zwave_polltimer = 0
                End If

                If DBVersion_from_DB > 4 Then
                    ltmp = "dv.zwave_mfg_id"
                    If Not CheckNull(dr("zwave_mfg_id")) Then
                        dev.zwave_MFG_ID = dr("zwave_mfg_id")
                    Else
                        dev.zwave_MFG_ID = 0
                    End If

                    ltmp = "dv.zwave_mfg_prod_id"
                    If Not CheckNull(dr("zwave_mfg_prod_id")) Then
                        dev.zwave_MFG_Prod_ID = dr("zwave_mfg_prod_id")
                    Else
                        dev.zwave_MFG_Prod_ID = 0
                    End If

                    ltmp = "dv.zwave_mfg_prod_type"
                    If Not CheckNull(dr("zwave_mfg_prod_type")) Then
                        dev.zwave_MFG_Prod_Type = dr("zwave_mfg_prod_type")
                    Else
                        dev.zwave_MFG_Prod_Type = 0
                    End If
                End If

                If DBVersion_from_DB > 10 Then
                    ltmp = "dv.zwave_classes"
                    If Not CheckNull(dr("zwave_classes")) Then
                        dev.ZWave_Classes_Set_String = dr("zwave_classes")
                    Else
                        dev.ZWave_Classes_Set_String = ""
                    End If
                End If

                If DBVersion_from_DB > 39 Then
                    ltmp = "dv.ZWave_Classes_Secure"
                    If Not CheckNull(dr("ZWave_Classes_Secure")) Then
                        dev.ZWave_Classes_Set_String_Secure = dr("ZWave_Classes_Secure")
                    Else
                        dev.ZWave_Classes_Set_String_Secure = ""
                    End If
                End If

                If DBVersion_from_DB > 15 Then
                    ltmp = "dv.zwave_max_groups"
                    If Not CheckNull(dr("zwave_max_groups")) Then
                        dev.zwave_max_groups = dr("zwave_max_groups")
                    Else
                        dev.zwave_max_groups = 0
                    End If
                End If

                If DBVersion_from_DB > 17 Then
                    ltmp = "dv.zwave_scene_button"
                    If Not CheckNull(dr("zwave_scene_button")) Then
                        dev.zwave_scene_button = dr("zwave_scene_button")
                    Else
                        dev.zwave_scene_button = 0
                    End If
                End If

                ' And binds tighter than Or, so this reads as (above 17 and below 27) or above 29.
                ' For example, version 20 reads the column, versions 28 and 29 skip it, and
                ' version 30 reads it again.
                If (DBVersion_from_DB > 17) And (DBVersion_from_DB < 27) Or (DBVersion_from_DB > 29) Then
                    ltmp = "dv.zwave_scene_nodes"
                    If Not CheckNull(dr("zwave_scene_nodes")) Then
                        dev.ZWave_Scene_Manual = dr("zwave_scene_nodes")
                    Else
                        dev.ZWave_Scene_Manual = ""
                    End If
                End If

                If DBVersion_from_DB > 26 Then
                    ltmp = "dv.zwave_scene_name"
                    If Not CheckNull(dr("zwave_scene_name")) Then
                        dev.ZWave_Scene_Named = dr("zwave_scene_name")
                    Else
                        dev.ZWave_Scene_Named = ""
                    End If
                End If

                If DBVersion_from_DB > 26 Then
                    ltmp = "dv.zwave_scene_number"
                    If Not CheckNull(dr("zwave_scene_number")) Then
                        dev.ZWave_Scene_Number = dr("zwave_scene_number")
                    Else
                        ' A null scene number defaults to -1, unlike the 0 used for most numeric
                        ' columns.
                        dev.ZWave_Scene_Number = -1
                    End If
                End If

                If DBVersion_from_DB > 34 Then

                    ltmp = "dv.ZWave_Node_Version"
                    If Not CheckNull(dr("ZWave_Node_Version")) Then
                        dev.ZWave_Node_Version = dr("ZWave_Node_Version")
                    Else
                        dev.ZWave_Node_Version = ""
                    End If

                    ltmp = "dv.ZWave_Assoc_Groups"
                    If Not CheckNull(dr("ZWave_Assoc_Groups")) Then
                        dev.ZWave_Assoc_Groups_SET_String = dr("ZWave_Assoc_Groups")
                    Else
                        dev.ZWave_Assoc_Groups_SET_String = ""
                    End If
                    ' Once the stored group list has been assigned, a count above 0 marks the
                    ' group limits as already known.
                    If dev.ZWave_Assoc_Groups_Count > 0 Then
                        dev.ZWave_Got_Assoc_Group_Limits = True
                    End If
                    'this is a kludge to get around some earlier code reading the number of assoc groups from the old sqlite database

                    If dev.ZWave_Assoc_Groups_Count = 0 And dev.zwave_max_groups > 0 Then
                        ' When no group list was stored but a maximum was, a list from 1 to that
                        ' maximum is built, except when the maximum is 255, which leaves the list
                        ' empty. For example, zwave_max_groups 3 gives "1,2,3". Only files above
                        ' version 34 reach this step, and the maximum itself is read only from
                        ' files above version 15.
                        If Not dev.zwave_max_groups = 255 Then
                            Dim s1 As String = ""
                            For assoc_group As Integer = 1 To dev.zwave_max_groups
                                If s1.Trim = "" Then
                                    s1 = assoc_group.ToString
                                Else
                                    s1 = s1 & "," & assoc_group.ToString
                                End If
                            Next
                            dev.ZWave_Assoc_Groups_SET_String = s1
                            dev.ZWave_Got_Assoc_Group_Limits = True 'set flag that we already got them
                        End If
                    End If
                End If

                ltmp = "dv.graphics"
                If Not CheckNull(dr("graphics")) Then
                    dev.graphics = Trim(dr("graphics"))
                Else
                    dev.graphics = ""
                End If

                ltmp = "dv.UserNote"
                If Not CheckNull(dr("UserNote")) Then
                    dev.UserNote = dr("UserNote")
                Else
                    dev.UserNote = ""
                End If

                If DBVersion_from_DB > 18 Then
                    ltmp = "dv.AssociatedDevices"
                    If Not CheckNull(dr("AssociatedDevices")) Then
                        dev.AssociatedDevices = dr("AssociatedDevices")
                    Else
                        dev.AssociatedDevices = ""
                    End If
                End If

                ' Files above version 31 store the manual-scene flag directly, with True as the
                ' default for null. Older files derive it from the scene name: "!manual!" in any
                ' case, or a blank name, means manual, and anything else means named. A name still
                ' Nothing because its column was not read, at version 26 or below, is treated as
                ' blank.
                If DBVersion_from_DB > 31 Then
                    ltmp = "dv.zwave_scene_mode_manual"
                    If Not CheckNull(dr("zwave_scene_mode_manual")) Then
                        dev.ZWave_Scene_Is_Manual = dr("zwave_scene_mode_manual")
                    Else
                        dev.ZWave_Scene_Is_Manual = True
                    End If
                Else
                    If dev.ZWave_Scene_Named Is Nothing Then dev.ZWave_Scene_Named = ""
                    If dev.ZWave_Scene_Named.Trim.ToLower = "!manual!" Then
                        dev.ZWave_Scene_Is_Manual = True
                    ElseIf dev.ZWave_Scene_Named.Trim = "" Then
                        dev.ZWave_Scene_Is_Manual = True
                    Else
                        dev.ZWave_Scene_Is_Manual = False
                    End If
                End If

                If DBVersion_from_DB > 19 Then
                    ltmp = "dv.zwave_remote_id"
                    ' From here on, each version-gated column has its own Try with an empty Catch.
                    ' An error on one column leaves that field unset and moves to the next column
                    ' instead of aborting the whole device load.
                    Try
                        If Not CheckNull(dr("zwave_remote_id")) Then
                            dev.zwave_remote_id = dr("zwave_remote_id")
                        Else
                            dev.zwave_remote_id = 0
                        End If
                    Catch ex As Exception
                    End Try

                End If

                If DBVersion_from_DB > 36 Then
                    ltmp = "dv.ZWave_GRI"
                    Try
                        If Not CheckNull(dr("ZWave_GRI")) Then
                            ' A non-null value is stored through the string form of the field, and
                            ' a null clears the byte form to Nothing. The ZWave_Support column
                            ' below follows the same pattern.
                            dev.ZWave_GRI_String = dr("ZWave_GRI")
                        Else
                            dev.ZWave_GRI_Bytes = Nothing
                        End If
                    Catch ex As Exception
                    End Try

                End If

                If DBVersion_from_DB > 40 Then
                    ltmp = "dv.ZWave_Support"
                    Try
                        If Not CheckNull(dr("ZWave_Support")) Then
                            dev.ZWave_Support_String = dr("ZWave_Support")
                        Else
                            dev.ZWave_Support_Bytes = Nothing
                        End If
                    Catch ex As Exception
                    End Try

                End If

                If DBVersion_from_DB > 38 Then
                    '***********************************************
                    ltmp = "dv.ZWave_CommandClass"
                    Try
                        If Not CheckNull(dr("ZWave_CommandClass")) Then
                            dev.ZWave_CommandClass = dr("ZWave_CommandClass")
                        Else
                            dev.ZWave_CommandClass = 0
                        End If
                    Catch ex As Exception
                    End Try

                    ltmp = "dv.ZWave_CommandClass_Instance"
                    Try
                        If Not CheckNull(dr("ZWave_CommandClass_Instance")) Then
                            dev.ZWave_CommandClass_Instance = dr("ZWave_CommandClass_Instance")
                        Else
                            dev.ZWave_CommandClass_Instance = 0
                        End If
                    Catch ex As Exception
                    End Try

                    '***********************************************
                    ltmp = "dv.ZWave_SensorType"
                    Try
                        If Not CheckNull(dr("ZWave_SensorType")) Then
                            dev.ZWave_SensorType = dr("ZWave_SensorType")
                        Else
                            ' -1 is the null default for sensor type and, below, for sensor
                            ' subtype, while command class and instance default to 0.
                            dev.ZWave_SensorType = -1
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If DBVersion_from_DB > 41 Then
                    ltmp = "dv.ZWave_SensorSubType"
                    Try
                        If Not CheckNull(dr("ZWave_SensorSubType")) Then
                            dev.ZWave_SensorSubType = dr("ZWave_SensorSubType")
                        Else
                            dev.ZWave_SensorSubType = -1
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If DBVersion_from_DB > 39 Then
                    ltmp = "dv.ZWave_IsSecure"
                    Try
                        If Not CheckNull(dr("ZWave_IsSecure")) Then
                            dev.ZWave_IsSecure = dr("ZWave_IsSecure")
                        Else
                            dev.ZWave_IsSecure = False
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If DBVersion_from_DB > 43 Then
                    ltmp = "ZWave_WakeUp_Supported"
                    Try
                        If Not CheckNull(dr("ZWave_WakeUp_Supported")) Then
                            dev.ZWave_WakeUp_Supported_String = dr("ZWave_WakeUp_Supported")
                        Else
                            dev.ZWave_WakeUp_Supported_String = ""
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If DBVersion_from_DB > 45 Then
                    ltmp = "ZWave_CommandClass_Version"
                    Try
                        If Not CheckNull(dr("ZWave_CommandClass_Version")) Then
                            dev.ZWave_CommandClass_Version = dr("ZWave_CommandClass_Version")
                        Else
                            dev.ZWave_CommandClass_Version = 0
                        End If
                    Catch ex As Exception
                    End Try

                    ltmp = "ZWave_SensorScale"
                    Try
                        If Not CheckNull(dr("ZWave_SensorScale")) Then
                            dev.ZWave_SensorScale = dr("ZWave_SensorScale")
                        Else
                            dev.ZWave_SensorScale = 0
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' A new CustomStatus is made for every device. CS_Status is read for every
                ' version, and ItemStatus starts as an empty Collection.
                dev.CustomStatus = New CustomStatus

                ltmp = "dv.CustomStatus.status"
                If Not CheckNull(dr("CS_Status")) Then
                    dev.CustomStatus.status = CInt(dr("CS_Status"))
                Else
                    dev.CustomStatus.status = 0
                End If

                dev.CustomStatus.ItemStatus = New Collection
                ' The device is added only after all its columns were read, so a row skipped
                ' earlier never reaches this call.
                DV_Request(Module1.DeviceList_Request.Add_Device, dev)

            Next
            WriteMon(step_string, rows.ToString & " total devices loaded.")
        Catch ex As Exception
            ' An exception not caught per column ends the whole load here with False. Devices
            ' added before it stay in the list.
            WriteMon(step_string, "Exception error loading devices (" & ltmp & "): " & ex.Message)
            retc = False
            GoTo cleanup
        End Try

        ' Get data from events
        EV_Request(Module1.EventList_Request.z_Clear_Event_List, 0) 'clear the events list
        ' The event list is cleared first, and each event is added only at eval_next after its
        ' actions and conditions. Lookups made while reading an event therefore see only the
        ' events before it.
        ltmp = ""
        WriteMon(step_string, "Loading Events...")
        Dim dse As DataSet = Nothing
        Try
            dse = HSDB.GetEvents("evref")
            ' A missing events DataSet or Events table jumps straight to el_eof, which still
            ' returns True with the devices already loaded.
            If (dse Is Nothing) Then 'no events to load
                GoTo el_eof 'no events in the database... not fatal
            End If

            Dim te As DataTable = dse.Tables.Item("Events")
            If te Is Nothing Then
                GoTo el_eof 'no events in the database... not fatal
            End If

            Dim dre As DataRow 'data row
            Dim actds As DataTable = Nothing 'data set
            Dim condds As DataTable = Nothing 'data set

            ' tev_count is an Int16 like the device counter, so more than 32767 event rows would
            ' throw inside this Try and be logged as an event loading error.
            tev_count = 0

            ' Each event row builds a fresh EventClass with empty condition and action containers.
            ' An event with no matching rows therefore still has non-null collections, which
            ' CreateHS3DB relies on when it loops over actions.
            For Each dre In te.Rows
                tev_count = tev_count + 1 'increment events processed count

                tev = New EventClass
                tev.ev_conditions = New ArrayListSync
                tev.actions = New Collection

                vald = True 'initialize for this event

                ltmp = "ev.evref"
                EventOK = False
                ' The ref decides whether actions and conditions are read. A null or 0 ref gets a
                ' generated ref, a stored ref not yet in the event list is kept and clears vald,
                ' and a stored ref already in use is not assigned at all. For example, if two rows
                ' both hold evref 12, the first keeps 12 and the second keeps vald True.
                If CheckNull(dre("evref")) Then
                    tev.evref = GenEvRef()
                Else
                    If (dre("evref") = 0) Then
                        tev.evref = GenEvRef()
                    ElseIf CheckEvRefUnused(dre("evref")) Then
                        tev.evref = CInt(dre("evref"))
                        vald = False
                    End If
                End If

                ltmp = "ev.dtmf"
                If Not CheckNull(dre("dtmf")) Then
                    tev.dtmf = Trim(dre("dtmf"))
                Else
                    tev.dtmf = ""
                End If

                ltmp = "ev.ev_date"
                If Not CheckNull(dre("ev_date")) Then
                    tev.ev_date = Trim(dre("ev_date"))
                Else
                    tev.ev_date = ""
                End If

                ltmp = "ev.ev_time"
                If Not CheckNull(dre("ev_time")) Then
                    tev.ev_time = Trim(dre("ev_time"))
                Else
                    tev.ev_time = ""
                End If

                ltmp = "ev.ev_trig_hc"
                If Not CheckNull(dre("ev_trig_hc")) Then
                    tev.ev_trig_hc = Trim(dre("ev_trig_hc"))
                Else
                    tev.ev_trig_hc = ""
                End If

                ltmp = "ev.ev_trig_dc"
                If Not CheckNull(dre("ev_trig_dc")) Then
                    tev.ev_trig_dc = Trim(dre("ev_trig_dc"))
                Else
                    tev.ev_trig_dc = ""
                End If

                ltmp = "ev.misc"
                If Not CheckNull(dre("misc")) Then
                    tev.misc = dre("misc")
                Else
                    tev.misc = 0
                End If

                ltmp = "ev.Name"
                If Not CheckNull(dre("name")) Then
                    tev.Name = Trim(dre("name"))
                Else
                    tev.Name = ""
                End If

                ltmp = "ev.ev_abs_time"
                If Not CheckNull(dre("ev_abs_time")) Then
                    tev.ev_abs_time = dre("ev_abs_time")
                Else
                    ' A null trigger kind is treated as a time trigger, so CreateHS3DB will try to
                    ' parse ev_time for such an event.
                    tev.ev_abs_time = trigger_type_values.TYPE_TIME
                End If

                ltmp = "ev.ev_offset"
                If Not CheckNull(dre("ev_offset")) Then
                    tev.ev_offset = Trim(dre("ev_offset"))
                Else
                    tev.ev_offset = ""
                End If

                ltmp = "ev.ev_days"
                If Not CheckNull(dre("ev_days")) Then
                    tev.ev_days = dre("ev_days")
                Else
                    tev.ev_days = 0
                End If

                ltmp = "ev.ev_trig_func"
                If Not CheckNull(dre("ev_trig_func")) Then
                    tev.ev_trig_func = dre("ev_trig_func")
                Else
                    tev.ev_trig_func = 0
                End If

                ltmp = "ev.ev_offset_before"
                If Not CheckNull(dre("ev_offset_before")) Then
                    tev.ev_offset_before = dre("ev_offset_before")
                Else
                    tev.ev_offset_before = False
                End If

                ltmp = "ev.popfrom"
                If Not CheckNull(dre("popfrom")) Then
                    tev.popfrom = Trim(dre("popfrom"))
                Else
                    tev.popfrom = ""
                End If

                ltmp = "ev.rec_secs"
                If Not CheckNull(dre("rec_secs")) Then
                    tev.rec_secs = dre("rec_secs")
                Else
                    tev.rec_secs = 0
                End If

                ltmp = "ev.rec_secs_tmp"
                If Not CheckNull(dre("rec_secs_tmp")) Then
                    tev.rec_secs_tmp = dre("rec_secs_tmp")
                Else
                    tev.rec_secs_tmp = 0
                End If

                ltmp = "ev.vcmd"
                If Not CheckNull(dre("vcmd")) Then
                    tev.vcmd = Trim(dre("vcmd"))
                Else
                    tev.vcmd = ""
                End If

                ltmp = "ev.security_offset"
                If Not CheckNull(dre("security_offset")) Then
                    tev.security_offset = dre("security_offset")
                Else
                    tev.security_offset = 0
                End If

                ltmp = "ev.irmatch"
                If Not CheckNull(dre("irmatch")) Then
                    tev.irmatch = dre("irmatch")
                Else
                    tev.irmatch = 0
                End If

                ' The trimmed group and name are what FindRunEventActionReference later compares
                ' against when resolving run-event actions.
                ltmp = "ev.group"
                If Not CheckNull(dre("group")) Then
                    tev.group = Trim(dre("group"))
                Else
                    tev.group = ""
                End If

                ltmp = "ev.phone_event"
                If Not CheckNull(dre("phone_event")) Then
                    tev.phone_event = dre("phone_event")
                Else
                    tev.phone_event = 0
                End If

                ltmp = "ev.phone_line"
                If Not CheckNull(dre("phone_line")) Then
                    tev.phone_line = dre("phone_line")
                Else
                    tev.phone_line = 0
                End If

                ltmp = "ev.misc2"
                If Not CheckNull(dre("misc2")) Then
                    tev.misc2 = dre("misc2")
                Else
                    tev.misc2 = 0
                End If

                ltmp = "ev.rec_mins"
                If Not CheckNull(dre("rec_mins")) Then
                    tev.rec_mins = dre("rec_mins")
                Else
                    tev.rec_mins = 0
                End If

                If DBVersion_from_DB > 7 Then
                    ltmp = "ev.rec_last"
                    If Not CheckNull(dre("rec_last")) Then
                        tev.rec_last = dre("rec_last")
                    Else
                        tev.rec_last = Now
                    End If

                End If

                ltmp = "ev.pi_trig_name"
                If Not CheckNull(dre("pi_trig_name")) Then
                    tev.pi_trig_name = Trim(dre("pi_trig_name"))
                Else
                    tev.pi_trig_name = ""
                End If

                ltmp = "ev.pi_trigger"
                If Not CheckNull(dre("pi_trigger")) Then
                    tev.pi_trigger = Trim(dre("pi_trigger"))
                Else
                    tev.pi_trigger = ""
                End If

                ltmp = "ev.pi_actions"
                If Not CheckNull(dre("pi_actions")) Then
                    tev.pi_actions = Trim(dre("pi_actions"))
                Else
                    tev.pi_actions = ""
                End If

                ltmp = "ev.retrigger_delay"
                If Not CheckNull(dre("retrigger_delay")) Then
                    tev.retrigger_delay = dre("retrigger_delay")
                Else
                    tev.retrigger_delay = 0
                End If

                ltmp = "ev.usernote"
                If Not CheckNull(dre("usernote")) Then
                    tev.UserNote = dre("usernote")
                Else
                    tev.UserNote = ""
                End If

                If DBVersion_from_DB > 9 Then
                    ltmp = "ev.IOMisc"
                    If Not CheckNull(dre("IOMisc")) Then
                        tev.IOMisc = dre("IOMisc")
                    Else
                        tev.IOMisc = ""
                    End If
                End If

                If DBVersion_from_DB > 8 Then
                    ltmp = "ev.last_trigger_time"
                    If Not CheckNull(dre("last_trigger_time")) Then
                        tev.last_trigger_time = dre("last_trigger_time")
                        ' A stored trigger time more than 90 minutes after the current time is
                        ' replaced by Date.MinValue, as a null one is. For example, at 10:00 a
                        ' stored 11:00 is kept and a stored 12:00 is reset.
                        If tev.last_trigger_time > Now.AddMinutes(90) Then
                            tev.last_trigger_time = Date.MinValue 'be sure this is in a valid range
                        End If
                    Else
                        tev.last_trigger_time = Date.MinValue
                    End If

                End If

                If DBVersion_from_DB > 14 Then
                    ltmp = "ev.dev_value_time"
                    If Not CheckNull(dre("dev_value_time")) Then
                        tev.dev_value_time = dre("dev_value_time")
                    Else
                        tev.dev_value_time = 0
                    End If
                End If

                ' The scene id column is read only for versions 22 to 29, and all other versions
                ' leave the field unset.
                If (DBVersion_from_DB > 21) And (DBVersion_from_DB < 30) Then
                    ltmp = "ev.zwave_scene_id"
                    If Not CheckNull(dre("zwave_scene_id")) Then
                        tev.zwave_scene_id = dre("zwave_scene_id")
                    Else
                        tev.zwave_scene_id = 0
                    End If

                End If

                '-------------------------------------------------
                If (vald And (Not EventOK)) Then 'busted event, so don't read its actions and conditions
                    ' EventOK is set False for each event and never set True in this method, so
                    ' this test reduces to vald. Events that got a generated ref, or whose stored
                    ' ref was already taken, jump to eval_next. They are still added, but with
                    ' empty action and condition lists.
                    WriteMon(step_string, "Error: An event was found with an invalid event reference.  The base event was loaded, conditions and actions were not.  Info follows...")
                    WriteMon(step_string, "------ Event Group/Name: " & tev.group & " " & tev.Name)
                    GoTo eval_next 'skip out on this one
                End If

                '-------------------------------------------------
                'Add event actions
                actds = dse.Tables.Item("EventActions")
                ' A missing EventActions table skips only the actions, and conditions are still
                ' read.
                If actds Is Nothing Then GoTo skip_actions

                Dim act_dr As DataRow

                ' The whole action table is scanned for every event, matching rows by evref, so
                ' rows whose evref belongs to no loaded event are never used. Matched actions are
                ' appended in table row order.
                For Each act_dr In actds.Rows
                    If act_dr("evref") = tev.evref Then 'add this row to the collection
                        Dim action As New EventActionClass
                        action.evref = tev.evref 'set this item.
                        Dim tmps As String

                        ltmp = "eva.action_order"
                        If Not CheckNull(act_dr("action_order")) Then
                            action.action_order = act_dr("action_order")
                        Else
                            ' A null order becomes one more than the highest order among this
                            ' event's actions added so far.
                            action.action_order = GenEvActOrder(tev)
                        End If

                        ltmp = "eva.action_type"
                        If Not CheckNull(act_dr("action_type")) Then
                            action.action_type = act_dr("action_type")
                        Else
                            action.action_type = 0
                        End If

                        ltmp = "eva.device_refs"
                        If convert_v4_event_actions_in_memory Then
                            action.device_refs = ""
                            If Not CheckNull(act_dr("device_refs")) Then
                                tmps = Trim(act_dr("device_refs")) 'load as device names
                                If (Len(tmps) > 0) Then
                                    Dim parts() As String = Split(tmps, ",")
                                    Dim u As Integer = UBound(parts)
                                    Dim tdev As DeviceClass = Nothing
                                    If u = 0 Then 'normal 1 device on the action, based on the name, look up the refer
                                        tdev = GetDeviceRef(tmps) 'find the device based on the name of the device
                                        If tdev Is Nothing Then
                                            GoTo device_ref_skip 'device not found based on name, don't convert the name to the ref
                                        End If
                                        action.device_refs = tdev.ref.ToString
                                    Else 'more than 1 device on this event. since this is before installation, lets re-load all devices
                                        For i As Short = 0 To u
                                            tdev = GetDeviceRef(parts(i).Trim)
                                            If tdev Is Nothing Then
                                                Continue For
                                            End If
                                            If Len(action.device_refs.Trim) = 0 Then
                                                action.device_refs = tdev.ref.ToString
                                            Else
                                                action.device_refs = action.device_refs & "," & tdev.ref.ToString
                                            End If
                                        Next
                                    End If
                                Else
                                    action.device_refs = ""
                                End If
                            Else
                                action.device_refs = ""
                            End If
                        Else
                            If Not CheckNull(act_dr("device_refs")) Then
                                action.device_refs = Trim(act_dr("device_refs"))
                            Else
                                action.device_refs = ""
                            End If
                        End If
device_ref_skip:
                        ltmp = "eva.device_dimval"
                        If Not CheckNull(act_dr("device_dimval")) Then
                            action.device_dimval = act_dr("device_dimval")
                        Else
                            action.device_dimval = 0
                        End If

                        ltmp = "eva.device_dimto"
                        If Not CheckNull(act_dr("device_dimto")) Then
                            action.device_dimto = act_dr("device_dimto")
                        Else
                            ' A null dim mode defaults to DIMTO_RELATIVE, not to 0.
                            action.device_dimto = device_dimto_value.DIMTO_RELATIVE
                        End If

                        ltmp = "eva.device_string"
                        If Not CheckNull(act_dr("device_string")) Then
                            action.device_string = Trim(act_dr("device_string"))
                        Else
                            action.device_string = ""
                        End If

                        ltmp = ("eva.device_value")
                        If Not CheckNull(act_dr("device_value")) Then
                            action.device_value = act_dr("device_value")
                        Else
                            action.device_value = 0
                        End If

                        ltmp = ("eva.device_command")
                        If Not CheckNull(act_dr("device_command")) Then
                            action.device_command = act_dr("device_command")
                        Else
                            action.device_command = 17
                        End If

                        ltmp = ("eva.speak_string")
                        If Not CheckNull(act_dr("speak_string")) Then
                            action.speak_string = Trim(act_dr("speak_string"))
                        Else
                            action.speak_string = ""
                        End If

                        ltmp = ("eva.wave_file")
                        If Not CheckNull(act_dr("wave_file")) Then
                            action.wave_file = Trim(act_dr("wave_file"))
                        Else
                            action.wave_file = ""
                        End If

                        ltmp = ("eva.audio_host")
                        If Not CheckNull(act_dr("audio_host")) Then
                            action.audio_host = Trim(act_dr("audio_host"))
                        Else
                            action.audio_host = ""
                        End If

                        ltmp = ("eva.audio_wait")
                        If Not CheckNull(act_dr("audio_wait")) Then
                            action.audio_wait = act_dr("audio_wait")
                        Else
                            action.audio_wait = False
                        End If

                        ltmp = ("eva.therm_heat_setpoint")
                        If Not CheckNull(act_dr("therm_heat_setpoint")) Then
                            action.therm_heat_setpoint = act_dr("therm_heat_setpoint")
                        Else
                            action.therm_heat_setpoint = 0
                        End If

                        ltmp = ("eva.therm_cool_setpoint")
                        If Not CheckNull(act_dr("therm_cool_setpoint")) Then
                            action.therm_cool_setpoint = act_dr("therm_cool_setpoint")
                        Else
                            action.therm_cool_setpoint = 0
                        End If

                        ltmp = ("eva.therm_mode")
                        If Not CheckNull(act_dr("therm_mode")) Then
                            action.therm_mode = act_dr("therm_mode")
                        Else
                            action.therm_mode = 0
                        End If

                        ltmp = ("eva.therm_action")
                        If Not CheckNull(act_dr("therm_action")) Then
                            action.therm_action = act_dr("therm_action")
                        Else
                            action.therm_action = action_thermostat_value.ACTION_THERM_SETMODE_OFF
                        End If


                        ltmp = "eva.launch_application"
                        If Not CheckNull(act_dr("launch_application")) Then
                            action.launch_application = Trim(act_dr("launch_application"))
                        Else
                            action.launch_application = ""
                        End If

                        ltmp = "eva.launch_application_params"
                        If Not CheckNull(act_dr("launch_application_params")) Then
                            action.launch_application_params = Trim(act_dr("launch_application_params"))
                        Else
                            action.launch_application_params = ""
                        End If

                        ltmp = ("eva.email_subject")
                        If Not CheckNull(act_dr("email_subject")) Then
                            action.email_subject = Trim(act_dr("email_subject"))
                        Else
                            action.email_subject = ""
                        End If

                        ltmp = ("eva.email_body")
                        If Not CheckNull(act_dr("email_body")) Then
                            action.email_body = Trim(act_dr("email_body"))
                        Else
                            action.email_body = ""
                        End If

                        ltmp = ("eva.email_from")
                        If Not CheckNull(act_dr("email_from")) Then
                            action.email_from = Trim(act_dr("email_from"))
                        Else
                            action.email_from = ""
                        End If

                        ltmp = "eva.email_attachment"
                        If Not CheckNull(act_dr("email_attachment")) Then
                            action.email_attachment = Trim(act_dr("email_attachment"))
                        Else
                            action.email_attachment = ""
                        End If

                        ltmp = ("eva.email_to")
                        If Not CheckNull(act_dr("email_to")) Then
                            action.email_to = Trim(act_dr("email_to"))
                        Else
                            action.email_to = ""
                        End If

                        ltmp = ("eva.infrared")
                        If Not CheckNull(act_dr("infrared")) Then
                            action.infrared = Trim(act_dr("infrared"))
                        Else
                            action.infrared = ""
                        End If

                        ltmp = "eva.script"
                        If Not CheckNull(act_dr("script")) Then
                            action.script = Trim(act_dr("script"))
                        Else
                            action.script = ""
                        End If

                        ltmp = ("eva.speaker_message")
                        If Not CheckNull(act_dr("speaker_message")) Then
                            action.speaker_message = Trim(act_dr("speaker_message"))
                        Else
                            action.speaker_message = ""
                        End If

                        ltmp = ("eva.dial_connection_name")
                        If Not CheckNull(act_dr("dial_connection_name")) Then
                            action.dial_connection_name = Trim(act_dr("dial_connection_name"))
                        Else
                            action.dial_connection_name = ""
                        End If

                        ltmp = "eva.pi_actions"
                        If Not CheckNull(act_dr("pi_actions")) Then
                            action.pi_actions = Trim(act_dr("pi_actions"))
                        Else
                            action.pi_actions = ""
                        End If

                        ltmp = "eva.wait_minutes"
                        If Not CheckNull(act_dr("wait_minutes")) Then
                            action.wait_minutes = act_dr("wait_minutes")
                        Else
                            action.wait_minutes = 0
                        End If

                        ltmp = "eva.wait_seconds"
                        If Not CheckNull(act_dr("wait_seconds")) Then
                            action.wait_seconds = act_dr("wait_seconds")
                        Else
                            action.wait_seconds = 0
                        End If

                        ltmp = "eva.wait_ms"
                        If Not CheckNull(act_dr("wait_ms")) Then
                            action.wait_ms = act_dr("wait_ms")
                        Else
                            action.wait_ms = 0
                        End If

                        ltmp = ("eva.cancel_event_name")
                        If Not CheckNull(act_dr("cancel_event_name")) Then
                            action.cancel_event_name = act_dr("cancel_event_name")
                        Else
                            action.cancel_event_name = ""
                        End If

                        ltmp = "eva.delay_hours"
                        If Not CheckNull(act_dr("delay_hours")) Then
                            action.delay_hours = act_dr("delay_hours")
                        Else
                            action.delay_hours = 0
                        End If

                        ltmp = "eva.delay_minutes"
                        If Not CheckNull(act_dr("delay_minutes")) Then
                            action.delay_minutes = act_dr("delay_minutes")
                        Else
                            action.delay_minutes = 0
                        End If

                        ltmp = "eva.delay_seconds"
                        If Not CheckNull(act_dr("delay_seconds")) Then
                            action.delay_seconds = act_dr("delay_seconds")
                        Else
                            action.delay_seconds = 0
                        End If

                        ltmp = "eva.run_event_ref"
                        action.run_event_ref_temp = ""
                        If Not CheckNull(act_dr("run_event_ref")) Then
                            action.run_event_ref_temp = act_dr("run_event_ref")
                            ' The run-event target is stored as text, and the raw text is kept in
                            ' run_event_ref_temp. The exact value "||||0" maps to 0. Anything else
                            ' goes to FindRunEventActionReference, which can match only events
                            ' loaded before this one.
                            If action.run_event_ref_temp = "||||0" Then
                                action.run_event_ref = 0
                            Else
                                action.run_event_ref = FindRunEventActionReference(action.run_event_ref_temp)
                            End If
                        Else
                            action.run_event_ref = 0
                        End If

                        ltmp = "eva.script_wait"
                        If Not CheckNull(act_dr("script_wait")) Then
                            action.script_wait = act_dr("script_wait")
                        Else
                            action.script_wait = False
                        End If

                        ' script_single_instance exists above version 2, the phone settings above
                        ' version 3 and the Z-Wave action columns above version 30. Older files
                        ' leave these fields unset.
                        If DBVersion_from_DB > 2 Then
                            If Not CheckNull(act_dr("script_single_instance")) Then
                                action.script_single_instance = act_dr("script_single_instance")
                            Else
                                action.script_single_instance = False
                            End If
                        End If

                        If DBVersion_from_DB > 3 Then

                            If Not CheckNull(act_dr("phone_action")) Then
                                action.phone_action = act_dr("phone_action")
                            Else
                                action.phone_action = phone_action_values.NO_ACTION
                            End If

                            If Not CheckNull(act_dr("speak_to_phone")) Then
                                action.speak_to_phone = act_dr("speak_to_phone")
                            Else
                                action.speak_to_phone = False
                            End If

                            If Not CheckNull(act_dr("phone_ring_count")) Then
                                action.phone_ring_count = act_dr("phone_ring_count")
                            Else
                                action.phone_ring_count = 8
                            End If

                            If Not CheckNull(act_dr("phone_greeting")) Then
                                action.phone_greeting = act_dr("phone_greeting")
                            Else
                                action.phone_greeting = ""
                            End If

                            If Not CheckNull(act_dr("phone_dial_number")) Then
                                action.phone_dial_number = act_dr("phone_dial_number")
                            Else
                                action.phone_dial_number = ""
                            End If

                            If Not CheckNull(act_dr("phone_dial_speak")) Then
                                action.phone_dial_speak = act_dr("phone_dial_speak")
                            Else
                                action.phone_dial_speak = ""
                            End If

                            If Not CheckNull(act_dr("phone_ring_timeout")) Then
                                action.phone_ring_timeout = act_dr("phone_ring_timeout")
                            Else
                                action.phone_ring_timeout = 20
                            End If

                            If Not CheckNull(act_dr("phone_ring_speak")) Then
                                action.phone_ring_speak = act_dr("phone_ring_speak")
                            Else
                                action.phone_ring_speak = ""
                            End If

                            If Not CheckNull(act_dr("phone_ring_on_time")) Then
                                action.phone_ring_on_time = act_dr("phone_ring_on_time")
                            Else
                                action.phone_ring_on_time = 300
                            End If

                            If Not CheckNull(act_dr("phone_ring_off_time")) Then
                                action.phone_ring_off_time = act_dr("phone_ring_off_time")
                            Else
                                action.phone_ring_off_time = 200
                            End If

                            If Not CheckNull(act_dr("phone_line_number")) Then
                                action.phone_line_number = act_dr("phone_line_number")
                            Else
                                action.phone_line_number = 1
                            End If
                        End If

                        If DBVersion_from_DB > 30 Then
                            If Not CheckNull(act_dr("zwave_action_subtype")) Then
                                action.zwave_action_subtype = act_dr("zwave_action_subtype")
                            Else
                                action.zwave_action_subtype = 0
                            End If

                            If Not CheckNull(act_dr("zwave_action_ref")) Then
                                action.zwave_action_ref = act_dr("zwave_action_ref")
                            Else
                                action.zwave_action_ref = 0
                            End If

                            If Not CheckNull(act_dr("zwave_action_int")) Then
                                action.zwave_action_int = act_dr("zwave_action_int")
                            Else
                                action.zwave_action_int = 0
                            End If

                            If Not CheckNull(act_dr("zwave_action_string")) Then
                                action.zwave_action_string = act_dr("zwave_action_string")
                            Else
                                action.zwave_action_string = ""
                            End If
                        End If

                        ' With no key and no before or after position, Collection.Add appends, so
                        ' actions keep the order of their rows.
                        tev.actions.Add(action, , Nothing, Nothing)
                    End If
                Next

skip_actions:
                'Add Conditions
                Dim drc As DataRow
                ' Conditions are read even when the actions table was missing. A missing
                ' EventConditions table goes straight to eval_next.
                condds = dse.Tables.Item("EventConditions")

                If condds Is Nothing Then
                    GoTo eval_next
                End If

                ' As with actions, the whole conditions table is scanned for each event and rows
                ' are matched by evref.
                For Each drc In condds.Rows
                    If (drc.Item("evref") = tev.evref) Then
                        Dim ci As New EventConditionClass
                        ci.evref = tev.evref

                        ltmp = "cd.cond_order"
                        If Not CheckNull(drc("cond_order")) Then
                            ci.cond_order = drc("cond_order")
                        Else
                            ' A null order becomes one more than the highest order among
                            ' conditions already added to this event.
                            ci.cond_order = GenEvCondOrder(tev)
                        End If

                        ltmp = "cd.cond_type"
                        If Not CheckNull(drc("cond_type")) Then
                            ci.cond_type = drc("cond_type")
                        Else
                            ci.cond_type = 0
                        End If

                        If DBVersion_from_DB > 22 Then
                            ltmp = "cd.save_string"
                            If Not CheckNull(drc("save_string")) Then
                                ci.Save_String = Trim(drc("save_string"))
                            Else
                                ci.Save_String = ""
                            End If
                        End If

                        ltmp = "cd.condition"
                        If Not CheckNull(drc("condition")) Then
                            ci.condition = drc("condition")
                        Else
                            ' A null condition becomes -1, which is below 8 and so also goes
                            ' through the time clean-up below.
                            ci.condition = -1
                        End If

                        ltmp = "cd.time"
                        If Not CheckNull(drc("time")) Then
                            ci.time = Trim(drc("time"))
                            ' For condition values below 8, AM and PM are removed. When the part
                            ' before the first colon is empty or "0", only the part after that
                            ' colon is kept. For example, "0:45" becomes "45", and "1:30 PM"
                            ' becomes "1:30 " with a trailing space, because Trim ran before the
                            ' markers were removed. Text without a colon keeps its original form,
                            ' AM or PM included.
                            If ci.condition < 8 Then
                                Dim tstr As String
                                tstr = ci.time
                                tstr = Replace(UCase(tstr), "PM", "")
                                tstr = Replace(UCase(tstr), "AM", "")
                                If InStr(tstr, ":") <> 0 Then
                                    Dim tparts() As String = Split(tstr, ":")
                                    If tparts(0) = "" Or tparts(0) = "0" Then
                                        ci.time = tparts(1)
                                    Else
                                        ci.time = tstr
                                    End If
                                End If
                            End If
                        Else
                            ci.time = ""
                        End If

                        ltmp = "cd.dev_ref"
                        If Not CheckNull(drc("dev_ref")) Then
                            ci.dev_ref = drc("dev_ref")
                        Else
                            ci.dev_ref = 0.0
                        End If

                        ltmp = "cd.orindex"
                        If Not CheckNull(drc("orindex")) Then
                            ci.orindex = drc("orindex")
                        Else
                            ci.orindex = 0
                        End If

                        ltmp = "cd.plugin"
                        If Not CheckNull(drc("plugin")) Then
                            ci.plugin = Trim(drc("plugin"))
                        Else
                            ci.plugin = ""
                        End If

                        ' The four numeric parameters and two value strings exist only in files
                        ' above version 12, and the save string exists above version 22.
                        If DBVersion_from_DB > 12 Then
                            ltmp = "cd.cond_parm1"
                            If Not CheckNull(drc("cond_parm1")) Then
                                ci.cond_parm1 = drc("cond_parm1")
                            Else
                                ci.cond_parm1 = 0
                            End If

                            ltmp = "cd.cond_parm2"
                            If Not CheckNull(drc("cond_parm2")) Then
                                ci.cond_parm2 = drc("cond_parm2")
                            Else
                                ci.cond_parm2 = 0
                            End If

                            ltmp = "cd.cond_parm3"
                            If Not CheckNull(drc("cond_parm3")) Then
                                ci.cond_parm3 = drc("cond_parm3")
                            Else
                                ci.cond_parm3 = 0
                            End If

                            ltmp = "cd.cond_parm4"
                            If Not CheckNull(drc("cond_parm4")) Then
                                ci.cond_parm4 = drc("cond_parm4")
                            Else
                                ci.cond_parm4 = 0
                            End If

                            ltmp = "cd.cond_value1"
                            If Not CheckNull(drc("cond_value1")) Then
                                ci.cond_value1 = Trim(drc("cond_value1"))
                            Else
                                ci.cond_value1 = ""
                            End If

                            ltmp = "cd.cond_value2"
                            If Not CheckNull(drc("cond_value2")) Then
                                ci.cond_value2 = Trim(drc("cond_value2"))
                            Else
                                ci.cond_value2 = ""
                            End If

                        End If

                        'add the condition to the event item
                        tev.ev_conditions.Add(ci)

                    End If
                Next 'for all rows

                'back here when something is wrong with this event then continue
eval_next:
                ' Every event row reaches this add, including those that skipped actions or
                ' conditions. Only an exception stops the loop early.
                EV_Request(Module1.EventList_Request.Add_Event, tev)
            Next 'next event

            WriteMon(step_string, tev_count.ToString & " total events loaded.")
        Catch ex As Exception
            WriteMon(step_string, "Exception error loading events (" & ltmp & "): " & ex.Message)
            retc = False
            GoTo cleanup
        End Try

' Reached after the event loop or directly from the missing-table checks. The connection is closed
' here and again at cleanup, and the table references are released.
el_eof:     'end of event load
        HSDB.CDConnection()
        retc = True

        ' close our link to the db
        HSDB.CDConnection()
        ds = Nothing
        dse = Nothing
        dr = Nothing

' Every failure path but the unreadable version above reaches here with retc False, and the
' connection is closed. Only the path through el_eof returns True.
cleanup:
        HSDB.CDConnection()
        Return retc
    End Function

    ''' <summary>
    ''' Returns the first device, in enumerator order, whose combined location and name text equals
    ''' loc_name, ignoring case and outer spaces. For location "Kitchen", location2 "Upstairs" and
    ''' name "Lamp", any of "Kitchen Lamp", "Upstairs Lamp", "Kitchen Upstairs Lamp", "Upstairs
    ''' Kitchen Lamp" or "Kitchen\\Upstairs//Lamp" matches. An empty device list or blank input
    ''' returns Nothing at once.
    ''' </summary>
    Public Function GetDeviceRef(ByVal loc_name As String) As DeviceClass
        'look up the device based on the location and name of the device
        'it is a text string based on the first location then name
        'returns Nothing if not found
        Dim dv As DeviceClass = Nothing
        If DeviceListSL.Count = 0 Or loc_name.Trim = "" Then Return Nothing
        Try
            ' The enumerator comes from DV_Request and is walked until Finished, and Nothing
            ' entries are skipped.
            Dim de As clsDeviceEnumeration = CType(DV_Request(Module1.DeviceList_Request.Get_Enumerator, 0), clsDeviceEnumeration)

            Do While (de.Finished = False)
                dv = de.GetNext
                If dv Is Nothing Then Continue Do
                ' Missing locations are set to empty strings on the stored device itself, so the
                ' concatenations below never meet Nothing.
                If dv.location Is Nothing Then dv.location = ""
                If dv.location2 Is Nothing Then dv.location2 = ""

                If InStr(loc_name, "\\") > 0 Then
                    dv.Name = dv.Name
                End If

                If dv.Name.Trim = "" Then Continue Do

                ' The two single-location forms require that location to be non-blank. The
                ' three-part forms trim away blank parts, so a device with both locations blank
                ' and name "Lamp" still matches "Lamp" through the third form.
                If (((dv.location & " " & dv.Name).Trim.ToUpper = loc_name.Trim.ToUpper) And (Not (dv.location.Trim = ""))) Or _
                (((dv.location2 & " " & dv.Name).Trim.ToUpper = loc_name.Trim.ToUpper) And (Not (dv.location2.Trim = ""))) Or _
                ((dv.location & " " & dv.location2 & " " & dv.Name).Trim.ToUpper = loc_name.Trim.ToUpper) Or _
                ((dv.location & "\\" & dv.location2 & "//" & dv.Name).Trim.ToUpper = loc_name.Trim.ToUpper) Or _
                ((dv.location2 & " " & dv.location & " " & dv.Name).Trim.ToUpper = loc_name.Trim.ToUpper) Then
                    Return (dv) 'this is the device that matches
                End If
            Loop

        Catch ex As Exception
            ' An exception is logged and the method falls through to return Nothing, the same
            ' result as no match.
            WriteMon("Error", "GetDeviceRef error, " & ex.Message & ", " & ex.Source)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Reports whether an event ref is free by looking up "K" followed by the number in
    ''' EventListSL, so ref 12 looks up "K12". An empty list skips the lookup and counts as free.
    ''' Otherwise the ref is free only when the lookup yields Nothing.
    ''' </summary>
    Public Function CheckEvRefUnused(ByRef ref As Integer) As Boolean
        'we are testing this ref and seeing if it is able to be re-used.
        'if the reference is not in use, then we can set it, otherwise we will return an error
        Dim ev As EventClass = Nothing
        If (EventListSL.Count > 0) Then
            ev = CType(EventListSL.Item("K" & ref.ToString), EventClass)
        End If

        If (ev Is Nothing) Then
            Return (True)
        End If

        Return (False)
    End Function

    ''' <summary>
    ''' Turns stored run-event text into an event ref. Text without "||" is read as a plain number:
    ''' "17" gives 17 and non-numeric text gives 0. Text with "||" must split into at least three
    ''' parts, read as group, name and fallback number. Loaded events are searched for a
    ''' case-insensitive group and name match, and that event's ref is returned. Otherwise the third
    ''' part is used if numeric, else 0. For example, "Lights||Evening||42" gives the ref of a
    ''' loaded Evening event in group Lights, or 42 when none is loaded.
    ''' </summary>
    Private Function FindRunEventActionReference(ByRef sInput As String) As Integer
        Dim sref As Integer, fName As Boolean
        sref = 0
        fName = False
        Dim ev As EventClass = Nothing
        Dim pos As Integer = InStr(sInput, "||")
        Dim parts() As String
        If pos = 0 Then 'this should be a normal reference, any other way of doing this is broken
            If IsNumeric(sInput) Then
                Return (CInt(Val(sInput)))
            Else
                Return (0)
            End If
        Else
            parts = Split(sInput, "||")
            If UBound(parts) < 2 Then
                Return (0)
            End If
            ' The outer Do normally runs its body once and leaves through Exit Do. The inner loop
            ' stops at the first match, leaving ev on the matched event, and an exception while
            ' reading one entry moves on to the next.
            Do
                Try
                    Dim e As clsEventEnumeration = CType(EV_Request(Module1.EventList_Request.Get_Enumerator, 0), clsEventEnumeration)
                    Do While (e.Finished = False)
                        Try
                            ev = e.GetNext()
                            '
                            ' is this the one we are looking for ??

                            If (ev IsNot Nothing) Then
                                If (ev.group.ToLower() = parts(0).ToLower()) And (ev.Name.ToLower() = parts(1).ToLower()) Then
                                    fName = True
                                    Exit Do
                                End If
                            End If
                        Catch ex As Exception
                            Continue Do
                        End Try
                    Loop
                Catch ex As Exception
                    Continue Do
                End Try
                Exit Do
            Loop
            ' fName, not ev, decides the result, because after an unsuccessful search ev still
            ' holds the last event enumerated.
            If fName Then
                sref = ev.evref
                Return (sref)
            Else 'not got a name so we might get a number
                ' Val reads the number, so "42" gives 42. IsNumeric rejects text such as "x", and
                ' then 0 is returned.
                If IsNumeric(parts(2)) Then
                    Return (CInt(Val(parts(2))))
                Else
                    Return (sref)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies the GenEvActOrder rule to conditions: one more than the highest cond_order, or 1
    ''' when there are none, with Nothing entries ignored. For example, orders 2 and 5 give 6. It
    ''' creates the condition list when it is Nothing, so it can change the event passed in.
    ''' </summary>
    Public Function GenEvCondOrder(ByRef ev As EventClass) As Integer
        'generate the next sequential order value for a collection of conditions

        Dim ev_cond_order As Integer = 1
        Dim cond As EventConditionClass

        If (ev.ev_conditions Is Nothing) Then
            ev.ev_conditions = New ArrayListSync
        End If

        If (ev.ev_conditions.Count = 0) Then
            Return ev_cond_order
        End If

        ' The loop walks the list's Synchronized view rather than the ArrayListSync object itself.
        Dim item2 As ArrayList = ev.ev_conditions.Synchronized

        For Each cond In item2
            If cond IsNot Nothing Then
                If cond.cond_order > ev_cond_order Then
                    ev_cond_order = cond.cond_order
                End If
            End If
        Next

        ev_cond_order = ev_cond_order + 1

        Return ev_cond_order

    End Function

    ''' <summary>
    ''' The filter limits the dialog to .mdb files, the same extension LoadConfigDB insists on.
    ''' Cancelling leaves TxtIn unchanged.
    ''' </summary>
    Private Sub ButInFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButInFile.Click
        Dim openfiledialog As New OpenFileDialog
        openfiledialog.Filter = "HS2 MDB files (*.mdb)|*.mdb"
        Dim res As DialogResult = openfiledialog.ShowDialog()
        If res = Windows.Forms.DialogResult.OK Then
            TxtIn.Text = openfiledialog.FileName()
        End If
    End Sub

    ''' <summary>
    ''' Cancelling leaves TxtOut unchanged. Choosing an existing file makes CreateHS3DB import into
    ''' it and then save under a new name.
    ''' </summary>
    Private Sub ButOutFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOutFile.Click
        Dim savefiledialog As New SaveFileDialog
        savefiledialog.Filter = "HS3 HSD files (*.hsd)|*.hsd"
        Dim res As DialogResult = savefiledialog.ShowDialog()
        If res = Windows.Forms.DialogResult.OK Then
            TxtOut.Text = savefiledialog.FileName()
        End If
    End Sub
    ''' <summary>
    ''' Compares every process name, trimmed and upper-cased, with the name below. ProcessName
    ''' carries no .exe suffix. The scan runs only when UBound is above 0, that is, with at least
    ''' two processes. Assigning to the function name and then calling Exit Function returns True.
    ''' </summary>
    Public Function IsBravoBexRunning() As Boolean
        'return whether or not the program bravobex.exe is running on this computer
        Dim pa() As Process
        pa = Process.GetProcesses()

        If UBound(pa) > 0 Then
            For i = 0 To UBound(pa)
                Try
                    If pa(i).ProcessName.Trim.ToUpper = "BRAVOBEX" Then 'the program is running already
                        IsBravoBexRunning = True
                        Exit Function
                    End If
                Catch ex As Exception
                    ' Reading a name can throw for a process that ends during the scan. Whatever
                    ' Err.Number holds, control reaches the same Next, so the loop goes on to the
                    ' following process.
                    If Err.Number = 5 Then
                        Continue For
                    End If
                End Try
            Next
        End If

        Return False 'bravobex.exe is not running
    End Function
    Public Function IsHS3Running() As Boolean
        'return whether or not the program hs3.exe is running on this computer
        Dim pa() As Process
        pa = Process.GetProcesses()

        ' Same check as IsBravoBexRunning, with a different process name.
        If UBound(pa) > 0 Then
            For i = 0 To UBound(pa)
                Try
                    If pa(i).ProcessName.Trim.ToUpper = "HS3" Then 'the program is running already
                        IsHS3Running = True
                        Exit Function
                    End If
                Catch ex As Exception
                    If Err.Number = 5 Then
                        Continue For
                    End If
                End Try
            Next
        End If

        Return False 'hs3.exe is not running
    End Function

    ''' <summary>
    ''' BaseDirectory ends with a separator, so GetDirectoryName returns the application folder
    ''' itself: "C:\App\" gives "C:\App". The readme path is wrapped in double quotes and handed to
    ''' Process.Start to be opened through the shell.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Dim dpath As String = System.IO.Path.GetDirectoryName(System.AppDomain.CurrentDomain.BaseDirectory)
        Dim openstr As String = Chr(34) & dpath & "\readme.rtf" & Chr(34)
        Process.Start(openstr)

    End Sub
End Class
