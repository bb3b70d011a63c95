' Keeps access levels per page and user in a SortedList keyed by the trimmed, upper-cased page and
' user names joined with "|". Add stores or replaces an entry, Delete removes one, and GetAccess
' reads one back, returning Deny for a Nothing, blank or unknown page or user. LoadSecurity builds
' a Security.cfg path under the given directory, adding a trailing backslash when missing, and
' checks whether that file exists.
Namespace Classes
Public Class SecurityData
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Example: page " home " and user "admin" give the key "HOME|ADMIN", so case and outer spaces
    ''' never matter.
    ''' </summary>
    Dim col As New SortedList
    Dim so As PageSecurity
    Public Sub Add(ByVal PS As PageSecurity)
        If PS Is Nothing Then Exit Sub
        If PS.Page Is Nothing Then Exit Sub
        If PS.UserName Is Nothing Then Exit Sub
        If PS.Page.Trim = "" Then Exit Sub
        If PS.UserName.Trim = "" Then Exit Sub
        ' Only 1 to 6, the defined PageAccess values, are kept, so a new PageSecurity whose Access
        ' is still 0 is ignored.
        If (PS.Access < 1 Or PS.Access > 6) Then Exit Sub
        ' The old entry is removed first because SortedList.Add throws on a duplicate key, so the
        ' latest entry wins.
        If col.ContainsKey(PS.Page.Trim.ToUpper & "|" & PS.UserName.Trim.ToUpper) Then
            col.Remove(PS.Page.Trim.ToUpper & "|" & PS.UserName.Trim.ToUpper)
        End If
        col.Add(PS.Page.Trim.ToUpper & "|" & PS.UserName.Trim.ToUpper, PS)
    End Sub
    Public Sub Delete(ByVal page As String, ByVal user As String)
        If page Is Nothing Then Exit Sub
        If user Is Nothing Then Exit Sub
        If page.Trim = "" Then Exit Sub
        If user.Trim = "" Then Exit Sub
        If col.ContainsKey(page.Trim.ToUpper & "|" & user.Trim.ToUpper) Then
            col.Remove(page.Trim.ToUpper & "|" & user.Trim.ToUpper)
        End If
    End Sub
    Public Function GetAccess(ByVal page As String, ByVal user As String) As PageSecurity.PageAccess
        Dim A As PageSecurity

        If page Is Nothing Then Return PageSecurity.PageAccess.Deny
        If user Is Nothing Then Return PageSecurity.PageAccess.Deny
        If page.Trim = "" Then Return PageSecurity.PageAccess.Deny
        If user.Trim = "" Then Return PageSecurity.PageAccess.Deny
        If col.ContainsKey(page.Trim.ToUpper & "|" & user.Trim.ToUpper) Then
            A = col.Item(page.Trim.ToUpper & "|" & user.Trim.ToUpper)
        Else
            Return PageSecurity.PageAccess.Deny
        End If
        If A Is Nothing Then Return PageSecurity.PageAccess.Deny
        Return A.Access
    End Function
    Public Sub LoadSecurity(ByVal ConfigDirectory As String)
        Dim temp As String = ""
        If ConfigDirectory Is Nothing Then Exit Sub
        If ConfigDirectory.Trim = "" Then Exit Sub
        If ConfigDirectory.Trim.EndsWith("\") Then
            temp = ConfigDirectory.Trim
        Else
            temp = ConfigDirectory.Trim & "\"
        End If
        If My.Computer.FileSystem.FileExists(temp & "Security.cfg") Then

        End If
    End Sub
End Class
Public Class PageSecurity
    Enum PageAccess As Short
        Deny = 1
        PromptNormal = 2
        PromptAdmin = 3
        Allow = 4
        AllowNormal = 5
        AllowAdmin = 6
    End Enum
    Public Page As String = ""
    Public Access As PageAccess = 0
    Public UserName As String = ""
    Public Sub New()

    End Sub
End Class
End Namespace
