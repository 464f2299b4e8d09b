' Drives the real frmMain as the program joins it: each test runs the window on a thread of its own,
' and the modal boxes that the window opens are answered here.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Harness

    ''' <summary>
    ''' The folder of the program, where it keeps Erase.ini.
    ''' </summary>
    Public ReadOnly ProgramFolder As String = Path.GetDirectoryName(If(Assembly.GetEntryAssembly(), GetType(frmMain).Assembly).Location)
    Public ReadOnly IniPath As String = Path.Combine(ProgramFolder, "Erase.ini")

    ''' <summary>
    ''' Runs test on a new thread with a window of its own; a failure there fails the test.
    ''' </summary>
    Public Sub WithWindow(ByVal ini As String, ByVal test As Action(Of frmMain))
        If ini Is Nothing Then File.Delete(IniPath) Else File.WriteAllText(IniPath, ini)
        Dim failure As Exception = Nothing
        Dim worker As New Thread(
            Sub()
                Dim form As New frmMain()
                Try
                    ' The start shows no box.
                    Assert.Empty(Boxes(AddressOf form.Show))
                    Application.DoEvents()
                    test(form)
                Catch ex As Exception
                    failure = ex
                Finally
                    form.Dispose()
                End Try
            End Sub)
        worker.SetApartmentState(ApartmentState.STA)
        worker.IsBackground = True
        worker.Start()
        If Not worker.Join(TimeSpan.FromMinutes(1)) Then Throw New TimeoutException("The window did not finish within a minute.")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Runs action, closing each message box it opens, and gives back their texts. Another modal
    ''' window (the file dialog) goes to dialog.
    ''' </summary>
    Public Function Boxes(ByVal action As Action, Optional ByVal dialog As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToArray()
                        Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text IsNot Nothing Then
                            texts.Add(CStr(text.GetValue(box)))
                            box.Close()
                        ElseIf dialog IsNot Nothing Then
                            dialog(box)
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>
    ''' Writes a text file into the test's own folder and gives back its path.
    ''' </summary>
    Public Function TextFile(ByVal name As String, ByVal ParamArray lines As String()) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ErasePickUpTests")
        Directory.CreateDirectory(folder)
        Dim filePath As String = Path.Combine(folder, name)
        File.WriteAllLines(filePath, lines)
        Return filePath
    End Function

End Module
