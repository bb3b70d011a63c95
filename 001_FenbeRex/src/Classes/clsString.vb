' Accumulates text through a StringBuilder: Add appends, value returns everything added so far,
' and Reset or Empty clears it for reuse.
Option Strict On
Option Explicit On

Imports System.Text
Namespace Classes
<System.Runtime.InteropServices.ComVisible(True)> Public Class clsString
    Public Sub Reset()
        m_arrString.Length = 0
    End Sub
    Public Sub Empty()
        m_arrString.Length = 0
    End Sub
    Public ReadOnly Property value() As String
        Get
            value = m_arrString.ToString
        End Get
    End Property
    Public Sub Add(ByVal strValue As String)
        m_arrString.Append(strValue)
    End Sub
    Private m_arrString As New StringBuilder
End Class
End Namespace
