''' <summary>
''' Test helpers: each test runs its forms on its own STA thread, in a new current folder, since
''' Form1 reads and writes cardamom.ini and NodeTran.txt by relative path. The current folder is
''' shared by the whole process, so the tests run one at a time.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Ui

    Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "cardamom-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A new folder holding the stand-in Windows drive C:\ from stubs/windows-drive.sh.</summary>
    Function NewFolderWithDrive() As String
        Dim folder As String = NewFolder()
        Dim script As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "windows-drive.sh")
        Using stub As Diagnostics.Process = Diagnostics.Process.Start("bash", """" & script & """ """ & folder & """")
            stub.WaitForExit()
        End Using
        Return folder
    End Function

    ''' <summary>Runs body on an STA thread with folder as the current folder, and rethrows its failure.</summary>
    Sub RunIn(folder As String, body As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(
            Sub()
                Dim before As String = Environment.CurrentDirectory
                Environment.CurrentDirectory = folder
                Try
                    body()
                Catch ex As Exception
                    failure = ex
                Finally
                    Environment.CurrentDirectory = before
                End Try
            End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private answerFailure As Exception

    ''' <summary>
    ''' Answers the next modal dialog from a WinForms Timer, as a user would while it is open. A
    ''' failing answer closes the dialog, and Answered rethrows it.
    ''' </summary>
    Sub WhenDialogOpens(answer As Action(Of Form))
        answerFailure = Nothing
        Dim timer As New Timer() With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                If dialog Is Nothing Then Return
                timer.Stop()
                timer.Dispose()
                Try
                    answer(dialog)
                Catch ex As Exception
                    answerFailure = ex
                    dialog.Close()
                End Try
            End Sub
        timer.Start()
    End Sub

    Sub Answered()
        If answerFailure IsNot Nothing Then Throw New Exception(answerFailure.Message, answerFailure)
    End Sub

    ''' <summary>Presses a key on the X display (xdotool) in form, and lets the form handle it.</summary>
    Sub PressKey(form As Form, key As String)
        Using xdotool As Diagnostics.Process = Diagnostics.Process.Start("xdotool", "windowfocus --sync " & form.Handle.ToInt64() & " key " & key)
            xdotool.WaitForExit()
        End Using
        For i As Integer = 1 To 10
            Threading.Thread.Sleep(20)
            Application.DoEvents()
        Next
    End Sub

    Function Find(Of T As Control)(parent As Control, match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            Dim found As T = TryCast(child, T)
            If found IsNot Nothing AndAlso match(found) Then Return found
            found = Find(child, match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Module
