' Job 5, adding a product: the wizard's steps as MainForm's Adicionar chains them, and the rules
' they rest on.
Public Class AdicionarProdutoTestes
    Inherits TesteQueLimpa

    ''' <summary>
    ''' Upgrade code and product code pairs, in the form Registro.Produto writes to the registry:
    ''' one pair for VALVIVEX Exemplo and one for its requisite.
    ''' </summary>
    Const Exemplo = "{85E0A69D-A3AC-4E79-853F-E62954F8EE00}", ExemploProduto = "{8C55B3CF-0CB7-43D2-B5AB-E9BFBAF4892C}"
    Const Requisito = "{68D6E1D2-1EE9-467C-87A3-AFCD65FBFE29}", RequisitoProduto = "{61BE27C7-B22E-4529-96E9-7E6D53CAA6B1}"

    ''' <summary>
    ''' Walks the whole wizard for VALVIVEX Exemplo. The steps are: catalogue, requisite installed
    ''' through its own forms, installer downloaded, pre-install check, then the .msi run.
    ''' </summary>
    <Fact>
    Sub AdicionaOExemploInstalandoSeuRequisitoEBaixandoOInstalador()
        Dim pasta = NovoInicio()
        ' Each step's form is created by the step before it and reached through the main window.
        ' They are collected here so the Finally disposes every one, even when an assertion fails
        ' midway.
        Dim formas As New List(Of Form)
        Using registro As New Registro
            Try
                ' Catalogue: the user checks VALVIVEX Exemplo and goes on.
                Dim escolha As New AdicionarProdutoPrincipalForm(ProdutosInstalados())
                formas.Add(escolha)
                escolha.Show()
                Dim grade = escolha.CatalogoProdutosGridView
                ClicaCelula(grade, Linha(grade, "Nome", "VALVIVEX Exemplo"), escolha.SelecaoGridColumn)
                Assert.Contains("<b>VALVIVEX Exemplo</b> versão <b>1.0.0</b>", escolha.LabelControl2.Text)
                escolha.NextSimpleButton.PerformClick()
                Assert.Equal(DialogResult.OK, escolha.DialogResult)

                ' Requisites: the missing one is installed through its own forms.
                Dim requisitos = Janela.AdicionarProdutos_RequisitosForm
                formas.Add(requisitos)
                requisitos.Show()
                Dim lista = requisitos.RequisitosGridView
                ' StatusAcoes is filled in by the background check. If(…, DBNull.Value) turns a
                ' Nothing, from a row not yet in the grid, into DBNull. That way the wait
                ' continues both while the grid is empty and while the cell is still unset.
                Esperar(Function() Not IsDBNull(If(lista.GetRowCellValue(0, "StatusAcoes"), DBNull.Value)))
                Assert.Equal("VALVIVEX Requisito Exemplo", lista.GetRowCellValue(0, "Nome"))
                Assert.Equal("Nenhuma", lista.GetRowCellValue(0, "VersaoInstalada"))
                Assert.Same(requisitos.AcoesInstalarRepositoryItemButtonEdit, EditorDaCelula(lista, 0, requisitos.AcoesGridColumn))
                Assert.False(requisitos.NextSimpleButton.Enabled)
                ' The registry write runs only once the requisite's install form opens. That is
                ' why the form's recheck afterwards finds version 2.0.0 installed.
                Assert.True(InstalaPrimeiroRequisito(lista, requisitos.AcoesGridColumn, Sub() registro.Produto(Requisito, RequisitoProduto, "DisplayVersion", "2.0.0")))
                Assert.True(File.Exists(pasta & "Downloads/VALVIVEXRequisitoExemplo.msi"))
                Esperar(Function() requisitos.NextSimpleButton.Enabled)
                Assert.Equal("2.0.0", lista.GetRowCellValue(0, "VersaoInstalada"))
                Assert.Same(requisitos.AcoesDesativadoRepositoryItemButtonEdit, EditorDaCelula(lista, 0, requisitos.AcoesGridColumn))
                requisitos.NextSimpleButton.PerformClick()

                ' Finding the installer: not on this computer, so it is downloaded.
                Dim busca = Janela.AdicionarProdutos_EncontrarForm
                formas.Add(busca)
                EscolheODownload(busca)
                Esperar(Function() busca.NextSimpleButton.Enabled)
                Assert.StartsWith("O download foi concluído!", busca.LabelControl1.Text)
                ' A finished download leaves the progress bar at 100.
                Assert.Equal(100, CInt(busca.DownloadProgressBarControl.EditValue))
                busca.NextSimpleButton.PerformClick()

                ' Pre-install check, then the .msi through the installer session.
                Dim verificacao = Janela.AdicionarProdutos_VerificarForm
                formas.Add(verificacao)
                verificacao.Show()
                ' No Backup is running here, so the check finds nothing to stop for. The wait
                ' relies on it then opening the install step by itself.
                Esperar(Function() Janela.AdicionarProdutos_InstalarForm IsNot Nothing)
                Dim instalacao = Janela.AdicionarProdutos_InstalarForm
                formas.Add(instalacao)
                instalacao.Show()
                Esperar(Function() Janela.AdicionarProdutos_InstalouSucessoForm IsNot Nothing)
                Assert.Equal(DialogResult.OK, instalacao.DialogResult)
                Assert.Null(Janela.AdicionarProdutos_InstalouFalhaForm)
                Dim log = File.ReadAllText(Path.Combine(Path.GetTempPath(), "VALVIVEXExemplo.log"))
                ' The program joins the folder and file name with a backslash. A pasta of
                ' "/tmp/velrivan-x/" therefore shows in the log as
                ' "/tmp/velrivan-x/Downloads\VALVIVEXExemplo.msi".
                Assert.Contains("Install " & pasta & "Downloads\VALVIVEXExemplo.msi CUSTOM_UI=true", log)
            Finally
                formas.ForEach(Sub(f) f.Dispose())
            End Try
        End Using
    End Sub

    <Fact>
    Sub CatalogoEscondeOInstaladorEOsNaoAdicionaveisERecusaOInstalado()
        ' The catalogue rows are edited in memory after loading. The form built afterwards sees
        ' the edited values.
        NovoInicio()
        ' The tool is left out by its name, MySQL Server by NaoAdicionavel; Esquemas XSD lacks an MD5.
        Produto("VALVIVEX Instalador")("NaoAdicionavel") = False
        Produto("MySQL Server 5.7")("NaoAdicionavel") = True
        UltimaVersao(Produto("VALVIVEX Esquemas XSD"))("MD5") = DBNull.Value
        Using registro As New Registro
            ' VALVIVEX Exemplo is registered as installed, so the catalogue must draw it grey and
            ' refuse to check it.
            registro.Produto(Exemplo, ExemploProduto, "DisplayVersion", "1.0.0")
            Using escolha As New AdicionarProdutoPrincipalForm(ProdutosInstalados())
                escolha.Show()
                Dim grade = escolha.CatalogoProdutosGridView, selecao = escolha.SelecaoGridColumn
                ' Only three rows are shown. Row 3 reads Nothing because no such row exists.
                Assert.Equal({"VALVIVEX Exemplo", "VALVIVEX Backup", "VALVIVEX Esquemas XSD", Nothing}, Enumerable.Range(0, 4).Select(Function(h) grade.GetRowCellValue(h, "Nome")))
                ' The installed product is drawn greyed, the others are not.
                Dim cores As New Dictionary(Of Integer, System.Drawing.Color)
                ' Records the text colour each row is drawn with. Refresh forces a paint, and the
                ' wait lasts until row 1 has been drawn.
                AddHandler grade.CustomDrawCell, Sub(s, e) cores(e.RowHandle) = e.Appearance.ForeColor
                escolha.Refresh()
                Esperar(Function() cores.ContainsKey(1), 5)
                Assert.Equal(System.Drawing.Color.Gray, cores(0))
                Assert.NotEqual(System.Drawing.Color.Gray, cores(1))
                ClicaCelula(grade, 0, selecao)
                ' NotEqual True covers both False and an unset DBNull. Either way the installed
                ' product was not checked.
                Assert.NotEqual(True, grade.GetRowCellValue(0, "Selecao"))
                Assert.False(escolha.NextSimpleButton.Enabled)
                ClicaCelula(grade, 2, selecao)
                ' An Esquemas XSD version without an MD5 can be checked. It still gets this
                ' message, and Next stays disabled.
                Assert.Equal("Não será possível instalar este produto. Contate a administração!", escolha.LabelControl2.Text)
                Assert.False(escolha.NextSimpleButton.Enabled)
                ' Checking another product unchecks the first; unchecking it leaves nothing to go on with.
                ClicaCelula(grade, 1, selecao)
                Assert.True(escolha.NextSimpleButton.Enabled)
                ' Equals(True) counts a DBNull cell as unchecked.
                Assert.Equal({False, True, False}, Enumerable.Range(0, 3).Select(Function(h) grade.GetRowCellValue(h, "Selecao").Equals(True)))
                ClicaCelula(grade, 1, selecao)
                Assert.False(escolha.NextSimpleButton.Enabled)
                ' A product with no published version can't be gone on with either.
                ClicaCelula(grade, 1, selecao)
                ' The newest version row is deleted from the loaded catalogue. The product then
                ' has no version to offer, which gives the same message as the missing MD5.
                UltimaVersao(Produto("VALVIVEX Esquemas XSD")).Delete()
                ClicaCelula(grade, 2, selecao)
                Assert.Equal("Não será possível instalar este produto. Contate a administração!", escolha.LabelControl2.Text)
                Assert.False(escolha.NextSimpleButton.Enabled)
            End Using
        End Using
    End Sub

    <Fact>
    Sub RequisitoDeOutraVersaoPedeAtualizarEDetemSoQuandoForcadoSemRequisitoSegueDireto()
        NovoInicio()
        ' ligacao is the first RequisitosProdutos row. The loop below sets its ForcaVersao.
        Dim exemplo = Produto("VALVIVEX Exemplo"), ligacao = Catalogo.catalogoDataSet.Tables("RequisitosProdutos").Rows(0)
        Using registro As New Registro
            ' The requisite is installed at 1.5.0 under another product code with the same upgrade
            ' code. The form finds it through that upgrade code.
            registro.Produto(Requisito, "{0A4E2C6B-3F1D-4B8A-9C57-E1D2F3A4B5C6}", "DisplayVersion", "1.5.0")
            For Each forcada In {False, True}
                ligacao("ForcaVersao") = forcada
                Using requisitos As New RequisitosGerenciamentoForm(RequisitosGerenciamentoForm.TipoInstalacao.Instalacao, exemplo, UltimaVersao(exemplo))
                    requisitos.Show()
                    Dim lista = requisitos.RequisitosGridView
                    ' Waiting for the background worker to finish as well makes Next's state final
                    ' before it is checked.
                    Esperar(Function() Not IsDBNull(If(lista.GetRowCellValue(0, "StatusAcoes"), DBNull.Value)) AndAlso Not requisitos.RequisitosBackgroundWorker.IsBusy)
                    Assert.Equal("1.5.0", lista.GetRowCellValue(0, "VersaoInstalada"))
                    Assert.Same(requisitos.AcoesAtualizarRepositoryItemButtonEdit, EditorDaCelula(lista, 0, requisitos.AcoesGridColumn))
                    ' In both passes the row asks for Atualizar. Next is held back only when the
                    ' version is forced: False gives Next enabled, True gives it disabled.
                    Assert.Equal(Not forcada, requisitos.NextSimpleButton.Enabled)
                End Using
            Next
            ' The required version installed too, listed after the other one: nothing is missing.
            registro.Produto(Requisito, RequisitoProduto, "DisplayVersion", "2.0.0")
            Using requisitos As New RequisitosGerenciamentoForm(RequisitosGerenciamentoForm.TipoInstalacao.Instalacao, exemplo, UltimaVersao(exemplo))
                requisitos.Show()
                ' The longer wait leaves room for the form to go through both installed product
                ' codes.
                Esperar(Function() requisitos.NextSimpleButton.Enabled, 10)
            End Using
            ' A product without requisites goes straight on to finding its installer.
            Dim backup = Produto("VALVIVEX Backup")
            Using requisitos As New RequisitosGerenciamentoForm(RequisitosGerenciamentoForm.TipoInstalacao.Instalacao, backup, UltimaVersao(backup))
                requisitos.Show()
                ' With nothing to check, the requisites form closes itself with OK and sets the
                ' find-installer step on the main window.
                Esperar(Function() Janela.AdicionarProdutos_EncontrarForm IsNot Nothing)
                Assert.Equal(DialogResult.OK, requisitos.DialogResult)
            End Using
        End Using
    End Sub

    <Fact>
    Sub DownloadQueFalhaETentadoDeNovoPorContinuar()
        NovoInicio()
        Dim exemplo = Produto("VALVIVEX Exemplo")
        ' Exemplo is qualified because VB names ignore case, so the local exemplo hides the
        ' constant. The row is found by its upgrade code and product code in a copy of the table.
        ' The file-name change below therefore leaves the loaded catalogue as it is.
        Dim versao = UltimaVersao(exemplo).Table.Copy().Rows.Find(New Object() {AdicionarProdutoTestes.Exemplo, ExemploProduto})
        ' A random file name the server does not hold, so the first download fails.
        versao("ArquivoInstalador") = Guid.NewGuid().ToString("N") & ".msi"
        Dim noServidor = Path.Combine(PastaServidor, "Instalador", "Instaladores", "VALVIVEX Exemplo", "1.0.0", versao("ArquivoInstalador"))
        Using busca As New AdicionarProdutoEncontrarInstaladorForm(exemplo, versao)
            Try
                EscolheODownload(busca)
                Esperar(Function() busca.NextSimpleButton.Enabled)
                Assert.StartsWith("O download falhou!", busca.LabelControl1.Text)
                ' The server has it now: Continuar downloads it again.
                File.WriteAllText(noServidor, "instalador")
                ' The version's MD5 is set to the new file's, so the downloaded copy passes the
                ' check.
                versao("MD5") = retornaMD5Arquivo(noServidor)
                busca.NextSimpleButton.PerformClick()
                ' Continuar after a failed download starts it again, and Next stays disabled while
                ' it runs.
                Assert.False(busca.NextSimpleButton.Enabled)
                Esperar(Function() busca.NextSimpleButton.Enabled)
                Assert.StartsWith("O download foi concluído!", busca.LabelControl1.Text)
                busca.NextSimpleButton.PerformClick()
                Assert.NotNull(Janela.AdicionarProdutos_VerificarForm)
            Finally
                ' Removes the file from the server's folder, so later tests see the server as
                ' before.
                File.Delete(noServidor)
            End Try
        End Using
    End Sub

    <Fact>
    Sub InstaladorComMD5ErradoNaoEAceitoOCertoNestePCE()
        Dim pasta = NovoInicio()
        Dim exemplo = Produto("VALVIVEX Exemplo"), versao = UltimaVersao(exemplo)
        Dim local = pasta & "Instaladores/VALVIVEXExemplo.msi", baixado = pasta & "Downloads/VALVIVEXExemplo.msi"
        For Each arquivo In {local, baixado}
            Directory.CreateDirectory(Path.GetDirectoryName(arquivo))
            ' "outro" gives both files an MD5 other than the catalogue's.
            File.WriteAllText(arquivo, "outro")
        Next
        Using respostas As New Respostas, busca As New AdicionarProdutoEncontrarInstaladorForm(exemplo, versao)
            EscolheODownload(busca)
            ' The local copy is refused, so the search reports failure. The refused copy in the
            ' download folder raises the one message box, which Respostas answers with OK. The
            ' download then replaces it with the right file.
            Assert.StartsWith("Foi encontrado um arquivo na pasta de download", respostas.Textos.Single())
            Esperar(Function() busca.NextSimpleButton.Enabled)
            Assert.Equal(versao("MD5"), retornaMD5Arquivo(baixado))
        End Using
        ' With a correct copy in Instaladores, the second form finds it on this computer and keeps
        ' its path in the radio button's Tag.
        File.Copy(baixado, local, True)
        Using busca As New AdicionarProdutoEncontrarInstaladorForm(exemplo, versao)
            busca.Show()
            Esperar(Function() busca.InstaladorLocalRadioButton.Checked)
            Assert.StartsWith(pasta & "Instaladores", busca.InstaladorLocalRadioButton.Tag)
            busca.NextSimpleButton.PerformClick()
            Assert.NotNull(Janela.AdicionarProdutos_VerificarForm)
        End Using
    End Sub

    <Fact>
    Sub VerificacaoPedeParaFecharOBackupEmExecucao()
        NovoInicio()
        Dim backup = Produto("VALVIVEX Backup")
        Dim processo = IniciaBackup()
        Using respostas As New Respostas, verificacao As New AdicionarProdutoVerificacaoForm(backup, UltimaVersao(backup), "VALVIVEXBackup-4.0.131.msi")
            verificacao.Show()
            Esperar(Function() verificacao.InfoLabelControl.Text = "Há algo que precisa de sua atenção antes da instalação!")
            Assert.False(verificacao.NextSimpleButton.Enabled)
            verificacao.VALVIVEXBackup_FinalizarSimpleButton.PerformClick()
            Esperar(Function() verificacao.NextSimpleButton.Enabled)
            Assert.True(processo.HasExited)
            ' The install step opens only on Continuar, not when the check clears.
            Assert.Null(Janela.AdicionarProdutos_InstalarForm)
            verificacao.NextSimpleButton.PerformClick()
            Assert.NotNull(Janela.AdicionarProdutos_InstalarForm)
        End Using
    End Sub

    <Fact>
    Sub InstalacaoSemOMsiFalhaComOLogOutroInstaladorValePeloCodigoDeSaida()
        Dim pasta = NovoInicio()
        ' A random name no file has. The installer session's log is named after its base name, in
        ' the temp folder.
        Dim msi = pasta & Guid.NewGuid().ToString("N") & ".msi"
        Dim log = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(msi) & ".log")
        Try
            Assert.Equal(DialogResult.Abort, Instala(msi))
            Using falha = Janela.AdicionarProdutos_InstalouFalhaForm
                falha.Show()
                ' SimpleButton1 is shown for a failed .msi run and hidden for a failed other
                ' installer, as the two failure forms below show.
                Assert.True(falha.SimpleButton1.Visible)
            End Using
            Assert.Contains(msi, File.ReadAllText(log))
            ' An installer that is not an .msi is judged by its exit code. Exit 0 gives OK with
            ' the success form, and exit 3 gives Abort.
            Assert.Equal(DialogResult.OK, Instala(Script(pasta & "instalador.exe", "exit 0")))
            Assert.NotNull(Janela.AdicionarProdutos_InstalouSucessoForm)
            Assert.Equal(DialogResult.Abort, Instala(Script(pasta & "instalador.exe", "exit 3")))
            Using falha = Janela.AdicionarProdutos_InstalouFalhaForm
                falha.Show()
                Assert.False(falha.SimpleButton1.Visible)
            End Using
        Finally
            File.Delete(log)
        End Try
    End Sub

    ''' <summary>The main window's table of installed products, as its Adicionar button hands it on.</summary>
    Private Shared Function ProdutosInstalados() As DataTable
        Janela.CarregaProdutosInstalados()
        ' The table is a private field of the main window, filled in by CarregaProdutosInstalados,
        ' so it is read by reflection.
        Return GetType(MainForm).GetField("produtosInstaladosDataTable", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Janela)
    End Function

    ''' <summary>Shows a find-installer form that found nothing on this computer, and chooses the download.</summary>
    Private Shared Sub EscolheODownload(busca As AdicionarProdutoEncontrarInstaladorForm)
        busca.Show()
        ' The local search runs after Show. The download can be chosen only once that search has
        ' reported failure.
        Esperar(Function() busca.InstaladorLocalRadioButton.Text.StartsWith("Não foi possível"))
        busca.FazerDownloadRadioButton.PerformClick()
        busca.NextSimpleButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Installs VALVIVEX Exemplo from the file given, as the pre-install check hands it on, with a
    ''' fresh main window to take the result form.
    ''' </summary>
    Private Shared Function Instala(arquivo As String) As DialogResult
        ' Assigning Nothing to a My.Forms default instance discards it, so Janela creates a new
        ' MainForm on next use. Its result-form properties then reflect only this install.
        VelriVan.My.MyProject.Forms.MainForm = Nothing
        Dim exemplo = Produto("VALVIVEX Exemplo")
        Using instalacao As New AdicionarProdutoInstalacaoForm(exemplo, UltimaVersao(exemplo), arquivo)
            instalacao.Show()
            ' DialogResult stays None until the install finishes and sets OK or Abort.
            Esperar(Function() instalacao.DialogResult <> DialogResult.None)
            Return instalacao.DialogResult
        End Using
    End Function
End Class
