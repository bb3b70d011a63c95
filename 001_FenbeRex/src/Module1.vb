' Keeps the program's events and devices in two shared SortedLists, keyed by "K" followed by a
' numeric ref. EV_Request and DV_Request are the entry points that add, find, delete and clear
' entries, and they wrap every list change in a SyncLock on the list's SyncRoot. GenEvRef and
' GenDevRef supply random unused refs when an object arrives with ref 0, or when an add fails and
' is retried. Errors are reported through WriteMon, which appends to a text box on Form1. The rest
' are helpers: hex-to-string decoding with an optional UTF-16 form, HTML tag stripping, a
' StringBuilder wrapper and an ArrayList whose mutators lock.
Imports System.Text

Module Module1

    ''' <summary>
    ''' Holds every registered event, keyed "K" plus its evref (ref 1234 is stored as "K1234"), with
    ''' the EventClass as value; EV_Request takes SyncRoot for each scan and change.
    ''' </summary>
    Public EventListSL As New SortedList

    Public gAPIWarning As Boolean = False

    ''' <summary>
    ''' Holds every device, keyed "K" plus its ref with the DeviceClass as value; GenDevRef probes
    ''' it to find a free ref and DV_Request locks it when adding, removing or clearing.
    ''' </summary>
    Public DeviceListSL As New SortedList()

    ''' <summary>
    ''' Bit flags, each a distinct power of two, so several can be combined with Or and tested with
    ''' And; 2 ^ 4 is computed as a Double and stored as the Integer 16.
    ''' </summary>
    Public Const MISC_SEND_EMAIL As Integer = 2 ^ 0
    Public Const MISC_SMART_ON As Integer = 2 ^ 1
    Public Const MISC_ALL_MAIL As Integer = 2 ^ 2
    Public Const MISC_VOICE_MICROPHONE_COMMAND As Integer = 2 ^ 3
    Public Const MISC_DEL_AFTER_TRIG As Integer = 2 ^ 4
    Public Const MISC_DISABLED As Integer = 2 ^ 5
    Public Const MISC_DOWNLOADABLE As Integer = 2 ^ 6
    Public Const MISC_APPLY_COND As Integer = 2 ^ 7
    Public Const MISC_ANY_X10 As Integer = 2 ^ 8
    Public Const MISC_SMART_GROUP As Integer = 2 ^ 9
    Public Const MISC_REC_REF_HOUR As Integer = 2 ^ 10
    Public Const MISC_GUESTS_CAN_TRIGGER As Integer = 2 ^ 11
    Public Const MISC_SECURITY As Integer = 2 ^ 12
    Public Const MISC_NO_RETRIGGER As Integer = 2 ^ 13
    Public Const MISC_EVNO_LOG As Integer = 2 ^ 14


    ''' <summary>
    ''' Second flag set that restarts at 2 ^ 0, so its values overlap the MISC_ set (both use 256 at
    ''' 2 ^ 8); a value must only be tested against the set it was built from.
    ''' </summary>
    Public Const MISC2_VOICE_PHONE_COMMAND As Integer = 2 ^ 0
    Public Const MISC2_VOICE_CONFIRM As Integer = 2 ^ 1
    Public Const MISC2_CHECK_CONDITIONS As Integer = 2 ^ 2
    Public Const MISC2_SCRIPT_SINGLE_INSTANCE As Integer = 2 ^ 3
    Public Const MISC2_DELAYED_ACTION As Integer = 2 ^ 4
    Public Const MISC2_REC_REF_HOUR_ONCE As Integer = 2 ^ 5
    Public Const MISC2_SPEAK_ASYNC As Integer = 2 ^ 6
    Public Const MISC2_INCLUDE_PF As Integer = 2 ^ 7
    Public Const MISC2_PRIORITY_EVENT As Integer = 2 ^ 8


    Public Const DBVersion As Integer = 46

    Public DBVersion_from_DB As Integer
    Public HSDB As BravoBexDB

    Public Const DEBUG_DATABASE As Integer = 2 ^ 8
    Public gDebug As Integer

    Public bDBCompact As Boolean = False

    Public ReadOnly en_US As New System.Globalization.CultureInfo("en-US")

    Public HSCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

    ''' <summary>
    ''' Request codes for DV_Request, which tests them with separate If blocks; any other value
    ''' reaches the end of the function and yields Nothing.
    ''' </summary>
    Public Enum DeviceList_Request
        Get_Enumerator = 1
        Add_Device = 2
        Delete_Device = 3
        z_Clear_Device_List = 99
    End Enum

    ''' <summary>
    ''' Request codes for EV_Request; value 4 is not defined and, like any other unknown value,
    ''' lands in Case Else, which logs an error.
    ''' </summary>
    Public Enum EventList_Request
        Get_Enumerator = 1
        Get_Event_By_Name = 2
        Get_Event_By_GroupAndName = 3
        Add_Event = 5
        Delete_Event_ByRef = 6
        Delete_Event_ByName = 7
        z_Clear_Event_List = 8
    End Enum

    Public gInConfigSave As Boolean = False

    ''' <summary>
    ''' While True, DV_Request does not log its general errors.
    ''' </summary>
    Public gInShutDown As Boolean = False

    Public CRYPTO_PW As String = "CRYPTO_PASSWORD_PLACEHOLDER"

    Public HE2 As HSCompWebTable

    Sub fDEBUG_ZW(ByVal msg As String)
    End Sub

    Public Function DeviceName(ByRef dv As Classes.DeviceClass) As String
        Return dv.Name
    End Function

    ''' <summary>
    ''' Draws random refs until one has no entry in DeviceListSL. When more than 9000 devices exist
    ''' it logs and exits, returning 0, the Integer default.
    ''' </summary>
    Function GenDevRef() As Integer

        Dim devx As Classes.DeviceClass = Nothing

        On Error Resume Next

        Dim valid As Boolean
        Dim newdevref As Integer

        If DeviceListSL.Count > 9000 Then
            WriteMon("Error", "Too many devices, cannot create more than 9000 devices")
            Exit Function
        End If

        While True

            Randomize()

            ' Rnd is in [0, 1), so 9999 * Rnd() + 1 is in [1, 10000) and Int gives 1 to 9999.
            newdevref = Int((9999 * Rnd()) + 1)

            ' Ref 1 is held back, so the refs this returns range from 2 to 9999.
            If newdevref = 0 Or newdevref = 1 Then GoTo trynext 'reserve enity #1

            ' An empty list cannot clash, so the first draw is taken without a lookup.
            If DeviceListSL.Count = 0 Then Return newdevref

            valid = False

            ' The SortedList indexer returns Nothing for a missing key rather than throwing, so
            ' Nothing means the ref is free; a hit loops to draw again.
            devx = CType(DeviceListSL("K" + newdevref.ToString), Classes.DeviceClass)

            If devx Is Nothing = True Then
                'not previously assigned, use it
                valid = True
                Return newdevref
            End If
trynext:
        End While

        Return newdevref

    End Function

    ''' <summary>
    ''' Dispatches one request against EventListSL; name lookups are linear scans under the lock,
    ''' and failures inside a case are logged and mapped to Nothing or False.
    ''' </summary>
    Public Function EV_Request(ByVal RQType As EventList_Request, ByVal Param As Object) As Object

        Try
            Select Case RQType

                Case EventList_Request.Get_Enumerator
                    Return New clsEventEnumeration

                Case EventList_Request.Get_Event_By_GroupAndName
                    Dim ev As Classes.EventClass = Nothing
                    Try
                        SyncLock EventListSL.SyncRoot
                            For Each de As DictionaryEntry In EventListSL
                                ev = CType(de.Value, Classes.EventClass)
                                ' Param is trimmed and lowercased and compared with group, a space
                                ' and name: group "Garden" with name "Lights Off" matches " garden
                                ' lights off". Resetting ev on each mismatch makes a scan with no
                                ' hit return Nothing.
                                If ev IsNot Nothing AndAlso CType(Param, String).ToLower.Trim = (ev.group + " " + ev.Name).ToLower.Trim Then
                                    Exit For
                                Else
                                    ev = Nothing
                                End If
                            Next de
                        End SyncLock
                        Return ev
                    Catch ex As Exception
                        WriteMon("Error", "EV_Request error with ByGroupAndName: " + ex.Message + ", " + ex.Source)
                        Return Nothing
                    End Try

                Case EventList_Request.Get_Event_By_Name
                    Dim ev As Classes.EventClass = Nothing
                    Try
                        SyncLock EventListSL.SyncRoot
                            For Each de As DictionaryEntry In EventListSL
                                ev = CType(de.Value, Classes.EventClass)
                                ' Compares on name alone; when names repeat, the first match in
                                ' key order wins.
                                If ev IsNot Nothing AndAlso CType(Param, String).ToLower.Trim = ev.Name.ToLower.Trim Then
                                    Exit For
                                Else
                                    ev = Nothing
                                End If
                            Next de
                        End SyncLock
                        Return ev
                    Catch ex As Exception
                        WriteMon("Error", "EV_Request error with ByName: " + ex.Message + ", " + ex.Source)
                        Return Nothing
                    End Try

                Case EventList_Request.Add_Event
                    Try
                        ' Param is late-bound, so any object with an evref member is accepted. A
                        ' zero evref gets a fresh ref before it is stored.
                        If Param.evref = 0 Then
                            Param.evref = GenEvRef()
                            SyncLock EventListSL.SyncRoot
                                EventListSL.Add("K" + (Param.evref).ToString, Param)
                            End SyncLock
                            Return True
                        End If
                        SyncLock EventListSL.SyncRoot
                            EventListSL.Add("K" + (Param.evref).ToString, Param)
                        End SyncLock
                        Return True
                    Catch ex As Exception
                        ' SortedList.Add throws on a duplicate key; this path gives the object a
                        ' new ref and tries once more, so the caller's object carries the new
                        ' evref afterwards.
                        Param.evref = GenEvRef()
                        Try
                            SyncLock EventListSL.SyncRoot
                                EventListSL.Add("K" + (Param.evref).ToString, Param)
                            End SyncLock
                            Return True
                        Catch exx As Exception
                            WriteMon("Error", "EV_Request on Add: " + exx.Message + ", " + exx.Source)
                            Return False
                        End Try

                    End Try

                Case EventList_Request.Delete_Event_ByRef
                    Try
                        ' Param is read as a string, trimmed and converted to Integer, so " 42 "
                        ' targets key "K42"; a non-numeric value throws and the case returns
                        ' False.
                        Dim ref As Integer = CType(Param, String).Trim
                        SyncLock EventListSL.SyncRoot
                            Try
                                Dim xp As Classes.EventClass = CType(EventListSL("K" + ref.ToString), Classes.EventClass)
                                xp = Nothing
                            Catch ex As Exception

                            End Try

                            ' SortedList.Remove ignores a missing key, so this case returns True
                            ' whether or not the event existed.
                            EventListSL.Remove("K" + ref.ToString)
                        End SyncLock
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try

                Case EventList_Request.Delete_Event_ByName
                    Dim ev As Classes.EventClass = Nothing
                    Dim found As Boolean = False
                    Try
                        SyncLock EventListSL.SyncRoot
                            For Each de As DictionaryEntry In EventListSL
                                ev = CType(de.Value, Classes.EventClass)
                                ' Removes the first event whose trimmed name matches
                                ' case-insensitively and returns True; False means nothing
                                ' matched.
                                If ev IsNot Nothing AndAlso CType(Param, String).ToLower.Trim = ev.Name.ToLower.Trim Then
                                    found = True
                                    Dim ref As Integer = ev.evref
                                    Try
                                        ev = Nothing
                                    Catch ex As Exception

                                    End Try

                                    EventListSL.Remove("K" + ref.ToString)
                                    ' Leaving the loop right after Remove matters: the SortedList
                                    ' enumerator throws on its next step once the list has
                                    ' changed.
                                    Exit For
                                End If
                            Next de
                        End SyncLock
                        If found Then
                            Return True
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        WriteMon("Error", "EV_Request error with DeleteByName: " + ex.Message + ", " + ex.Source)
                        Return False
                    End Try

                ' Clears every event and returns Nothing rather than True.
                Case EventList_Request.z_Clear_Event_List
                    SyncLock EventListSL.SyncRoot
                        EventListSL.Clear()
                    End SyncLock

                    Return Nothing

                Case Else
                    WriteMon("Error", "EV_Request was passed a bad request type.")

            End Select
        Catch ex As Exception
            WriteMon("Error", "EV_Request general error: " + ex.Message + ", " + ex.Source)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Dispatches one device-list request through a chain of If blocks; a request matching none of
    ''' them ends the function without a Return, which yields Nothing.
    ''' </summary>
    Public Function DV_Request(ByVal RQType As DeviceList_Request, ByVal Param As Object) As Object

        Try

            If RQType = DeviceList_Request.Add_Device Then
                Try
                    ' The type check runs before any late-bound access to ref, so only DeviceClass
                    ' objects are stored.
                    If TypeOf Param Is Classes.DeviceClass = False Then 'basic check
                        WriteMon("Error", "Could not add device - invalid object passed to DV_Request: " + Param.GetType.Name)
                        Return False
                    End If

                    If Param.ref = 0 Then
                        Param.ref = GenDevRef()
                    End If

                    SyncLock DeviceListSL.SyncRoot
                        ' An explicit ref that is already in use is refused with False, not
                        ' reassigned; only an exception in this block takes the
                        ' regenerate-and-retry path below.
                        If DeviceListSL.ContainsKey("K" + Param.Ref.ToString) Then
                            WriteMon("Error", "Device could not be added - duplicate device reference ID: " + Param.Ref.ToString)
                            Return False
                        End If
                        DeviceListSL.Add("K" + (Param.ref).ToString, Param)
                    End SyncLock
                    Return True

                Catch ex As Exception
                    Param.ref = GenDevRef()
                    Try
                        SyncLock DeviceListSL.SyncRoot
                            DeviceListSL.Add("K" + (Param.ref).ToString, Param)
                        End SyncLock
                        Return True
                    Catch exx As Exception
                        WriteMon("Error", "DV_Request on Add: " + exx.Message + ", " + exx.Source)
                        Return False
                    End Try

                End Try
            End If

            ' Param is converted to a string, so both "34" and the Integer 34 passed by the
            ' recursive call below select key "K34".
            If RQType = DeviceList_Request.Delete_Device Then
                Dim Locx As Classes.DeviceClass = Nothing
                Try
                    ' An unknown ref gives Nothing here, and the branch returns Nothing rather
                    ' than False.
                    Locx = CType(DeviceListSL("K" + CType(Param, String).Trim), Classes.DeviceClass)
                    If Not Locx Is Nothing Then
                        Dim IsContainer As Boolean = True
                        Dim AssDev As String
                        ' A device with the ZWAVE_CHILD bit set in misc is treated as a child. Any
                        ' other device is a container, and the devices it lists in
                        ' AssociatedDevices are deleted with it.
                        If (Locx.misc And dvMISC.ZWAVE_CHILD) <> 0 Then IsContainer = False
                        AssDev = Locx.AssociatedDevices
                        ' The ref is copied before Locx is cleared because the removal and the
                        ' pruning of sibling lists both need it after that.
                        Dim devx As Integer = Locx.ref
                        Dim hcx As String = ""
                        Dim dcx As String = ""
                        hcx = Locx.hc
                        dcx = Locx.dc

                        SyncLock DeviceListSL.SyncRoot
                            DeviceListSL.Remove("K" + devx.ToString)

                            Locx = Nothing
                        End SyncLock
                        If IsContainer Then
                            If AssDev <> "" Then
                                'Lets delete all child devices
                                Dim Assoc() As String = Split(AssDev, ",")
                                Dim i As Integer
                                For i = 0 To UBound(Assoc)
                                    ' Each listed device goes through this same delete branch; Val
                                    ' reads the leading number, blank entries are skipped, and
                                    ' refs no longer present simply return Nothing.
                                    If Assoc(i) <> "" Then DV_Request(DeviceList_Request.Delete_Device, CInt(Val(Assoc(i))))
                                Next
                            End If
                        Else
                            ' A child with an empty list has no siblings to update; Exit Try jumps
                            ' straight to Return True.
                            If AssDev = "" Then Exit Try
                            'removing single child device. 
                            'now remove child reference from other children in container, if it is there
                            Dim Locy As Classes.DeviceClass = Nothing
                            ' For each ref in the child's own list that still exists in
                            ' DeviceListSL, the deleted ref is removed from that device's
                            ' AssociatedDevices. These lookups and edits happen outside the lock.
                            Dim newAssDevs() As String = Split(AssDev, ",")
                            Dim i As Integer
                            For i = 0 To UBound(newAssDevs)
                                If newAssDevs(i) = "" = False Then
                                    Dim look_at_ref As Integer = Val(newAssDevs(i).Trim)
                                    Locy = Nothing
                                    Try
                                        Locy = CType(DeviceListSL("K" + look_at_ref.ToString), Classes.DeviceClass)
                                    Catch
                                        Locy = Nothing
                                    End Try

                                    If Locy Is Nothing = False Then
                                        If Locy.AssociatedDevices <> "" Then
                                            ' Only the list entry equal to the deleted ref goes.
                                            ' Example: "3,34,56" with 34 removed becomes "3,56".
                                            Locy.AssociatedDevices = Join(Array.FindAll(Split(Locy.AssociatedDevices, ","), Function(s) s.Trim <> devx.ToString), ",")
                                        End If
                                    End If

                                End If
                            Next
                        End If

                    Else
                        Return Nothing
                    End If
                Catch ex As Exception
                    Return False
                End Try
                ' Reached only after the delete branch completes; any exception inside it returns
                ' False instead.
                Return True
            End If

            If RQType = DeviceList_Request.Get_Enumerator Then
                Return New clsDeviceEnumeration
            End If

            If RQType = DeviceList_Request.z_Clear_Device_List Then
                SyncLock DeviceListSL.SyncRoot
                    DeviceListSL.Clear()
                End SyncLock
                Return Nothing
            End If

        Catch ex As Exception
            If gInShutDown = False Then
                ' Erl reports the last numbered line executed, which is 0 when none has run.
                WriteMon("Error", "DV_Request general error: " & ex.Message & ", " & ex.Source & " Line: " & Erl().ToString)
            End If
        End Try

    End Function

    ''' <summary>
    ''' True only for a DBNull value; a Nothing argument returns False.
    ''' </summary>
    Function CheckNull(ByRef CheckItem As Object) As Boolean
        If TypeOf (CheckItem) Is System.DBNull Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Always returns three strings of 100, 100 and 16 characters. Only when the square root of ptr
    ''' is exactly 5943.0 are they built from the three byte tables, each byte through Chr; any
    ''' other input gives strings of the same lengths from the second loop.
    ''' </summary>
    Public Function _UI_Sync_Array(ByVal ptr As Double) As String()

        Dim sqRootVal As Double

        Try
            ' Math.Sqrt returns NaN for a negative argument rather than throwing, and NaN never
            ' equals 5943.0, so negatives also take the second path.
            sqRootVal = Math.Sqrt(ptr)
        Catch ex As Exception
            sqRootVal = 0.0
        End Try

        If sqRootVal = 5943.0 Then
            Dim rtArray(2) As String
            rtArray(0) = ""
            rtArray(1) = ""
            rtArray(2) = ""

            Dim uiPointer As Integer = 0


            Do
                rtArray(0) = rtArray(0) & CType(Chr(_UI_Sync_Table(uiPointer)), Char)
                rtArray(1) = rtArray(1) & CType(Chr(_UI_Sync_Row(uiPointer)), Char)

                uiPointer += 1
            Loop Until uiPointer = 100

            uiPointer = 0
            Do
                rtArray(2) = rtArray(2) & CType(Chr(_UI_Sync_Column(uiPointer)), Char)

                uiPointer += 1
            Loop Until uiPointer = 16

            Return rtArray
        End If

        Dim page_num As Integer = 0

        Dim rtArray2(2) As String
        rtArray2(0) = ""
        rtArray2(1) = ""
        rtArray2(2) = ""

        Dim uiRowPointer As Integer = 0

        Do
            ' Int(Rnd()) is always 0 because Rnd stays below 1, so every character is Chr(0).
            rtArray2(page_num) = rtArray2(page_num) & Chr(Int(Rnd()))

            ' page_num advances after indexes 99 and 199 are appended, so page 0 gets indexes 0 to
            ' 99, page 1 gets 100 to 199 and page 2 gets 200 to 215.
            If uiRowPointer = 99 Then page_num += 1
            If uiRowPointer = 199 Then page_num += 1
            uiRowPointer += 1
        Loop Until uiRowPointer > 215

        Return rtArray2
    End Function

    ''' <summary>
    ''' Sizes of 100, 100 and 16 elements match the loop counts in _UI_Sync_Array.
    ''' </summary>
    Private _UI_Sync_Table() As Byte = New Byte(99) {}

    Private _UI_Sync_Row() As Byte = New Byte(99) {}

    Private _UI_Sync_Column() As Byte = New Byte(15) {}

    ''' <summary>
    ''' Write audit trail
    ''' </summary>
    ''' <param name="mtype">debug</param>
    ''' <param name="msg">string</param>
    ''' <remarks></remarks>
    Sub WriteMon(ByVal mtype As String, ByVal msg As String)
        ' Writes "mtype->msg" plus CRLF by reassigning the whole Text of Form1.TxtLog, so each
        ' call copies the entire log so far.
        Form1.TxtLog.Text = Form1.TxtLog.Text & mtype & "->" & msg & vbCrLf

    End Sub

    Sub WriteDebugLog(ByVal MsgBox As String, ByVal itype As Integer)

    End Sub


    Sub fDEBUG_DATABASE(ByVal msg As String)

    End Sub

    ''' <summary>
    ''' Draws random refs from 1 to 9999, with no reserved value unlike GenDevRef. When more than
    ''' 5000 events exist it logs and returns 0.
    ''' </summary>
    Function GenEvRef() As Integer

        Dim evx As Classes.EventClass = Nothing

        Dim valid As Boolean
        Dim newevref As Integer

        If EventListSL.Count > 5000 Then
            WriteMon("Error", "Too many events, cannot create more than 5000 events")
            Exit Function
        End If

        While True

            Randomize()

            newevref = Int((9999 * Rnd()) + 1)

            valid = False

            Try
                ' A missing key yields Nothing, so valid is True with evx Nothing and the ref is
                ' returned; an existing event leaves evx set and the loop draws again. An
                ' exception returns the candidate at once.
                evx = CType(EventListSL("K" + newevref.ToString), Classes.EventClass)
                valid = True 'It exists already, try the next one.
            Catch ex As Exception
                Return newevref
            End Try

            If evx Is Nothing = True And valid = True Then
                Return newevref

            End If
        End While

        Return newevref
    End Function

    '----------- Encoding and Decoding Diverse ------------------

    '-----------------------------------------------------------------------------------
    'Name: DecodeHex 
    '
    'Inputs: 
    '     txt - string to be decoded
    '     culture (optional) - CultureInfo object used when converting encoded 
    '                          string back to binary
    '
    'Outputs: 
    '     string - decoded version of hex encoded string
    '
    'Purpose: To convert a encoded string (originally encoded using EncodeHex) back
    '         into a string
    '
    'Creation Date: 05/07/2002
    '-----------------------------------------------------------------------------------
    Public Function DecodeHex(ByRef txt As String, Optional ByVal culture As Globalization.CultureInfo = Nothing) As String
        ' With On Error Resume Next, a pair that is not valid hex skips its assignment, leaving
        ' that byte 0, and decoding goes on.
        On Error Resume Next

        If String.IsNullOrEmpty(txt) Then Return ""

        ' Text of at least 16 characters that starts with this marker is handed to DecodeHexW as
        ' UTF-16.
        If Len(txt) > 15 Then
            'check for flag that indicates unicode
            If Left(txt, 16) = "FF00FF11FF22FFAA" Then
                Return DecodeHexW(txt, culture)
            End If
        End If

        Dim normalstring As String = ""
        'Get local copy
        Dim bytesW(CInt((Len(txt) - 2) / 2)) As Byte
        'Get old culture
        Dim oldc As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        'Set new culture (if any)
        If Not IsNothing(culture) Then Threading.Thread.CurrentThread.CurrentCulture = culture

        'Iterate through bytes
        Dim c As Integer
        ' Each pair of hex digits starting at positions 1, 3, 5 and so on becomes one byte;
        ' "414243" fills three bytes. The array's upper bound CInt((Len - 2) / 2) gives Len / 2
        ' bytes for even lengths.
        For c = 1 To Len(txt) - 1 Step 2
            bytesW(CInt((c - 1) / 2)) = Convert.ToByte(Mid(txt, c, 2), 16)
        Next c

        'we don't use Unicode normally for legacy behaviours sake. It can't use the BOM
        'in a string as easily as UTF-8

        'determine if we have a preamble and if so strip
        If bytesW.Length > 2 Then
            ' When the first three bytes equal the UTF-8 preamble (EF BB BF), the rest is decoded
            ' as UTF-8 without them; otherwise the whole buffer goes through Encoding.Default, the
            ' system ANSI code page.
            If bytesW(0) = System.Text.Encoding.UTF8.GetPreamble()(0) AndAlso _
                bytesW(1) = System.Text.Encoding.UTF8.GetPreamble()(1) AndAlso _
                bytesW(2) = System.Text.Encoding.UTF8.GetPreamble()(2) Then
                normalstring = System.Text.Encoding.UTF8.GetString(bytesW, System.Text.Encoding.UTF8.GetPreamble.Length, bytesW.Length - System.Text.Encoding.UTF8.GetPreamble.Length)

            Else
                normalstring = System.Text.Encoding.Default.GetString(bytesW)
            End If
        Else
            normalstring = System.Text.Encoding.Default.GetString(bytesW)
        End If

        'And change culture back
        Threading.Thread.CurrentThread.CurrentCulture = oldc

        'Return hex encoded as regular string
        Return normalstring
    End Function

    ''' <summary>
    ''' Decodes the marked form: after the 16-character marker, each group of four hex digits
    ''' becomes one UTF-16 code unit through ChrW, so the marker followed by "00410042" gives "AB".
    ''' The total length must be a multiple of 4, which the marker already is.
    ''' </summary>
    Private Function DecodeHexW(ByRef txt As String, Optional ByVal culture As Globalization.CultureInfo = Nothing) As String
        Dim uValue As Integer
        Dim Lastculture As Globalization.CultureInfo
        Dim z As Integer

        Dim sbx As New clsString
        Lastculture = Threading.Thread.CurrentThread.CurrentCulture
        If Not IsNothing(culture) Then Threading.Thread.CurrentThread.CurrentCulture = culture
        If txt Is Nothing Then Throw New ArgumentException("Invalid (null) value passed", "txt")
        If Left(txt, 16) <> "FF00FF11FF22FFAA" Then Throw New ArgumentException("Invalid Encoding", "txt")
        If Len(txt) Mod 4 <> 0 Then Throw New ArgumentException("Invalid encoded string length", "txt")
        ' z starts at 17, the first character after the marker.
        For z = 17 To Len(txt) - 1 Step 4
            uValue = Convert.ToInt32(Mid(txt, z, 4), 16)
            sbx.Add(ChrW(uValue).ToString)
        Next z
        Threading.Thread.CurrentThread.CurrentCulture = Lastculture
        Return sbx.value
    End Function

    ''' <summary>
    ''' Walks the text one character at a time, dropping everything from "&lt;" to "&gt;", except
    ''' inside a PRE block where angle brackets are kept as text. For example
    ''' "&lt;b&gt;Hi&lt;/b&gt;" becomes "Hi".
    ''' </summary>
    Function StripHTML(ByRef retbuf As String, Optional ByVal LeaveVBCrLF As Boolean = False) As String

        Dim sbx As New Text.StringBuilder
        'Sample :
        'bHTMLTag is used to prevent < > chars inside the <PRE> </PRE> tag from being
        'parsed into <code-gen> and </code-gen> tags

        Dim HTMLTag, bHTMLTag As Boolean
        Dim c As String = ""
        Dim i As Integer
        Try
            For i = 1 To Len(retbuf)
                c = Mid(retbuf, i, 1)

                Select Case c
                    Case "<"
                        If bHTMLTag Then
                            ' Inside a PRE block, "<" is kept unless it starts "</PRE"; that sets
                            ' HTMLTag, so the closing tag is dropped up to its ">".
                            If UCase(Mid(retbuf, i + 1, 4)) = "/PRE" Then
                                HTMLTag = True
                                bHTMLTag = False
                            Else
                                sbx.Append(c)
                            End If
                        Else
                            HTMLTag = True
                            ' "<PRE" is matched case-insensitively. Adding 4 moves i onto the
                            ' character after "PRE", and the loop's own step then passes it, so
                            ' the ">" of "<PRE>" is consumed.
                            If UCase(Mid(retbuf, i + 1, 3)) = "PRE" Then
                                bHTMLTag = True
                                'the characters PRE make 3 chars, plus <
                                'we are already on i for the first character < so 
                                'add 4 to I to compensate.
                                i = i + 4
                            End If
                        End If
                    Case ">"
                        If bHTMLTag Then
                            sbx.Append(c)
                        Else
                            HTMLTag = False
                        End If

                    Case Else
                        If HTMLTag = False Or bHTMLTag = True Then
                            sbx.Append(c)
                        End If

                End Select

            Next
            ' Entities are deleted, not converted: "a &lt; b" becomes "a  b".
            sbx.Replace("&nbsp;", "")
            sbx.Replace("&quot;", "")
            sbx.Replace("&gt;", "")
            sbx.Replace("&lt;", "")

            ' CR and LF are removed unless LeaveVBCrLF is True.
            If LeaveVBCrLF = False Then
                sbx.Replace(vbCr, "")
                sbx.Replace(vbLf, "")
            End If

            StripHTML = sbx.ToString
        Catch ex As Exception
            WriteMon("Error", "In StringHTML:" & ex.Message)
            ' On any error the input is returned unchanged.
            StripHTML = retbuf
        End Try

    End Function

    ''' <summary>
    ''' A StringBuilder wrapper that can be used from COM. Reset and Empty both clear it by setting
    ''' Length to 0, and value returns the text built so far.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class clsString
        Private m_arrString As New System.Text.StringBuilder

        Public Sub Reset()
            m_arrString.Length = 0
        End Sub

        Public Sub Empty()
            m_arrString.Length = 0
        End Sub

        Public ReadOnly Property value() As String
            Get
                Return m_arrString.ToString
            End Get
        End Property

        Public Sub Add(ByVal strValue As String)
            m_arrString.Append(strValue)
        End Sub
    End Class

    ''' <summary>
    ''' ArrayListSync is a class that protects the underlying ArrayList. Calling
    ''' the Add() method should be thread-safe.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ArrayListSync
        Inherits ArrayList


        Public Function Synchronized() As ArrayList
            ' Returns the framework's synchronized wrapper around this list, where every member
            ' locks, not just the four overridden below.
            Return ArrayList.Synchronized(Me)
        End Function

        ''' <summary>
        ''' Only Add, Insert, Remove and RemoveAt take SyncRoot here; the indexer, enumeration,
        ''' AddRange and every other member keep the unlocked ArrayList behavior.
        ''' </summary>
        Public Overrides Function Add(ByVal obj As Object) As Integer
            SyncLock Me.SyncRoot
                Add = MyBase.Add(obj)
            End SyncLock
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            SyncLock Me.SyncRoot
                MyBase.Insert(index, value)
            End SyncLock
        End Sub

        Public Overrides Sub Remove(ByVal obj As Object)
            SyncLock Me.SyncRoot
                MyBase.Remove(obj)
            End SyncLock
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            SyncLock Me.SyncRoot
                MyBase.RemoveAt(index)
            End SyncLock
        End Sub

    End Class

End Module
