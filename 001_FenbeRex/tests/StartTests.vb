' These tests check how the form fills its paths at start from each install's config\settings.ini,
' found through the registry, and whether Convert copies the Z-Wave key into the HS3 folder. xUnit
' builds a new instance for each test, so the constructor gives every test its own temporary root
' with hs2\config and hs3\config and points both registry keys at it. Dispose removes the keys
' again, so nothing is left for the next test.
Imports FenbeRex
Imports Microsoft.Win32

''' <summary>
''' On start, HS2's and HS3's install folders come from the registry, their settings from
''' config\settings.ini in each.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Const HS2_KEY As String = "Software\BravoBex Technologies\BravoBex 2"
    Const HS3_KEY As String = "Software\BravoBex Technologies LLC\BravoBex HS3"
    ReadOnly root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        For Each install As String In {"hs2", "hs3"}
            Directory.CreateDirectory(Path.Combine(root, install, "config"))
        Next
        ' Both keys are written under HKLM because the form looks up the installdir value there.
        Registry.LocalMachine.CreateSubKey(HS2_KEY).SetValue("installdir", Path.Combine(root, "hs2"))
        Registry.LocalMachine.CreateSubKey(HS3_KEY).SetValue("installdir", Path.Combine(root, "hs3"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.LocalMachine.DeleteSubKeyTree(HS2_KEY)
        Registry.LocalMachine.DeleteSubKeyTree(HS3_KEY)
    End Sub

    Private Function ConfigFile(ByVal install As String, ByVal name As String) As String
        Return Path.Combine(root, install, "config", name)
    End Function

    <Fact>
    Public Sub Start_fills_both_paths_from_the_settings_and_Convert_carries_the_key_into_ZWave_ini()
        Dim hsd As String = ConfigFile("hs3", "home.hsd")
        ' The HS2 file supplies the input path through configfile and the key under [Z-Wave]. The
        ' HS3 file supplies the output path through gConfigFilename.
        File.WriteAllText(ConfigFile("hs2", "settings.ini"), "[Settings]" & vbCrLf & "configfile=C:\hs2\config\home.mdb" & vbCrLf & "[Z-Wave]" & vbCrLf & "Key=A1B2C3" & vbCrLf)
        File.WriteAllText(ConfigFile("hs3", "settings.ini"), "[Settings]" & vbCrLf & "gConfigFilename=" & hsd & vbCrLf)
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    form.Show()
                    Assert.Equal("C:\hs2\config\home.mdb", form.TxtIn.Text)
                    Assert.Equal(hsd, form.TxtOut.Text)
                    form.Convert.PerformClick()
                    form.Close()
                End Sub)
        ' Z-Wave.ini is expected beside the output, in hs3\config, holding the key line in the
        ' same form as in the HS2 settings.
        Assert.Contains("Key=A1B2C3", File.ReadAllText(ConfigFile("hs3", "Z-Wave.ini")))
    End Sub

    <Fact>
    Public Sub Without_settings_the_window_opens_with_empty_paths_and_no_key_is_written()
        RunOnUi(Sub()
                    Dim form As Form1 = Global.FenbeRex.My.MyProject.Forms.Form1
                    form.Show()
                    Assert.True(form.Visible)
                    Assert.Equal("", form.TxtIn.Text)
                    Assert.Equal("", form.TxtOut.Text)
                    form.TxtIn.Text = CopyOfData("hs2.mdb")
                    form.TxtOut.Text = ConfigFile("hs3", "home.hsd")
                    form.Convert.PerformClick()
                    form.Close()
                End Sub)
        Assert.True(File.Exists(ConfigFile("hs3", "home_converted.hsd")))
        Assert.False(File.Exists(ConfigFile("hs3", "Z-Wave.ini")))
    End Sub

    <Fact>
    Public Sub Help_file_ships_beside_the_program()
        Dim program As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
        ' "{\rtf1" is the header that every RTF document begins with.
        Assert.StartsWith("{\rtf1", File.ReadAllText(Path.Combine(program, "readme.rtf")))
    End Sub
End Class
