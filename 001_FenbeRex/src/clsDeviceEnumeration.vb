' Takes a snapshot of the shared DeviceListSL sorted list as an array of non-null DeviceClass
' objects and hands them out one at a time through GetNext. The constructor and Restart both build
' the snapshot in RealNew under the list's SyncRoot, so later changes to the list do not disturb
' an enumeration in progress. Callers loop on GetNext until it returns Nothing, and call Restart
' to take a fresh snapshot.
Imports FenbeRex.Classes
<Serializable()> _
<ComClass(clsDeviceEnumeration.ClassId, clsDeviceEnumeration.InterfaceId, clsDeviceEnumeration.EventsId)> _
Public Class clsDeviceEnumeration
    Inherits MarshalByRefObject

    Public Const ClassId As String = "D7D00E25-569E-4791-B532-8F34034BDB5F"
    Public Const InterfaceId As String = "2188A2D6-C386-4B13-8DE4-C0AA9761BCA8"
    Public Const EventsId As String = "994AF864-93DB-4A89-B893-2305FF400A05"

    ''' <summary>
    ''' CurrentIndex starts at -1 so the first GetNext moves it to 0. TotalCount is the snapshot
    ''' length, and it is set to 0 when the list is empty or copying fails.
    ''' </summary>
    Private CurrentIndex As Integer = -1
    Private TotalCount As Integer = -1
    Private bFinished As Boolean = True
    Private bChanged As Boolean = True
    Private LocalCopy() As FenbeRex.Classes.DeviceClass
    ''' <summary>
    ''' This property returns true when the last device in the collection has been
    ''' retrieved.
    ''' </summary>
    Public ReadOnly Property Finished() As Boolean
        Get
            Return bFinished
        End Get
    End Property
    Public ReadOnly Property CountChanged() As Boolean
        Get
            Return bChanged
        End Get
    End Property
    Public Sub New()
        RealNew()
    End Sub
    Private Sub RealNew()
        Dim LocalList As List(Of DeviceClass)
        Dim de As DictionaryEntry
        Dim dev As DeviceClass = Nothing
        Dim iErrorCount As Integer = 0
        Try
            ' The copy is retried when enumerating the sorted list throws
            ' InvalidOperationException. On the third such failure the enumerator is left empty
            ' and finished rather than holding a partial copy.
            Do
                LocalList = New List(Of DeviceClass)
                If DeviceListSL Is Nothing Then DeviceListSL = New SortedList
                ' An empty list ends the enumeration at once, so the first GetNext returns
                ' Nothing.
                If DeviceListSL.Count = 0 Then
                    LocalCopy = Nothing
                    TotalCount = 0
                    bFinished = True
                    Exit Sub
                Else
                    bFinished = False
                End If
                SyncLock DeviceListSL.SyncRoot
                    Try
                        For Each de In DeviceListSL
                            dev = CType(de.Value, DeviceClass)
                            If Not dev Is Nothing Then
                                LocalList.Add(dev)
                            End If
                        Next
                        Exit Do
                    Catch ex2 As InvalidOperationException
                        iErrorCount += 1
                        If iErrorCount > 2 Then
                            WriteMon("Error", "Exception creating device enumerator at " & Erl() & ": " & ex2.Message & " / " & If(ex2.InnerException Is Nothing, "", ex2.InnerException.Message))
                            LocalCopy = Nothing
                            TotalCount = 0
                            bFinished = True
                            Exit Sub
                        End If
                    End Try
                End SyncLock
            Loop
            LocalCopy = LocalList.ToArray
            TotalCount = LocalList.Count
            bChanged = False
        Catch ex As Exception
            WriteMon("Error", "Exception creating device enumerator at " & Erl() & ": " & ex.Message)
            LocalCopy = Nothing
            TotalCount = 0
            bFinished = True
        End Try
    End Sub
    Public Sub Restart()
        bFinished = False
        CurrentIndex = -1
        RealNew()

    End Sub
    ''' <summary>
    ''' Gets the next device program object in the enumeration
    ''' </summary>
    ''' <returns>An enumerated device program object</returns>
    Public Function GetNext() As FenbeRex.Classes.DeviceClass
        Dim bInvalid As Boolean
        Dim dev As DeviceClass = Nothing
        bInvalid = False
        If bFinished Then Return Nothing
        CurrentIndex += 1

        ' CountChanged is only raised here, by comparing the snapshot size with the live list; the
        ' snapshot itself is not refreshed.
        If TotalCount <> DeviceListSL.Count Then bChanged = True

Retry:
        If CurrentIndex > TotalCount - 1 Then
            bFinished = True
            Return Nothing
        End If
        bInvalid = False
        Try
            dev = LocalCopy(CurrentIndex)
        Catch ex As Exception
            bInvalid = True
        End Try
        ' A slot that is Nothing or throws on read is skipped by advancing and retesting the
        ' bound. With TotalCount 3, indexes 0, 1 and 2 are tried, and reaching index 3 sets
        ' Finished and returns Nothing.
        If dev Is Nothing Or bInvalid Then
            CurrentIndex += 1
            GoTo Retry
        End If

        ' Finished is set as the last element is returned, so a caller checking Finished after
        ' GetNext stops without needing an extra call that returns Nothing.
        If CurrentIndex = TotalCount - 1 Then
            bFinished = True
        End If
        Return dev
    End Function
End Class
