Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports Xunit

' Started as a child process by the changelog test: shows Form1 with this process's arguments
' and prints the changelog label's text.
Module Program
    Sub Main()
        ' Without a byte-order mark the parent's ReadToEnd gets exactly the label text, so the
        ' strict string equality in the changelog test can hold.
        Console.OutputEncoding = New UTF8Encoding(False)
        Dim form As New thsUpdates.Form1()
        AddHandler form.Shown, Sub()
                                   ' Closing inside Shown makes Application.Run return, so the
                                   ' child exits with code 0 once the text has been written.
                                   Console.Write(form.Controls.Find("lblChangelog", True)(0).Text)
                                   form.Close()
                               End Sub
        Application.Run(form)
    End Sub
End Module

' One Form1 at a time: the tests share the update files beside the running exe.
Public Class Form1Tests
    Implements IDisposable

    ' The port of VersionJsonUrl in this project's App.config
    Const ServerRoot As String = "http://127.0.0.1:47811/"
    ReadOnly tempFolder As String = Path.Combine(Application.StartupPath, "UpdateTemp")
    ReadOnly zipFilePath As String = Path.Combine(Application.StartupPath, "update_package.zip")
    ReadOnly batFilePath As String = Path.Combine(Application.StartupPath, "install_update.bat")

    ''' <summary>
    ''' Removes the update artifacts beside the exe so every test starts with none; the folder check
    ''' is needed because Directory.Delete throws on a missing folder, while File.Delete does not
    ''' throw for an absent file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(tempFolder) Then Directory.Delete(tempFolder, True)
        File.Delete(zipFilePath)
        File.Delete(batFilePath)
    End Sub

    ' Mono's WindowsFormsSynchronizationContext posts the awaits' continuations to the thread that used it
    ' first, so every Form1 runs on this one thread.
    Shared ReadOnly uiQueue As New Concurrent.BlockingCollection(Of Action)

    ''' <summary>
    ''' A single background STA thread drains uiQueue for the life of the test process; being a
    ''' background thread, it never keeps the process alive after the tests end.
    ''' </summary>
    Shared Sub New()
        Dim ui As New Thread(Sub()
                                 For Each work In uiQueue.GetConsumingEnumerable()
                                     work()
                                 Next
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
    End Sub

    ' Application.Run of a new Form1; onShown acts on the form, and Run must end within 30 s.
    Private Shared Sub RunForm(onShown As Action(Of Form))
        ' Set only after Application.Run returns, which is what the 30 s wait below measures.
        Dim ended As New ManualResetEventSlim()
        uiQueue.Add(Sub()
                        Dim form As New thsUpdates.Form1()
                        ' The handler runs on the UI thread once the form first appears, so
                        ' onShown may touch controls directly.
                        AddHandler form.Shown, Sub() onShown(form)
                        Application.Run(form)
                        ended.Set()
                    End Sub)
        Assert.True(ended.Wait(30000), "Application.Run did not end")
    End Sub

    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        ' Throws if no control has that name (index 0 of an empty array) or if the control is not
        ' of type T.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ' Clicks "Actualizar Ahora" with the given files served on 127.0.0.1, closes the error dialog that
    ' follows, and returns its message ("" when none was shown; Mono's MessageBox form keeps it in msgbox_text).
    Private Shared Function RunUpdate(files As Dictionary(Of String, Byte())) As String
        Dim listener As New HttpListener()
        listener.Prefixes.Add(ServerRoot)
        listener.Start()
        ' Serves requests one at a time until the listener is closed, which makes GetContext throw
        ' and ends the loop through the Catch.
        Task.Run(Sub()
                     Try
                         Do
                             Dim context = listener.GetContext()
                             Dim body As Byte() = Nothing
                             ' Keys are URL paths with their leading slash, such as
                             ' "/version.json"; any other path gets a 404 with an empty body.
                             If Not files.TryGetValue(context.Request.Url.AbsolutePath, body) Then
                                 context.Response.StatusCode = 404
                                 body = New Byte() {}
                             End If
                             ' The length is set before writing so the response is sent with a
                             ' fixed Content-Length.
                             context.Response.ContentLength64 = body.Length
                             context.Response.OutputStream.Write(body, 0, body.Length)
                             context.Response.Close()
                         Loop
                     Catch ex As Exception ' the listener was stopped
                     End Try
                 End Sub)
        ' Written by the timer on the UI thread and read only after RunForm has waited for
        ' Application.Run to end.
        Dim message As String = ""
        Try
            RunForm(Sub(form)
                        ' The error dialog is modal and blocks the click, so a UI-thread timer
                        ' polls every 200 ms from inside the dialog's message loop to find and
                        ' close it.
                        Dim dialogWatch As New Windows.Forms.Timer With {.Interval = 200}
                        AddHandler dialogWatch.Tick,
                            Sub()
                                ' ToList takes a snapshot, because closing a dialog changes
                                ' OpenForms during the loop.
                                For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "Error Crítico").ToList()
                                    message = CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                                    dialog.Close()
                                Next
                            End Sub
                        ' Stops the polling once the form is gone, since the timer would otherwise
                        ' outlive it on the shared UI thread.
                        AddHandler form.Disposed, Sub() dialogWatch.Dispose()
                        dialogWatch.Start()
                        ' RunForm returns only when Form1 ends Application.Run by itself after the
                        ' update flow, so nothing here closes the form.
                        Find(Of Button)(form, "btnUpdate").PerformClick()
                    End Sub)
        Finally
            ' Runs even when RunForm's assertion fails, which also ends the serving loop.
            listener.Close()
        End Try
        Return message
    End Function

    Private Shared Function ChildChangelog(ParamArray args As String()) As String
        ' The test assembly itself holds Module Program's Main, so it is started again under mono
        ' as the child.
        Dim exe = New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath
        ' Arguments are joined unquoted, so each must contain no spaces; Base64 text never does.
        Dim psi As New ProcessStartInfo("mono", $"""{exe}"" " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8}
        Using child = Process.Start(psi)
            ' The output is read to the end before waiting, so a full output pipe cannot stall the
            ' child.
            Dim text = child.StandardOutput.ReadToEnd()
            Assert.True(child.WaitForExit(30000))
            Assert.Equal(0, child.ExitCode)
            Return text
        End Using
    End Function

    <Fact>
    Public Sub Changelog_ShowsBase64ArgumentElseFallback()
        ' The Base64 of the UTF-8 text "- Uno", LF, "- Dos" must come back verbatim, with the LF
        ' kept as it was.
        Assert.Equal("- Uno" & vbLf & "- Dos", ChildChangelog(Convert.ToBase64String(Encoding.UTF8.GetBytes("- Uno" & vbLf & "- Dos"))))
        ' With no argument the fallback text appears, and it uses CRLF line breaks.
        Assert.Equal("- Optimización de sistema." & vbCrLf & "- Mejoras de estabilidad general.", ChildChangelog())
        ' Not Base64: the window loads all the same, with the designer's text
        Assert.Equal("Novedades de la actualización...", ChildChangelog("no-es-base64!"))
    End Sub

    <Fact>
    Public Sub Drag_LeftButtonOnTitleBarMovesFormByPointerOffset()
        Dim start, dragged, hovered As Point
        RunForm(Sub(form)
                    Dim pnlTop = Find(Of Panel)(form, "pnlTop")
                    ' OnMouseDown and OnMouseMove are protected members of Control, so they are
                    ' invoked through reflection on the title panel.
                    Dim raise = Sub(method As String, button As MouseButtons, x As Integer, y As Integer) _
                        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pnlTop, {New MouseEventArgs(button, 1, x, y, 0)})
                    start = form.Location
                    ' Pressing at (5,5) and moving to (25,15) with the left button held gives an
                    ' offset of (20,10), which the first assertion expects the form to have moved.
                    raise("OnMouseDown", MouseButtons.Left, 5, 5)
                    raise("OnMouseMove", MouseButtons.Left, 25, 15)
                    dragged = form.Location
                    ' A move with no button held must leave the form where it is.
                    raise("OnMouseMove", MouseButtons.None, 60, 60)
                    hovered = form.Location
                    form.Close()
                End Sub)
        Assert.Equal(New Point(start.X + 20, start.Y + 10), dragged)
        Assert.Equal(dragged, hovered)
    End Sub

    <Theory, InlineData("btnClose"), InlineData("btnCancel")>
    Public Sub CloseAndCancel_EndTheProgram(button As String)
        ' Passes once the click ends Application.Run within RunForm's 30 s limit.
        RunForm(Sub(form) Find(Of Button)(form, button).PerformClick())
    End Sub

    <Fact>
    Public Sub Update_ExtractsPackageAndWritesInstallScript()
        Dim package As New MemoryStream()
        ' leaveOpen True keeps the MemoryStream usable after the archive writes its central
        ' directory on Dispose, so ToArray below returns a complete zip.
        Using zip As New ZipArchive(package, ZipArchiveMode.Create, True)
            Using writer As New StreamWriter(zip.CreateEntry("LEEME.txt").Open())
                writer.Write("nueva versión")
            End Using
        End Using
        ' The url in version.json points back to the same local server at /pkg/update.zip, and the
        ' returned message is not checked here.
        RunUpdate(New Dictionary(Of String, Byte()) From {
            {"/version.json", Encoding.UTF8.GetBytes($"{{ ""url"": ""{ServerRoot}pkg/update.zip"" }}")},
            {"/pkg/update.zip", package.ToArray()}})

        Assert.Equal("nueva versión", File.ReadAllText(Path.Combine(tempFolder, "LEEME.txt")))
        ' cmd reads the script in the OEM code page, and the exe's folder has an accent (see RunTests)
        Dim script = File.ReadAllLines(batFilePath, Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.OEMCodePage))
        ' Assert.Contains on a string array needs an exact whole-line match, quotes and trailing
        ' backslash included.
        Assert.Contains($"xcopy /y /s /e ""{tempFolder}\*.*"" ""{Application.StartupPath}\""", script)
        Assert.Contains($"start """" ""{Path.Combine(Application.StartupPath, "Thanos.exe")}""", script)
        Assert.Contains($"rmdir /s /q ""{tempFolder}""", script)
    End Sub

    <Fact>
    Public Sub Update_VersionJsonWithoutUrlShowsErrorAndExtractsNothing()
        ' With no "url" key the update must stop before anything is downloaded, extracted or
        ' scripted.
        Dim message = RunUpdate(New Dictionary(Of String, Byte()) From {
            {"/version.json", Encoding.UTF8.GetBytes("{ ""version"": ""2.0.0"" }")}})

        Assert.Equal("Error durante la actualización: No se pudo resolver la URL del paquete desde la nube.", message)
        Assert.False(Directory.Exists(tempFolder))
        Assert.False(File.Exists(batFilePath))
    End Sub
End Class
