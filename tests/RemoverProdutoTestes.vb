' Job 9, removing a product: MainForm's Remover button, and for VALVIVEX Backup the check that it
' is closed (RemoverProdutoVerificacaoForm) and the silent uninstall (RemoverProdutoDesinstalacaoForm).
Public Class RemoverProdutoTestes
    Inherits TesteQueLimpa

    Friend Const UpgradeBackup = "{9F9ED023-EF94-460D-B684-1C6AECA3E448}"
    Friend Const Backup131 = "{475FCA18-B0F4-461E-AC14-12C9F341799F}"
    Friend Shared ReadOnly StubBackup As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(RemoverProdutoTestes).Assembly.Location), "..", "..", "..", "..", "stubs", "VALVIVEXBackup"))

    ''' <summary>Shows the main window and focuses the row of the product code given.</summary>
    Friend Shared Function MostraComFoco(principal As MainForm, productCode As String) As DataRow
        principal.Show()
        Dim tabela = CType(principal.ProdutosInstaladosGridControl.DataSource, DataTable)
        Dim linha = tabela.Rows.Find(productCode)
        principal.ProdutosInstaladosGridView.FocusedRowHandle = tabela.Rows.IndexOf(linha)
        Return linha
    End Function

    <Fact>
    Sub ForaDoCatalogoRodaODesinstaladorERecarregaALista()
        NovaPastaComum()
        CarregaCatalogoDoServidor()
        Dim scripts = PastaDeScripts()
        Dim argumentos = Path.Combine(scripts, "argumentos")
        Dim desinstalador = Script(scripts, "desinstalador", "echo ""$@"" > " & argumentos)
        Dim codigo = "{3D0C5B7E-5A41-4F0B-9C7A-2E6B1D4F8A91}"
        Using registro As New Registro, principal As New MainForm
            registro.Escreve("SOFTWARE\VALVIVEX\VALVIVEX Avulso T3", "ProductCode", codigo, "Version", "2.1")
            registro.Escreve("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & codigo, "UninstallString", desinstalador & " /x" & codigo & " /quiet")
            Dim linha = MostraComFoco(principal, codigo)
            Assert.True(principal.RemoverProdutoSimpleButton.Enabled)
            principal.RemoverProdutoSimpleButton.PerformClick()
            ' Parts 0 and 1 of UninstallString only.
            Assert.Equal("/x" & codigo, File.ReadAllText(argumentos).Trim())
            ' The list was built again.
            Assert.Equal(DataRowState.Detached, linha.RowState)
            Assert.NotNull(CType(principal.ProdutosInstaladosGridControl.DataSource, DataTable).Rows.Find(codigo))
        End Using
    End Sub

    <Fact>
    Sub BackupPedeParaFecharDesinstalaEmSilencioEAvisa()
        NovaPastaComum()
        CarregaCatalogoDoServidor()
        Dim scripts = PastaDeScripts()
        Dim argumentos = Path.Combine(scripts, "argumentos")
        Script(scripts, "MsiExec.exe", "echo ""$@"" > " & argumentos)
        Using registro As New Registro, chave As New ChaveDoUpgradeCode(UpgradeBackup), caminho As New NoPath(scripts), canal As New CanalDoBackup
            registro.Produto(UpgradeBackup, Backup131, "InstallLocation", "/opt/backup", "UninstallString", "MsiExec.exe /X" & Backup131)
            Dim backup = IniciaComoBackup(StubBackup)
            Dim principal = VelriVan.My.MyProject.Forms.MainForm
            MostraComFoco(principal, Backup131)
            Dim pediuFechar = False
            Using respostas As New Respostas(DialogResult.Yes), condutor As New Timer With {.Interval = 100}
                ' Drives the check window that the handler opens as a dialog.
                AddHandler condutor.Tick, Sub()
                                              Dim verificacao = Application.OpenForms.OfType(Of RemoverProdutoVerificacaoForm).FirstOrDefault()
                                              If verificacao Is Nothing Then Return
                                              If Not pediuFechar AndAlso verificacao.VALVIVEXBackup_EmExecucaoPanelControl.Visible Then
                                                  pediuFechar = True
                                                  verificacao.VALVIVEXBackup_FinalizarSimpleButton.PerformClick()
                                              ElseIf pediuFechar AndAlso verificacao.NextSimpleButton.Enabled Then
                                                  verificacao.NextSimpleButton.PerformClick()
                                              End If
                                          End Sub
                condutor.Start()
                principal.RemoverProdutoSimpleButton.PerformClick()
                Assert.True(pediuFechar)
                Assert.True(backup.HasExited)
                Assert.Equal("/X" & Backup131 & " /qn", File.ReadAllText(argumentos).Trim())
                Assert.Equal({"Você deseja mesmo desinstalar o VALVIVEX Backup?", "O VALVIVEX Backup foi desinstalado com sucesso."}, respostas.Textos)
            End Using
        End Using
    End Sub

    <Fact>
    Sub DesinstalacaoFalhaComCodigoDeSaidaOuSemPrograma()
        Dim scripts = PastaDeScripts()
        Dim tabela As New DataTable
        tabela.Columns.Add("Nome") : tabela.Columns.Add("Versao")
        Dim linha = tabela.Rows.Add("VALVIVEX Backup", "4.0.131")
        For Each programa In {Script(scripts, "falha", "exit 3"), Path.Combine(scripts, "ausente")}
            Using desinstalacao As New RemoverProdutoDesinstalacaoForm(linha, {programa, "/X" & Backup131})
                desinstalacao.Show()
                Esperar(Function() Not desinstalacao.Visible)
                Assert.Equal(DialogResult.Abort, desinstalacao.DialogResult)
            End Using
        Next
    End Sub
End Class
