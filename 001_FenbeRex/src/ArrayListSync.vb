''' <summary>
''' Extends ArrayList so Add, Insert, Remove and RemoveAt each run under a SyncLock on the base
''' SyncRoot; every other member is inherited without that lock.
''' </summary>
Public Class ArrayListSync
    Inherits ArrayList

    ''' <summary>
    ''' Returns the framework wrapper, which locks every member on this same list's SyncRoot.
    ''' </summary>
    Public Function Synchronized() As ArrayList
        Return ArrayList.Synchronized(Me)
    End Function

    Public Overrides Function Add(ByVal obj As Object) As Integer
        SyncLock MyBase.SyncRoot
            Return MyBase.Add(obj)
        End SyncLock
    End Function

    Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
        SyncLock MyBase.SyncRoot
            MyBase.Insert(index, value)
        End SyncLock
    End Sub

    Public Overrides Sub Remove(ByVal obj As Object)
        SyncLock MyBase.SyncRoot
            MyBase.Remove(obj)
        End SyncLock
    End Sub

    Public Overrides Sub RemoveAt(ByVal index As Integer)
        SyncLock MyBase.SyncRoot
            MyBase.RemoveAt(index)
        End SyncLock
    End Sub
End Class
