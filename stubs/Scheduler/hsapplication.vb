' Stand-in for HS3's Scheduler assembly, the API of the HS3 host program, which this machine does
' not have. It keeps the events it is given with their triggers and actions; import.SaveDB writes
' them all to an XML file and import.InitDB loads such a file again.

''' <summary>
''' The database is shared by every instance, as the host program has one.
''' </summary>
Public Class hsapplication
    Private Shared ReadOnly Events As New List(Of XElement)

    ''' <summary>
    ''' Creates an event and returns its reference, one more than the largest in use.
    ''' </summary>
    Public Function NewEventEx(ByVal name As String, ByVal group As String, ByVal event_type As String) As Integer
        Dim ref As Integer = 1 + Events.Select(Function(ev) CInt(ev.Attribute("ref"))).DefaultIfEmpty(0).Max()
        Events.Add(New XElement("event", New XAttribute("ref", ref), New XAttribute("name", name),
                                New XAttribute("group", group), New XAttribute("type", event_type)))
        Return ref
    End Function

    Public Class import
        ''' <summary>
        ''' An empty name starts an empty database.
        ''' </summary>
        Public Shared Sub InitDB(ByVal filename As String)
            Events.Clear()
            If filename <> "" Then Events.AddRange(XDocument.Load(filename).Root.Elements("event"))
        End Sub

        Public Shared Function SaveDB(ByVal filename As String) As Boolean
            Try
                Call New XDocument(New XElement("events", Events)).Save(filename)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds a trigger or action element to the event; values holds name and value pairs.
        ''' </summary>
        Private Shared Sub AddItem(ByVal evref As Integer, ByVal item As String, ByVal item_type As String, ByVal ParamArray values() As Object)
            Dim element As New XElement(item, New XAttribute("type", item_type))
            For i As Integer = 0 To values.Length - 2 Step 2
                element.Add(New XAttribute(CStr(values(i)), values(i + 1)))
            Next
            Events.First(Function(ev) CInt(ev.Attribute("ref")) = evref).Add(element)
        End Sub

        Public Shared Sub AddTriggerManual(ByVal evref As Integer)
            AddItem(evref, "trigger", "manual")
        End Sub

        Public Shared Sub AddTriggerTime(ByVal evref As Integer, ByVal time As Date)
            AddItem(evref, "trigger", "time", "time", time.ToString("HH:mm:ss"))
        End Sub

        ''' <summary>
        ''' sun_type: 4 to 6 sunrise, 7 to 9 sunset (at, before, after).
        ''' </summary>
        Public Shared Sub AddTriggerSunriseSunset(ByVal evref As Integer, ByVal sun_type As Integer, ByVal offset As TimeSpan)
            AddItem(evref, "trigger", "sun", "sun_type", sun_type, "offset", offset.ToString())
        End Sub

        Public Shared Sub AddTriggerRecurring(ByVal evref As Integer, ByVal every_hour As Boolean, ByVal first_run As Boolean, ByVal interval As TimeSpan)
            AddItem(evref, "trigger", "recurring", "every_hour", every_hour, "first_run", first_run, "interval", interval.ToString())
        End Sub

        Public Shared Sub AddActionLaunchApp(ByVal evref As Integer, ByVal application As String, ByVal parameters As String)
            AddItem(evref, "action", "launch", "application", application, "parameters", parameters)
        End Sub

        ''' <summary>
        ''' change: 1 pause, 2 unpause, 3 mute, 4 unmute.
        ''' </summary>
        Public Shared Sub AddActionChangeAudio(ByVal evref As Integer, ByVal change As Integer, ByVal host As String)
            AddItem(evref, "action", "audio", "change", change, "host", host)
        End Sub

        Public Shared Sub AddActionPlayWavefile(ByVal evref As Integer, ByVal file As String, ByVal host As String, ByVal wait As Boolean)
            AddItem(evref, "action", "wave", "file", file, "host", host, "wait", wait)
        End Sub

        Public Shared Sub AddActionSendEmail(ByVal evref As Integer, ByVal email_to As String, ByVal subject As String, ByVal body As String)
            AddItem(evref, "action", "email", "to", email_to, "subject", subject, "body", body)
        End Sub

        Public Shared Sub AddActionWait(ByVal evref As Integer, ByVal minutes As Integer, ByVal seconds As Integer, ByVal ms As Integer)
            AddItem(evref, "action", "wait", "minutes", minutes, "seconds", seconds, "ms", ms)
        End Sub

        Public Shared Sub AddActionSpeak(ByVal evref As Integer, ByVal text As String, ByVal host As String, ByVal wait As Boolean)
            AddItem(evref, "action", "speak", "text", text, "host", host, "wait", wait)
        End Sub
    End Class
End Class
