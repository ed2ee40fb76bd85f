' What the tests share: a data folder of their own, the server stand-in's folder, answers to the
' program's message boxes, waiting while the forms work, and registry keys removed after a test.
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Ambiente

    ''' <summary>
    ''' A fresh data folder in place of pastaComum, and no catalogue in memory, as at a first
    ''' start; the test's thread gets the forms' synchronization context, so downloads report back
    ''' to it as they do in the program.
    ''' </summary>
    Function NovaPastaComum() As String
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Catalogo.catalogoDataSet.Clear()
        Dim pasta = Path.Combine(Path.GetTempPath(), "velrivan-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(pasta)
        Geral.pastaComum = pasta
        Return pasta
    End Function

    ''' <summary>The folder the server stand-in serves: tests/run starts it on a copy of the sample.</summary>
    ReadOnly Property PastaServidor As String
        Get
            Return Environment.GetEnvironmentVariable("VELRIVAN_SERVIDOR")
        End Get
    End Property

    ''' <summary>Copies the server's catalogue into the data folder and loads it.</summary>
    Sub CarregaCatalogoDoServidor()
        File.Copy(Path.Combine(PastaServidor, "Instalador", "catalogo.valvivex"), Geral.pastaComum & "catalogo.valvivex", True)
        Catalogo.CarregaCatalogo()
    End Sub

    ''' <summary>Lets the forms work until the condition holds; fails after the time given.</summary>
    Sub Esperar(condicao As Func(Of Boolean), Optional segundos As Integer = 20)
        Dim limite = DateTime.Now.AddSeconds(segundos)
        While Not condicao()
            If DateTime.Now > limite Then Throw New TimeoutException("A condição não foi alcançada a tempo.")
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Answers the message boxes shown while it lives, in order (OK once the answers run out),
    ''' and keeps their texts.
    ''' </summary>
    Friend Class Respostas
        Implements IDisposable

        Public ReadOnly Textos As New List(Of String)
        Private ReadOnly fila As Queue(Of DialogResult)
        Private WithEvents relogio As New System.Windows.Forms.Timer With {.Interval = 100}

        Sub New(ParamArray respostas As DialogResult())
            fila = New Queue(Of DialogResult)(respostas)
            relogio.Start()
        End Sub

        Private Sub relogio_Tick(sender As Object, e As EventArgs) Handles relogio.Tick
            For Each caixa In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso f.Visible).ToList
                Textos.Add(caixa.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(caixa))
                caixa.DialogResult = If(fila.Count > 0, fila.Dequeue(), DialogResult.OK)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            relogio.Dispose()
        End Sub
    End Class

    ''' <summary>Registry keys written by a test, removed again when it is disposed.</summary>
    Friend Class Registro
        Implements IDisposable

        Private ReadOnly chaves As New List(Of String)

        ''' <summary>Writes a key of HKLM with its values.</summary>
        Function Escreve(caminho As String, ParamArray nomesValores As String()) As Registro
            Using chave = Registry.LocalMachine.CreateSubKey(caminho)
                For i = 0 To nomesValores.Length - 1 Step 2
                    chave.SetValue(nomesValores(i), nomesValores(i + 1))
                Next
            End Using
            chaves.Add(caminho)
            Return Me
        End Function

        ''' <summary>
        ''' A product as Windows Installer leaves it: its product code under its upgrade code, and
        ''' its Uninstall key with the values given.
        ''' </summary>
        Function Produto(upgradeCode As String, productCode As String, ParamArray valoresUninstall As String()) As Registro
            Escreve("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes\" & Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(upgradeCode)), Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(productCode)), "")
            Return Escreve("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & productCode, valoresUninstall)
        End Function

        ''' <summary>
        ''' Mono's registry keeps a key opened with a trailing "\" (as UpgradeCodeInstalado opens
        ''' it) cached after the key is deleted, so later tests would still find it: the deleted
        ''' keys are forgotten too.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each caminho In chaves
                Registry.LocalMachine.DeleteSubKeyTree(caminho, False)
            Next
            Dim cache = CType(Type.GetType("Microsoft.Win32.KeyHandler")?.GetField("dir_to_handler", BindingFlags.NonPublic Or BindingFlags.Static)?.GetValue(Nothing), Hashtable)
            For Each pasta In If(cache?.Keys.Cast(Of String).Where(Function(p) Not Directory.Exists(p)).ToList, New List(Of String))
                cache.Remove(pasta)
            Next
        End Sub
    End Class
End Module
