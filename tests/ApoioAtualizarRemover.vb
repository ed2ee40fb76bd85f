' What the self-update, update and removal tests share: small scripts standing in for host
' programs (msiexec, an uninstaller, VALVIVEX Backup), a folder put first on PATH, a short-lived
' change to a file the server stand-in serves, and a base class that cleans up after each test.
Imports System.Reflection

Friend Module ApoioAtualizarRemover

    Private ReadOnly Pastas As New List(Of String)
    Private ReadOnly Processos As New List(Of Process)

    ''' <summary>A fresh folder for a test's scripts, removed after the test.</summary>
    Function PastaDeScripts() As String
        Dim pasta = Path.Combine(Path.GetTempPath(), "velrivan-t3-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(pasta)
        Pastas.Add(pasta)
        Return pasta
    End Function

    ''' <summary>Writes an executable bash script and returns its path.</summary>
    Function Script(pasta As String, nome As String, corpo As String) As String
        Dim caminho = Path.Combine(pasta, nome)
        File.WriteAllText(caminho, "#!/bin/bash" & vbLf & corpo & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x " & caminho) With {.UseShellExecute = False}).WaitForExit()
        Return caminho
    End Function

    ''' <summary>Clicks a control that has no PerformClick (a label), as the mouse does.</summary>
    Sub Clica(controle As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(controle, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Starts a script as a process named VALVIVEXBackup. Mono names a process after its executable
    ''' (/proc/PID/exe), which for a script started directly is bash; so the script runs under a
    ''' copy of bash of that name.
    ''' </summary>
    Function IniciaComoBackup(script As String) As Process
        Dim interprete = Path.Combine(PastaDeScripts(), "VALVIVEXBackup")
        File.Copy("/bin/bash", interprete)
        Process.Start(New ProcessStartInfo("chmod", "+x " & interprete) With {.UseShellExecute = False}).WaitForExit()
        Dim processo = Process.Start(New ProcessStartInfo(interprete, script) With {.UseShellExecute = False})
        Processos.Add(processo)
        Esperar(Function() Process.GetProcessesByName("VALVIVEXBackup").Any(Function(p) p.Id = processo.Id), 5)
        Return processo
    End Function

    ''' <summary>
    ''' After each test: ends the processes and removes the folders it started, its data folder and
    ''' the installer session's log; unloads the catalogue and the default main window, so the next
    ''' test starts as the program does.
    ''' </summary>
    Sub Limpa()
        For Each processo In Processos.Where(Function(p) Not p.HasExited)
            processo.Kill()
            processo.WaitForExit(5000)
        Next
        Processos.Clear()
        VelriVan.My.MyProject.Forms.MainForm = Nothing
        Catalogo.catalogoDataSet.Clear()
        If Geral.pastaComum.Contains("velrivan-") Then Pastas.Add(Geral.pastaComum)
        For Each pasta In Pastas.Where(AddressOf Directory.Exists)
            Directory.Delete(pasta, True)
        Next
        Pastas.Clear()
        File.Delete(Path.Combine(Path.GetTempPath(), "VALVIVEXBackup-4.0.131.log"))
    End Sub

    ''' <summary>Messages left in VALVIVEX Backup's channel after a test, removed again by Dispose.</summary>
    Friend Class CanalDoBackup
        Implements IDisposable
        Private ReadOnly pasta As String = Path.Combine(Path.GetTempPath(), "VALVIVEXBackup")
        Private ReadOnly antes As New HashSet(Of String)

        Sub New()
            If Directory.Exists(pasta) Then antes.UnionWith(Directory.GetFiles(pasta))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Directory.Exists(pasta) Then Return
            For Each mensagem In Directory.GetFiles(pasta).Where(Function(f) Not antes.Contains(f))
                File.Delete(mensagem)
            Next
        End Sub
    End Class

    ''' <summary>Puts a folder first on PATH while it lives.</summary>
    Friend Class NoPath
        Implements IDisposable
        Private ReadOnly anterior As String = Environment.GetEnvironmentVariable("PATH")

        Sub New(pasta As String)
            Environment.SetEnvironmentVariable("PATH", pasta & ":" & anterior)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.SetEnvironmentVariable("PATH", anterior)
        End Sub
    End Class

    ''' <summary>
    ''' The server stand-in serves other text in one of its files (the folder is shared) until the
    ''' program opens its next window, that is right after its request; then, or on Dispose at the
    ''' latest, the original is put back. Both swaps are renames, so a reader never sees half a file.
    ''' </summary>
    Friend Class ArquivoDoServidor
        Implements IDisposable
        Private ReadOnly caminho As String
        Private original As Byte()
        Private ReadOnly janelas As Integer = Application.OpenForms.Count
        Private WithEvents relogio As New System.Windows.Forms.Timer With {.Interval = 20}

        Sub New(relativo As String, conteudo As String)
            caminho = Path.Combine(PastaServidor, relativo)
            original = File.ReadAllBytes(caminho)
            Troca(Text.Encoding.UTF8.GetBytes(conteudo))
            relogio.Start()
        End Sub

        Private Sub Troca(bytes As Byte())
            Dim novo = caminho & ".t3-" & Guid.NewGuid().ToString("N")
            File.WriteAllBytes(novo, bytes)
            File.Replace(novo, caminho, Nothing)
        End Sub

        Private Sub relogio_Tick(sender As Object, e As EventArgs) Handles relogio.Tick
            If Application.OpenForms.Count > janelas Then Restaura()
        End Sub

        Private Sub Restaura()
            relogio.Stop()
            If original IsNot Nothing Then Troca(original) : original = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Restaura()
            relogio.Dispose()
        End Sub
    End Class
End Module

''' <summary>
''' The program reads an upgrade code's key by the path "...\PACKED\" (upper case, trailing
''' backslash). Mono's registry keeps a key it read by that very path, and deleting it by another
''' (as Registro does) leaves the old values visible in this process: a later test that registers
''' another product code of the same upgrade code would see the earlier one. Disposed before
''' Registro, this deletes the key by the program's path.
''' </summary>
Friend Class ChaveDoUpgradeCode
    Implements IDisposable
    Private ReadOnly caminho As String

    Sub New(upgradeCode As String)
        caminho = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes\" & Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(upgradeCode)).ToUpper() & "\"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.LocalMachine.DeleteSubKeyTree(caminho, False)
    End Sub
End Class

''' <summary>Test classes that clean up after each of their tests (xunit disposes each instance).</summary>
Public MustInherit Class TesteQueLimpa
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
    End Sub
End Class
