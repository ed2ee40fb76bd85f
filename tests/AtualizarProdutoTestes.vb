' Job 8, updating a product: the forms MainForm's Atualizar chains, each driven as a window of
' its own, for VALVIVEX Backup 4.0.130 -> 4.0.131.
Public Class AtualizarProdutoTestes
    Inherits TesteQueLimpa

    Private Const Backup130 = "{C423549F-CC1B-487A-82F9-166504C563A6}"

    <Fact>
    Sub Backup130EBaixadoSoPodeSerForcadoEEAtualizado()
        Dim pasta = NovoInicio()
        Using registro As New Registro
            registro.Produto(RemoverProdutoTestes.UpgradeBackup, Backup130, "InstallLocation", "/opt/backup", "UninstallString", "MsiExec.exe /X" & Backup130)
            Dim principal = Janela
            principal.Show()
            Dim linha = FocaProdutoInstalado(principal, Backup130)
            Assert.True(CBool(linha("Atualizavel")))
            Assert.True(principal.AtualizarProdutoSimpleButton.Enabled)

            principal.AtualizarProdutos_SumarioForm = New AtualizarProdutoSumarioForm(principal.ProdutosInstaladosGridView.GetFocusedDataRow)
            Dim sumario = principal.AtualizarProdutos_SumarioForm
            sumario.Show()
            Assert.Equal("VALVIVEX Backup 4.0.130", sumario.VersaoInstaladaLabelControl.Text)
            Assert.Equal("VALVIVEX Backup 4.0.131", sumario.VersaoAtualizadaLabelControl.Text)
            sumario.NextSimpleButton.PerformClick()

            ' Backup has no requisites: the window passes on by itself.
            Dim requisitos = principal.AtualizarProdutos_RequisitosForm
            requisitos.Show()
            Esperar(Function() requisitos.DialogResult = DialogResult.OK)

            Dim encontrar = principal.AtualizarProdutos_EncontrarForm
            encontrar.Show()
            Esperar(Function() Not encontrar.EncontrarInstaladorLocalBackgroundWorker.IsBusy)
            encontrar.FazerDownloadRadioButton.Checked = True
            encontrar.NextSimpleButton.PerformClick()
            Esperar(Function() encontrar.NextSimpleButton.Enabled)
            Assert.Equal(100, CInt(encontrar.DownloadProgressBarControl.EditValue))
            Assert.Equal("15B01685EB4CF33B8EF405ED40AC13A2", retornaMD5Arquivo(Path.Combine(pasta, "Downloads", "VALVIVEXBackup-4.0.131.msi")))
            encontrar.NextSimpleButton.PerformClick()

            ' A running 4.0.130 cannot be asked to close: only forcing is offered.
            IniciaBackup()
            Dim verificar = principal.AtualizarProdutos_VerificarForm
            verificar.Show()
            Esperar(Function() verificar.VALVIVEXBackup_EmExecucaoPanelControl.Visible)
            Assert.False(verificar.VALVIVEXBackup_FinalizarSimpleButton.Visible)
            verificar.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.PerformClick()

            Assert.Equal(DialogResult.OK, Atualiza())
            Assert.NotNull(principal.AtualizarProdutos_AtualizouSucessoForm)
            Assert.Null(principal.AtualizarProdutos_AtualizouFalhaForm)

            ' With no version of the product left in the catalogue, the window loads to its end with
            ' Continuar disabled.
            For Each versao In Catalogo.catalogoDataSet.Tables("VersoesProdutos").Select("UpgradeCode='" & RemoverProdutoTestes.UpgradeBackup & "'")
                versao.Delete()
            Next
            Using semVersao As New AtualizarProdutoSumarioForm(linha)
                semVersao.Show()
                Assert.Equal("VALVIVEX Instalador - Atualização do VALVIVEX Backup (4.0.130 -> )", semVersao.Text)
                Assert.False(semVersao.NextSimpleButton.Enabled)
            End Using
        End Using
    End Sub

    <Fact>
    Sub BackupQueNaoFechaEmDezSegundosEAvisado()
        NovaPastaComum()
        Using canal As New CanalDoBackup, respostas As New Respostas
            Dim backup = IniciaBackupQueNaoOuve()
            Dim rows = Linhas("4.0.131")
            Using verificar As New AtualizarProdutoVerificacaoForm(rows(0), rows(1), "/tmp/nao-usado.msi")
                verificar.Show()
                Esperar(Function() verificar.VALVIVEXBackup_FinalizarSimpleButton.Visible)
                verificar.VALVIVEXBackup_FinalizarSimpleButton.PerformClick()
                Esperar(Function() respostas.Textos.Count > 0, 20)
                Assert.StartsWith("Não foi possível finalizar o VALVIVEX Backup.", respostas.Textos.Single())
                Esperar(Function() verificar.VALVIVEXBackup_FinalizarSimpleButton.Enabled, 5)
                Assert.False(verificar.NextSimpleButton.Enabled)
                Assert.False(backup.HasExited)
            End Using
        End Using
    End Sub

    <Fact>
    Sub PacoteSumidoAntesDaAtualizacaoLevaAFalha()
        NovaPastaComum()
        Dim rows = Linhas("4.0.130")
        ' Backup is not running: the check passes on by itself.
        Using verificar As New AtualizarProdutoVerificacaoForm(rows(0), rows(1), Path.Combine(Geral.pastaComum, "Downloads", "VALVIVEXBackup-4.0.131.msi"))
            verificar.Show()
            Esperar(Function() verificar.DialogResult = DialogResult.OK)
        End Using
        Assert.Equal(DialogResult.Abort, Atualiza())
        Assert.NotNull(Janela.AtualizarProdutos_AtualizouFalhaForm)
        Assert.Null(Janela.AtualizarProdutos_AtualizouSucessoForm)
    End Sub

    ''' <summary>The rows the check and update windows take: the installed product and its newest version.</summary>
    Private Shared Function Linhas(versaoInstalada As String) As DataRow()
        CarregaCatalogoDoServidor()
        Dim instalado As New DataTable
        instalado.Columns.Add("Nome") : instalado.Columns.Add("Versao")
        Return {instalado.Rows.Add("VALVIVEX Backup", versaoInstalada), Catalogo.catalogoDataSet.Tables("VersoesProdutos").Rows.Find({RemoverProdutoTestes.UpgradeBackup, RemoverProdutoTestes.Backup131})}
    End Function

    ''' <summary>
    ''' A VALVIVEX Backup that does not listen to its channel: a copy of bash named VALVIVEXBackup
    ''' (File.Copy keeps its mode) running a loop of sleeps.
    ''' </summary>
    Private Shared Function IniciaBackupQueNaoOuve() As Process
        Dim copia = Geral.pastaComum & "VALVIVEXBackup"
        File.Copy("/bin/bash", copia)
        Return IniciaComoBackup(copia, Script(Geral.pastaComum & "surdo", "while :; do sleep 0.2; done"))
    End Function

    ''' <summary>Runs the update window the check handed on to, until it ends; its result.</summary>
    ''' <summary>The update window, shown as MainForm shows it: its result picks the next screen.</summary>
    Private Shared Function Atualiza() As DialogResult
        Return Janela.AtualizarProdutos_AtualizarForm.ShowDialog(Janela)
    End Function
End Class
