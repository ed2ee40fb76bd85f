' What the tests share: a data folder of their own, the server stand-in's folder, answers to the
' program's message boxes and a driver for its dialogs, waiting while the forms work, a user's
' clicks, registry keys removed after a test, scripts standing in for host programs, VALVIVEX
' Backup running, and the clean-up after each test.
Imports System.Reflection
Imports System.Threading
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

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

    ''' <summary>A fresh data folder with the server's catalogue loaded.</summary>
    Function NovoInicio() As String
        Dim pasta = NovaPastaComum()
        CarregaCatalogoDoServidor()
        Return pasta
    End Function

    ''' <summary>A catalogue row of the table, found by product name.</summary>
    Function Produto(nome As String) As DataRow
        Return Catalogo.catalogoDataSet.Tables("CatalogoProdutos").Select("Nome='" & nome & "'").Single()
    End Function

    ''' <summary>The newest version of a catalogue product.</summary>
    Function UltimaVersao(produto As DataRow) As DataRow
        Return Catalogo.catalogoDataSet.Tables("VersoesProdutos").Select("UpgradeCode='" & produto("UpgradeCode") & "'", "DataHoraPublicacao DESC").First()
    End Function

    ''' <summary>The main window the forms reach as MainForm (its default instance).</summary>
    ReadOnly Property Janela As MainForm
        Get
            Return VelriVan.My.MyProject.Forms.MainForm
        End Get
    End Property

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
    ''' Acts on the program's dialogs while it lives: at each tick the action sees every visible
    ''' form. Actions must not block (use ClicaDepois), as a click may open a modal dialog. After a
    ''' minute it cancels the dialogs, so a stuck flow fails instead of hanging the run.
    ''' </summary>
    Friend Class Condutor
        Implements IDisposable

        Private ReadOnly acao As Action(Of Form)
        Private WithEvents relogio As New System.Windows.Forms.Timer
        Private ReadOnly limite As DateTime = DateTime.Now.AddMinutes(1)

        Sub New(acao As Action(Of Form), Optional intervalo As Integer = 150)
            Me.acao = acao
            relogio.Interval = intervalo
            relogio.Start()
        End Sub

        Private Sub relogio_Tick(sender As Object, e As EventArgs) Handles relogio.Tick
            For Each forma In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList
                If DateTime.Now > limite Then forma.DialogResult = DialogResult.Cancel Else acao(forma)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            relogio.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Answers the message boxes shown while it lives, in order (OK once the answers run out),
    ''' and keeps their texts.
    ''' </summary>
    Friend Class Respostas
        Implements IDisposable

        Public ReadOnly Textos As New List(Of String)
        Private ReadOnly fila As Queue(Of DialogResult)
        Private ReadOnly condutor As Condutor

        Sub New(ParamArray respostas As DialogResult())
            fila = New Queue(Of DialogResult)(respostas)
            condutor = New Condutor(AddressOf Responde, 100)
        End Sub

        Private Sub Responde(caixa As Form)
            If caixa.GetType.Name <> "MessageBoxForm" Then Return
            Textos.Add(caixa.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(caixa))
            caixa.DialogResult = If(fila.Count > 0, fila.Dequeue(), DialogResult.OK)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            condutor.Dispose()
        End Sub
    End Class

    ''' <summary>Clicks a button once the current event is over, so a dialog it opens does not block the caller.</summary>
    Sub ClicaDepois(botao As Control)
        botao.BeginInvoke(New Action(Sub() CType(botao, Object).PerformClick()))
    End Sub

    ''' <summary>
    ''' Clicks a control that has no PerformClick (a label), as the mouse does; or double-clicks it,
    ''' given "OnDoubleClick".
    ''' </summary>
    Sub Clica(controle As Control, Optional evento As String = "OnClick")
        GetType(Control).GetMethod(evento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(controle, {EventArgs.Empty})
    End Sub

    ''' <summary>The handle of the grid row whose field holds the value (-1 for none).</summary>
    Function Linha(view As GridView, campo As String, valor As String) As Integer
        For h = 0 To 100
            If view.GetRowCellValue(h, campo) Is Nothing Then Exit For
            If CStr(view.GetRowCellValue(h, campo)) = valor Then Return h
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A user's left click on a grid cell: the row takes the focus, then the grid handles the click
    ''' (a check box cell toggles through CellValueChanging, a button cell raises ButtonClick).
    ''' </summary>
    Sub ClicaCelula(view As GridView, linha As Integer, coluna As GridColumn)
        Dim grade = view.GridControl.Controls.OfType(Of DataGridView).Single()
        Dim indice = grade.Columns.Cast(Of DataGridViewColumn).Single(Function(c) c.Tag Is coluna).Index
        view.FocusedRowHandle = linha
        GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grade,
            {New DataGridViewCellMouseEventArgs(indice, linha, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
    End Sub

    ''' <summary>The editor the grid shows in a cell (as its CustomRowCellEdit handlers pick it).</summary>
    Function EditorDaCelula(view As GridView, linha As Integer, coluna As GridColumn) As Object
        Return GetType(GridView).GetMethod("GetCellEditor", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {linha, coluna, view.GetRowCellValue(linha, coluna)})
    End Function

    ''' <summary>Focuses the main window's row of an installed product, as a user selects it, and returns its row.</summary>
    Function FocaProdutoInstalado(principal As MainForm, productCode As String) As DataRow
        Dim grade = principal.ProdutosInstaladosGridView
        grade.FocusedRowHandle = Linha(grade, "ProductCode", productCode)
        Return grade.GetFocusedDataRow()
    End Function

    ''' <summary>
    ''' For a Condutor: on a find-installer form (of a product or of a requisite) that found no
    ''' installer on this computer, chooses the download and clicks Continuar whenever it is enabled.
    ''' </summary>
    Sub BaixaEContinua(f As Form)
        Dim local, baixar As RadioButton, continuar As Control
        If TypeOf f Is AdicionarProdutoEncontrarInstaladorForm Then
            Dim busca = CType(f, AdicionarProdutoEncontrarInstaladorForm)
            local = busca.InstaladorLocalRadioButton : baixar = busca.FazerDownloadRadioButton : continuar = busca.NextSimpleButton
        ElseIf TypeOf f Is RequisitosEncontrarInstaladorForm Then
            Dim busca = CType(f, RequisitosEncontrarInstaladorForm)
            local = busca.InstaladorLocalRadioButton : baixar = busca.FazerDownloadRadioButton : continuar = busca.NextSimpleButton
        Else
            Return
        End If
        If local.Text.StartsWith("Não foi possível") Then
            If Not baixar.Checked Then baixar.PerformClick()
            If continuar.Enabled Then ClicaDepois(continuar)
        End If
    End Sub

    ''' <summary>
    ''' Installs the requisite of a requisites grid's first row by a click on its action cell: its
    ''' installer is downloaded, and once its install form opens the action writes what the
    ''' installer leaves in the registry. Whether the install form opened.
    ''' </summary>
    Function InstalaPrimeiroRequisito(lista As GridView, acoes As GridColumn, registraInstalado As Action) As Boolean
        Dim instalou = False
        Using condutor As New Condutor(
            Sub(f)
                BaixaEContinua(f)
                If TypeOf f Is RequisitosInstalacaoForm AndAlso Not instalou Then
                    instalou = True
                    registraInstalado()
                End If
            End Sub)
            ClicaCelula(lista, 0, acoes)
        End Using
        Return instalou
    End Function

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

    ''' <summary>Writes an executable shell script (a host program given by the test) and returns its path.</summary>
    Function Script(caminho As String, corpo As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(caminho))
        File.WriteAllText(caminho, "#!/bin/sh" & vbLf & corpo & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x """ & caminho & """") With {.UseShellExecute = False}).WaitForExit()
        Return caminho
    End Function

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

    Private ReadOnly Processos As New List(Of Process)

    ''' <summary>
    ''' Starts a program that runs as a process named VALVIVEXBackup (the name the checks look
    ''' for); it is ended after the test (TesteQueLimpa).
    ''' </summary>
    Function IniciaComoBackup(programa As String, Optional argumentos As String = "") As Process
        Dim processo = Process.Start(New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = False})
        Processos.Add(processo)
        Esperar(Function() Process.GetProcessesByName("VALVIVEXBackup").Any(Function(p) p.Id = processo.Id), 5)
        Return processo
    End Function

    ''' <summary>
    ''' Starts VALVIVEX Backup's stand-in (stubs/VALVIVEXBackup, found from the test assembly in
    ''' tests/bin/Debug/net48), which ends once asked to close.
    ''' </summary>
    Function IniciaBackup() As Process
        Return IniciaComoBackup(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Ambiente).Assembly.Location), "..", "..", "..", "..", "stubs", "VALVIVEXBackup")))
    End Function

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

    ''' <summary>
    ''' After each test: ends the processes it started, removes its data folder and the installer
    ''' session's log, and drops the default main window, so the next test gets a fresh one.
    ''' </summary>
    Sub Limpa()
        For Each processo In Processos.Where(Function(p) Not p.HasExited)
            processo.Kill()
            processo.WaitForExit(5000)
        Next
        Processos.Clear()
        VelriVan.My.MyProject.Forms.MainForm = Nothing
        If Geral.pastaComum.Contains("velrivan-") AndAlso Directory.Exists(Geral.pastaComum) Then Directory.Delete(Geral.pastaComum, True)
        File.Delete(Path.Combine(Path.GetTempPath(), "VALVIVEXBackup-4.0.131.log"))
    End Sub
End Module

''' <summary>Test classes that clean up after each of their tests (xunit disposes each instance).</summary>
Public MustInherit Class TesteQueLimpa
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
    End Sub
End Class
