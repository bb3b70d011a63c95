' Iterates over a snapshot of the events in EventListSL so that callers can walk them without
' holding the list's lock. The constructor and Restart copy every value under the list's SyncRoot
' lock. GetNext then hands the copies out in order and skips Nothing entries. Finished tells the
' caller when the walk has ended, and CountChanged tells whether the live list's count has drifted
' from the snapshot.
Option Strict On
Option Explicit On

Imports FenbeRex.Classes
<Serializable()> _
<System.Runtime.InteropServices.ComVisible(True), _
Microsoft.VisualBasic.ComClass(clsEventEnumeration.ClassId, clsEventEnumeration.InterfaceId, clsEventEnumeration.EventsId)> _
Public Class clsEventEnumeration
    Inherits MarshalByRefObject
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6CD7698C-5013-4286-B6FE-8555AD98CB44"
    Public Const InterfaceId As String = "A2A4C94D-7DAE-45B0-80E8-57D09D45819F"
    Public Const EventsId As String = "87579793-B11F-45E1-9FDB-988A3ABD95E5"
#End Region

#Region "Interface Implementation"
    ''' <summary>
    ''' CurrentIndex starts at -1 so the first GetNext reads index 0; TotalCount is the snapshot
    ''' size.
    ''' </summary>
    Private CurrentIndex As Int32 = -1
    Private TotalCount As Int32 = -1
    Private bFinished As Boolean = True
    Private bChanged As Boolean = True
    Private LocalCopy() As EventClass
    Public Sub New()
        RealNew()
    End Sub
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
    ''' <summary>
    ''' An empty live list only sets Finished and leaves the previous snapshot fields untouched;
    ''' otherwise the array is sized to the count and filled in the list's enumeration order.
    ''' </summary>
    Private Sub RealNew()
        Dim de As DictionaryEntry
        Dim evcnew As EventClass = Nothing
        If EventListSL.Count = 0 Then
            bFinished = True
            Exit Sub
        End If
        bFinished = False
        Try
            SyncLock EventListSL.SyncRoot
                ReDim LocalCopy(EventListSL.Count - 1)
                Dim ii As Integer = 0
                For Each de In EventListSL
                    evcnew = CType(de.Value, EventClass)
                    LocalCopy(ii) = evcnew
                    ii += 1
                Next
            End SyncLock
        Catch ex As Exception
            WriteMon("Error", "EventEnumerator RealNew error, " & ex.Message & ", " & ex.Source)
        End Try
        TotalCount = UBound(LocalCopy) + 1
        bChanged = False
    End Sub

    Public Sub Restart()
        bFinished = False
        CurrentIndex = -1
        RealNew()
    End Sub
    Public Function GetNext() As EventClass
        Dim bError As Boolean
        Dim NextEvent As EventClass = Nothing
        bError = False
        If bFinished = True Then Return Nothing
        CurrentIndex = CurrentIndex + 1


        ' Checked on every call, so CountChanged turns True once an event is added or removed
        ' after the snapshot and stays True until a new snapshot is taken.
        If TotalCount <> EventListSL.Count Then
            bChanged = True
        End If
        Do
            If CurrentIndex > TotalCount - 1 Then
                bFinished = True
                Return Nothing
            End If
            bError = False
            Try
                NextEvent = LocalCopy(CurrentIndex)
            Catch ex As Exception
                bError = True
            End Try
            If Not (NextEvent Is Nothing Or bError = True) Then Exit Do
            CurrentIndex = CurrentIndex + 1
        Loop
        ' With three events, returning index 2 sets Finished, so the fourth call returns Nothing
        ' without reading the array.
        If CurrentIndex = TotalCount - 1 Then
            bFinished = True
        End If
        Return NextEvent
    End Function

#End Region

End Class
