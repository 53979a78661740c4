Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Net

''' <summary>
''' Runs a borderless self-update window. Load shows a changelog, and the Update button fetches a
''' JSON manifest, then downloads and unpacks the package it names. It then hands off to a generated
''' batch script and exits, so the script can overwrite the app's folder while nothing is running.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Holds the cursor offset inside the title area, captured on MouseDown. MouseMove shifts the
    ''' form by the difference so the grabbed point stays under the pointer.
    ''' </summary>
    Dim dragPos As Point

    ' Configuraciones de los archivos temporales
    Dim tempFolder As String = Path.Combine(Application.StartupPath, "UpdateTemp")
    ''' <summary>
    ''' These paths sit next to the executable, so the app folder must be writable. The batch script
    ''' deletes the temp folder, the zip and itself when it finishes.
    ''' </summary>
    Dim zipFilePath As String = Path.Combine(Application.StartupPath, "update_package.zip")
    Dim batFilePath As String = Path.Combine(Application.StartupPath, "install_update.bat")

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim args() As String = Environment.GetCommandLineArgs()
            ' args(0) is the executable path, so only a real first argument is treated as a
            ' changelog.
            If args.Length > 1 Then
                ' Si recibimos un parámetro, asumimos que es el changelog codificado en Base64
                Dim base64Changelog As String = args(1)
                ' Invalid Base64 throws here, and the empty Catch swallows it. The label keeps its
                ' previous text and the protocol line below is skipped, since both sit in the same
                ' Try.
                Dim bytes() As Byte = Convert.FromBase64String(base64Changelog)
                ' Lo mostramos sin formato alguno (texto plano con saltos de línea nativos)
                lblChangelog.Text = Encoding.UTF8.GetString(bytes)
            Else
                ' Changelog de respaldo (por defecto)
                lblChangelog.Text = "- Optimización de sistema." & vbCrLf & "- Mejoras de estabilidad general."
            End If

            ' Forzar protocolo de seguridad TLS en .NET para la descarga
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Catch ex As Exception
            ' Fallo silencioso
        End Try
    End Sub

    '===============================================================================================
    ' DISEÑO Y DRAG Y DROP
    '===============================================================================================
    Private Sub pnlTop_MouseMove(sender As Object, e As MouseEventArgs) Handles pnlTop.MouseMove, lblTitle.MouseMove
        If (e.Button = MouseButtons.Left) Then
            ' Example: grabbed at X=10, the pointer is now at X=25 in form coordinates, so Left
            ' grows by 15.
            Me.Left = Me.Left + (e.X - dragPos.X)
            Me.Top = Me.Top + (e.Y - dragPos.Y)
        End If
    End Sub

    Private Sub pnlTop_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlTop.MouseDown, lblTitle.MouseDown
        If (e.Button = MouseButtons.Left) Then
            dragPos = e.Location
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Application.Exit()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Application.Exit()
    End Sub

    '===============================================================================================
    ' LÓGICA DE ACTUALIZACIÓN ASÍNCRONA
    '===============================================================================================

    Private Async Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        ' These stay disabled, so no second download can start and no one can close the form
        ' mid-update. The paths below end in Application.Exit rather than re-enabling them.
        btnUpdate.Enabled = False
        btnCancel.Enabled = False
        btnClose.Enabled = False

        lblStatus.Text = "Conectando al servidor maestro..."
        progressBar.Style = ProgressBarStyle.Marquee

        ' Pausa simbólica para que sea visualmente estético
        Await Task.Delay(1000)

        ' Failures in the fetch, download and extraction chain are caught inside
        ' IniciarActualizacion, so they do not escape this Async Sub.
        Await IniciarActualizacion()
    End Sub

    Private Async Function IniciarActualizacion() As Task
        Try
            Using client As New WebClient()
                ' Evitar caché
                client.Headers.Add("Cache-Control", "no-cache")

                ' The manifest address comes from the VersionJsonUrl app setting.
                Dim json As String = Await client.DownloadStringTaskAsync(System.Configuration.ConfigurationManager.AppSettings("VersionJsonUrl"))

                ' A regex takes the first "url" string pair instead of a JSON parser. For example,
                ' {"ver":"2","url":"X"} gives X in group 1.
                Dim match = System.Text.RegularExpressions.Regex.Match(json, """url""\s*:\s*""([^""]+)""")
                If match.Success Then
                    Dim urlPackage As String = match.Groups(1).Value
                    Await DescargarYExtraer(urlPackage)
                Else
                    Throw New Exception("No se pudo resolver la URL del paquete desde la nube.")
                End If
            End Using
        Catch ex As Exception
            ' Any error in fetching, downloading or extracting ends here. The updater closes and
            ' the installed files are left untouched.
            MessageBox.Show("Error durante la actualización: " & ex.Message, "Error Crítico", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try
    End Function

    Private Async Function DescargarYExtraer(url As String) As Task
        lblStatus.Text = "Limpiando paquetes temporales..."
        ' Leftovers are cleared first because ZipFile.ExtractToDirectory throws if a file it
        ' extracts already exists in the target.
        If Directory.Exists(tempFolder) Then Directory.Delete(tempFolder, True)
        If File.Exists(zipFilePath) Then File.Delete(zipFilePath)
        If File.Exists(batFilePath) Then File.Delete(batFilePath)

        lblStatus.Text = "Descargando nueva versión (0%)..."
        progressBar.Style = ProgressBarStyle.Blocks
        progressBar.Value = 0

        Using client As New WebClient()
            AddHandler client.DownloadProgressChanged, AddressOf DownloadProgressCallback
            ' While this awaits, progress arrives through DownloadProgressCallback.
            Await client.DownloadFileTaskAsync(New Uri(url), zipFilePath)
        End Using

        lblStatus.Text = "Comprobando y extrayendo ficheros..."
        progressBar.Style = ProgressBarStyle.Marquee

        Await Task.Delay(500) ' visual delay

        Directory.CreateDirectory(tempFolder)
        ZipFile.ExtractToDirectory(zipFilePath, tempFolder)

        lblStatus.Text = "Aplicando parche (Thanos se reiniciará)..."
        ' Writes and launches the script, then exits, so nothing after this point runs in the
        ' form.
        InstalarYDespedir()
    End Function

    Private Sub DownloadProgressCallback(sender As Object, e As DownloadProgressChangedEventArgs)
        ' If the event is raised off the UI thread, the callback re-invokes itself on the form's
        ' thread before touching controls.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Object, DownloadProgressChangedEventArgs)(AddressOf DownloadProgressCallback), New Object() {sender, e})
        Else
            progressBar.Value = e.ProgressPercentage
            lblStatus.Text = $"Descargando nueva versión ({e.ProgressPercentage}%)..."
        End If
    End Sub

    Private Sub InstalarYDespedir()
        ' Script de instalación con esperas exactas y abortos limpios
        Dim scriptBuilder As New StringBuilder()
        scriptBuilder.AppendLine("@echo off")
        scriptBuilder.AppendLine("title Thanos - Actualizador Base")
        scriptBuilder.AppendLine("color 0A")
        scriptBuilder.AppendLine("echo =========================================")
        scriptBuilder.AppendLine("echo   INSTALANDO LA NUEVA VERSION DE THANOS  ")
        scriptBuilder.AppendLine("echo =========================================")
        scriptBuilder.AppendLine("echo.")
        scriptBuilder.AppendLine("echo Esperando a que el modulo satelite se desenganche...")
        ' Pinging localhost four times waits about three seconds. That gives this process time to
        ' exit and release its files before xcopy overwrites them.
        scriptBuilder.AppendLine("ping 127.0.0.1 -n 4 > nul")
        scriptBuilder.AppendLine("echo.")
        scriptBuilder.AppendLine("echo Sobrescribiendo sistema...")

        ' Los parches sobrescriben la carpeta de la aplicación
        scriptBuilder.AppendLine($"xcopy /y /s /e ""{tempFolder}\*.*"" ""{Application.StartupPath}\""")

        scriptBuilder.AppendLine("echo.")
        scriptBuilder.AppendLine("echo Iniciando Thanos...")
        ' The empty "" is start's window-title argument. Without it, the quoted path would be read
        ' as the title.
        scriptBuilder.AppendLine($"start """" ""{Path.Combine(Application.StartupPath, "Thanos.exe")}""")

        ' Removible: destruimos la carpeta temporal del zip y este mismo batch al terminar
        scriptBuilder.AppendLine($"rmdir /s /q ""{tempFolder}""")
        scriptBuilder.AppendLine($"del /q ""{zipFilePath}""")
        ' (goto) 2>nul makes cmd leave the running batch before del runs, so the script can delete
        ' its own file without an error about the missing batch.
        scriptBuilder.AppendLine("(goto) 2>nul & del ""%~f0""") ' Autodestructivo total

        ' cmd lee el batch en la página de códigos OEM
        File.WriteAllText(batFilePath, scriptBuilder.ToString(), Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.OEMCodePage))

        ' The script runs with no visible console, so its echo lines are not shown.
        Dim psi As New ProcessStartInfo(batFilePath)
        psi.WindowStyle = ProcessWindowStyle.Hidden
        psi.CreateNoWindow = True
        ' The form exits right after launching, so its files are released during the script's
        ' wait.
        Process.Start(psi)

        ' Suicidio digno
        Application.Exit()
    End Sub
End Class
