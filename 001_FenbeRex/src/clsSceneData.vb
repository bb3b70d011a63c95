''' <summary>
''' Holds a named scene as a list of clsZWSceneData entries, each giving a NodeID, a dvRef and a
''' Level, alongside public scene settings. Members find, remove or replace entries by a linear scan
''' that skips Nothing items and acts on the first match only. Matching by dvRef and by NodeID is
''' independent: AddDevice refuses a repeated dvRef, while the NodeData setter replaces by NodeID.
''' The list is created only in the constructor, and every member uses it.
''' </summary>
Public Class clsZWScene
    Private mvarSceneName As String = "" 'local copy
    Public RampRate As Integer
    Public IncludeHS As Boolean
    Public AspireScene As Integer
    Public HomeScene As Integer
    Public InController As Boolean
    Private colData As ArrayList
    Public Property SceneName() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.SceneName
            SceneName = mvarSceneName
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.SceneName = 5
            If value Is Nothing Then value = ""
            If value.Trim = "" Then
                With Now
                    ' Parts are not zero-padded, so month 1 day 12 and month 11 day 2 both give
                    ' the digits "112".
                    mvarSceneName = "Scene " & .Year.ToString & .Month.ToString & .Day.ToString & "-" & .Hour.ToString & .Minute.ToString & .Second.ToString & .Millisecond.ToString
                End With
            Else
                mvarSceneName = value
            End If
        End Set

    End Property


    ''' <summary>
    ''' Default indexer returning the first non-Nothing entry with the given dvRef, or Nothing when
    ''' none matches.
    ''' </summary>
    Default Public ReadOnly Property GetSceneDevice(ByVal dvRef As Integer) As clsZWSceneData
        Get
            Dim i As Integer
            Dim tempData As clsZWSceneData
            If colData.Count = 0 Then Return Nothing


            For i = 0 To colData.Count - 1
                tempData = colData.Item(i)
                If tempData Is Nothing Then Continue For
                If tempData.dvRef = dvRef Then
                    Return tempData
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Removes only the first entry with a matching dvRef; returning right after RemoveAt keeps the
    ''' loop from indexing past the shortened list.
    ''' </summary>
    Public Function DeleteSceneDevice(ByVal dvRef As Integer) As Boolean

        Dim i As Integer
        Dim tempData As clsZWSceneData
        If colData.Count = 0 Then Return False

        For i = 0 To colData.Count - 1
            tempData = colData.Item(i)
            If tempData Is Nothing Then Continue For
            If tempData.dvRef = dvRef Then
                tempData = Nothing
                colData.RemoveAt(i)
                Return True
            End If
        Next
        Return False
    End Function
    Public ReadOnly Property AllSceneData_Array() As clsZWSceneData()
        Get
            Dim ret() As clsZWSceneData = Nothing
            Dim i As Integer

            ' An empty scene yields Nothing, not a zero-length array, so callers must test for
            ' Nothing.
            If colData.Count = 0 Then Return ret
            ReDim ret(colData.Count - 1)
            For i = 0 To colData.Count - 1
                ret(i) = colData.Item(i)
            Next
            Return ret

        End Get

    End Property
    ''' <summary>
    ''' Nothing or an empty array returns False before Clear, leaving the current entries untouched.
    ''' </summary>
    Public Function AllSceneData_Set_Array(ByVal value As clsZWSceneData()) As Boolean

        Dim i As Integer

        If value Is Nothing Then Return False
        If value.Length < 1 Then Return False
        ' Nothing items in the input are dropped, but repeated dvRef or NodeID values are copied
        ' as given.
        colData.Clear()
        Try
            For i = 0 To value.Length - 1
                If Not value(i) Is Nothing Then
                    colData.Add(value(i))
                End If
            Next
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function
    Public Function NodeDataDelete(ByVal NodeID As Integer) As Boolean
        Dim i As Integer
        Dim tempData As clsZWSceneData
        If ZW_Constants.InvalidNode(NodeID) Then Return False
        If colData.Count = 0 Then Return False


        For i = 0 To colData.Count - 1
            tempData = colData.Item(i)
            If tempData Is Nothing Then Continue For
            If tempData.NodeID = NodeID Then
                colData.RemoveAt(i)
                tempData = Nothing
                Return True

            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Appends Data only when no entry has the same dvRef; NodeID is not checked, so two entries
    ''' may share one.
    ''' </summary>
    Public Function AddDevice(ByVal Data As clsZWSceneData) As Boolean
        If Data Is Nothing Then Return False
        Dim test As Boolean = False
        Dim i As Integer
        Dim tempData As clsZWSceneData
        For i = 0 To colData.Count - 1
            tempData = colData.Item(i)
            If tempData Is Nothing Then Continue For
            If tempData.dvRef = Data.dvRef Then
                test = True
                Exit For
            End If
        Next
        If test Then Return False
        colData.Add(Data)
        Return True
    End Function

    ''' <summary>
    ''' The getter returns the first entry with this NodeID. The setter removes that entry, if any,
    ''' then appends value at the end, so a replaced entry moves to the last position.
    ''' </summary>
    Public Property NodeData(ByVal NodeID As Integer) As clsZWSceneData
        Get
            Dim i As Integer
            Dim tempData As clsZWSceneData
            If ZW_Constants.InvalidNode(NodeID) Then Return Nothing
            If colData.Count = 0 Then Return Nothing


            For i = 0 To colData.Count - 1
                tempData = colData.Item(i)
                If tempData Is Nothing Then Continue For
                If tempData.NodeID = NodeID Then
                    Return tempData
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As clsZWSceneData)
            Dim i As Integer
            Dim tempData As clsZWSceneData
            If value Is Nothing Then Exit Property
            If ZW_Constants.InvalidNode(value.NodeID) Then Exit Property
            ' The index and value.NodeID must both be valid but need not match: setting
            ' NodeData(3) to an entry with NodeID 7 removes node 3's entry and adds node 7's.
            If ZW_Constants.InvalidNode(NodeID) Then Exit Property

            For i = 0 To colData.Count - 1
                tempData = colData.Item(i)
                If tempData Is Nothing Then Continue For
                If tempData.NodeID = NodeID Then
                    colData.RemoveAt(i)
                    tempData = Nothing
                    Exit For
                End If
            Next
            ' Runs even when nothing matched, so the setter also inserts, without the dvRef check
            ' AddDevice makes.
            colData.Add(value)

        End Set
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Return colData.Count
        End Get
    End Property
    Public Sub Clear()
        colData.Clear()
    End Sub
    Public Sub New()
        colData = New ArrayList
    End Sub
End Class
Public Class clsZWSceneData
    Public NodeID As Integer
    Public dvRef As Integer
    Public Level As Integer
    Public Sub New()

    End Sub
End Class
