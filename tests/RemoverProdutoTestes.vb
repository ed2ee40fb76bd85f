' Job 9, removing a product: MainForm's Remover button, and for VALVIVEX Backup the check that it
' is closed (RemoverProdutoVerificacaoForm) and the silent uninstall (RemoverProdutoDesinstalacaoForm).
Public Class RemoverProdutoTestes
    Inherits TesteQueLimpa

    Friend Const UpgradeBackup = "{9F9ED023-EF94-460D-B684-1C6AECA3E448}"
    ''' <summary>
    ''' Upgrade and product codes of the backup product, shared by the tests below.
    ''' </summary>
    Friend Const Backup131 = "{475FCA18-B0F4-461E-AC14-12C9F341799F}"

    <Fact>
    Sub ForaDoCatalogoRodaODesinstaladorERecarregaALista()
        Dim pasta = NovoInicio()
        Dim argumentos = pasta & "argumentos"
        ' The script saves its arguments to a file, read right after the click.
        Dim desinstalador = Script(pasta & "desinstalador de teste", "echo ""$@"" > " & argumentos)
        Dim codigo = "{3D0C5B7E-5A41-4F0B-9C7A-2E6B1D4F8A91}"
        Using registro As New Registro, principal As New MainForm
            registro.Escreve("SOFTWARE\VALVIVEX\VALVIVEX Avulso T3", "ProductCode", codigo, "Version", "2.1")
            ' The uninstall string quotes a path containing spaces, so the handler must split off
            ' the quoted program before passing the rest as arguments.
            registro.Escreve("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & codigo, "UninstallString", """" & desinstalador & """ /x" & codigo & " /quiet")
            principal.Show()
            Dim linha = FocaProdutoInstalado(principal, codigo)
            Assert.True(principal.RemoverProdutoSimpleButton.Enabled)
            ' The argument file is read with no wait right after this, so the click returns only
            ' once the uninstaller has ended.
            principal.RemoverProdutoSimpleButton.PerformClick()
            ' The quoted program, with all its arguments.
            Assert.Equal("/x" & codigo & " /quiet", File.ReadAllText(argumentos).Trim())
            ' The list was built again.
            Assert.Equal(DataRowState.Detached, linha.RowState)
            ' A new row with the same product code shows the product is still listed after the
            ' rebuild.
            Assert.NotNull(CType(principal.ProdutosInstaladosGridControl.DataSource, DataTable).Rows.Find(codigo))
        End Using
    End Sub

    <Fact>
    Sub BackupPedeParaFecharDesinstalaEmSilencioEAvisa()
        Dim pasta = NovoInicio()
        Dim argumentos = pasta & "argumentos"
        ' A fake MsiExec.exe in a folder put on PATH by NoPath, so the bare name in the uninstall
        ' string reaches it.
        Script(pasta & "bin/MsiExec.exe", "echo ""$@"" > " & argumentos)
        Using registro As New Registro, caminho As New NoPath(pasta & "bin"), canal As New CanalDoBackup
            registro.Produto(UpgradeBackup, Backup131, "InstallLocation", "/opt/backup", "UninstallString", "MsiExec.exe /X" & Backup131)
            Dim backup = IniciaBackup()
            Janela.Show()
            FocaProdutoInstalado(Janela, Backup131)
            ' Set once Finalizar has been pressed, so the callback then only waits for Next to
            ' enable.
            Dim pediuFechar = False
            ' Drives the check window that the handler opens as a dialog.
            Using respostas As New Respostas(DialogResult.Yes), condutor As New Condutor(
                Sub(f)
                    ' The callback is handed forms other than the check window too, and ignores
                    ' them.
                    Dim verificacao = TryCast(f, RemoverProdutoVerificacaoForm)
                    If verificacao Is Nothing Then Return
                    If Not pediuFechar AndAlso verificacao.VALVIVEXBackup_EmExecucaoPanelControl.Visible Then
                        pediuFechar = True
                        verificacao.VALVIVEXBackup_FinalizarSimpleButton.PerformClick()
                    ElseIf pediuFechar AndAlso verificacao.NextSimpleButton.Enabled Then
                        verificacao.NextSimpleButton.PerformClick()
                    End If
                End Sub, 100)
                Janela.RemoverProdutoSimpleButton.PerformClick()
                Assert.True(pediuFechar)
                Assert.True(backup.HasExited)
                ' The stored "/X" & Backup131 gets " /qn" appended for the silent uninstall.
                Assert.Equal("/X" & Backup131 & " /qn", File.ReadAllText(argumentos).Trim())
                ' Respostas answers Yes to both messages and records their texts: the
                ' confirmation, then the success notice.
                Assert.Equal({"Você deseja mesmo desinstalar o VALVIVEX Backup?", "O VALVIVEX Backup foi desinstalado com sucesso."}, respostas.Textos)
            End Using
        End Using
    End Sub

    <Fact>
    Sub DesinstalacaoFalhaComCodigoDeSaidaOuSemPrograma()
        Dim pasta = NovaPastaComum()
        Dim tabela As New DataTable
        tabela.Columns.Add("Nome") : tabela.Columns.Add("Versao")
        Dim linha = tabela.Rows.Add("VALVIVEX Backup", "4.0.131")
        ' A script exiting with code 3 and a path with no program: both must end the uninstall
        ' window with Abort.
        For Each programa In {Script(pasta & "falha", "exit 3"), pasta & "ausente"}
            Using desinstalacao As New RemoverProdutoDesinstalacaoForm(linha, {programa, "/X" & Backup131})
                desinstalacao.Show()
                ' The window closes itself when done, so the test waits for it to hide.
                Esperar(Function() Not desinstalacao.Visible)
                Assert.Equal(DialogResult.Abort, desinstalacao.DialogResult)
            End Using
        Next
    End Sub
End Class
