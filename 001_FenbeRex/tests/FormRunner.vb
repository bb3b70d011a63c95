Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's own form code on one thread with a message loop, and answers each message box
''' it opens as a user would, with OK, and each file dialog with FileToChoose. The titles of the
''' message boxes answered are kept in Answered.
''' </summary>
Module FormRunner
    Public FileToChoose As String = ""
    Public ReadOnly Answered As New List(Of String)

    Public Sub RunOnUi(ByVal action As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     Dim answer As New System.Windows.Forms.Timer With {.Interval = 100}
                                     AddHandler answer.Tick, Sub()
                                                                 For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                                     If box.GetType().Name.Contains("MessageBox") Then Answered.Add(box.Text) : box.DialogResult = DialogResult.OK
                                                                     If box.GetType().Name = "DialogForm" Then ChooseFile(box)
                                                                 Next
                                                             End Sub
                                     answer.Start()
                                     action()
                                     answer.Dispose()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception("on the form's thread", failure)
    End Sub

    ''' <summary>
    ''' Types the file name into the dialog and confirms it with its Open or Save button.
    ''' </summary>
    Private Sub ChooseFile(ByVal dialog As Form)
        Dim name As ComboBox = dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("(*."))
        name.Text = FileToChoose
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
    End Sub

    ''' <summary>
    ''' The listing of the files this process holds open.
    ''' </summary>
    Public Function OpenFiles() As String
        Dim ls As New Diagnostics.ProcessStartInfo("ls", "-l /proc/" & Diagnostics.Process.GetCurrentProcess().Id & "/fd") With {.RedirectStandardOutput = True, .UseShellExecute = False}
        Return Diagnostics.Process.Start(ls).StandardOutput.ReadToEnd()
    End Function

    ''' <summary>
    ''' A fresh folder holding a copy of a test database.
    ''' </summary>
    Public Function CopyOfData(ByVal name As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, name)
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name), file)
        Return file
    End Function
End Module
