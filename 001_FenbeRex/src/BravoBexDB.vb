Imports System.Data.Odbc

''' <summary>
''' Reads the HS2 configuration database (an Access .mdb file) through the Access ODBC driver.
''' The version stands in the column version of the one-row table DBVersion.
''' </summary>
Public Class BravoBexDB
    Private db_filename As String = ""
    Private conn As OdbcConnection

    Public Sub SetDB(ByVal filename As String)
        CDConnection()
        db_filename = filename
    End Sub

    Private Function Connection() As OdbcConnection
        If conn Is Nothing Then
            conn = New OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};DBQ=" & db_filename)
            conn.Open()
        End If
        Return conn
    End Function

    ''' <summary>
    ''' Returns 0 when the version cannot be read.
    ''' </summary>
    Public Function GetDBVersion() As Integer
        Try
            Dim cmd As New OdbcCommand("SELECT version FROM DBVersion", Connection())
            Return CInt(cmd.ExecuteScalar())
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Loads each table into the data set with its rows ordered by sort_column. The driver's SQL has
    ''' no ORDER BY, so the rows are sorted here.
    ''' </summary>
    Private Function LoadTables(ByVal sort_column As String, ByVal ParamArray tables() As String) As DataSet
        Try
            Dim ds As New DataSet
            For Each table As String In tables
                Dim dt As New DataTable(table)
                Using da As New OdbcDataAdapter("SELECT * FROM " & table, Connection())
                    da.Fill(dt)
                End Using
                If dt.Columns.Contains(sort_column) Then dt.DefaultView.Sort = sort_column
                ds.Tables.Add(dt.DefaultView.ToTable(table))
            Next
            Return ds
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetDevicesBy(ByVal sort_column As String) As DataSet
        Return LoadTables(sort_column, "Devices", "DeviceCustomStatus")
    End Function

    Public Function GetEvents(ByVal sort_column As String) As DataSet
        Return LoadTables(sort_column, "Events", "EventActions", "EventConditions")
    End Function

    Public Sub CDConnection()
        If conn IsNot Nothing Then
            conn.Close()
            conn = Nothing
        End If
    End Sub
End Class
