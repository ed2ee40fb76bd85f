' Job 5, adding a product: the wizard's steps as MainForm's Adicionar chains them, and the rules
' they rest on.
Public Class AdicionarProdutoTestes

    Const Exemplo = "{85E0A69D-A3AC-4E79-853F-E62954F8EE00}", ExemploProduto = "{8C55B3CF-0CB7-43D2-B5AB-E9BFBAF4892C}"
    Const Requisito = "{68D6E1D2-1EE9-467C-87A3-AFCD65FBFE29}", RequisitoProduto = "{61BE27C7-B22E-4529-96E9-7E6D53CAA6B1}"

    <Fact>
    Sub AdicionaOExemploInstalandoSeuRequisitoEBaixandoOInstalador()
        Dim pasta = NovaPastaComum()
        CarregaCatalogoDoServidor()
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
                Esperar(Function() Not IsDBNull(If(lista.GetRowCellValue(0, "StatusAcoes"), DBNull.Value)))
                Assert.Equal("VALVIVEX Requisito Exemplo", lista.GetRowCellValue(0, "Nome"))
                Assert.Equal("Nenhuma", lista.GetRowCellValue(0, "VersaoInstalada"))
                Assert.Same(requisitos.AcoesInstalarRepositoryItemButtonEdit, EditorDaCelula(lista, 0, requisitos.AcoesGridColumn))
                Assert.False(requisitos.NextSimpleButton.Enabled)
                Dim viuInstalacao = False
                Using condutor As New Condutor(
                    Sub(f)
                        BaixaEContinua(f)
                        ' What the requisite's installer leaves in the registry.
                        If TypeOf f Is RequisitosInstalacaoForm AndAlso Not viuInstalacao Then
                            viuInstalacao = True
                            registro.Produto(Requisito, RequisitoProduto, "DisplayVersion", "2.0.0")
                        End If
                    End Sub)
                    ClicaCelula(lista, 0, requisitos.AcoesGridColumn)
                End Using
                Assert.True(viuInstalacao)
                Assert.True(File.Exists(pasta & "Downloads/VALVIVEXRequisitoExemplo.msi"))
                Esperar(Function() requisitos.NextSimpleButton.Enabled)
                Assert.Equal("2.0.0", lista.GetRowCellValue(0, "VersaoInstalada"))
                Assert.Same(requisitos.AcoesDesativadoRepositoryItemButtonEdit, EditorDaCelula(lista, 0, requisitos.AcoesGridColumn))
                requisitos.NextSimpleButton.PerformClick()

                ' Finding the installer: not on this computer, so it is downloaded.
                Dim busca = Janela.AdicionarProdutos_EncontrarForm
                formas.Add(busca)
                busca.Show()
                Esperar(Function() busca.InstaladorLocalRadioButton.Text.StartsWith("Não foi possível"))
                busca.FazerDownloadRadioButton.PerformClick()
                busca.NextSimpleButton.PerformClick()
                Esperar(Function() busca.NextSimpleButton.Enabled)
                Assert.StartsWith("O download foi concluído!", busca.LabelControl1.Text)
                Assert.Equal(100, CInt(busca.DownloadProgressBarControl.EditValue))
                busca.NextSimpleButton.PerformClick()

                ' Pre-install check, then the .msi through the installer session.
                Dim verificacao = Janela.AdicionarProdutos_VerificarForm
                formas.Add(verificacao)
                verificacao.Show()
                Esperar(Function() Janela.AdicionarProdutos_InstalarForm IsNot Nothing)
                Dim instalacao = Janela.AdicionarProdutos_InstalarForm
                formas.Add(instalacao)
                instalacao.Show()
                Esperar(Function() Janela.AdicionarProdutos_InstalouSucessoForm IsNot Nothing)
                Assert.Equal(DialogResult.OK, instalacao.DialogResult)
                Assert.Null(Janela.AdicionarProdutos_InstalouFalhaForm)
                Dim log = File.ReadAllText(Path.Combine(Path.GetTempPath(), "VALVIVEXExemplo.log"))
                Assert.Contains("Install " & pasta & "Downloads\VALVIVEXExemplo.msi CUSTOM_UI=true", log)
            Finally
                formas.ForEach(Sub(f) f.Dispose())
                FechaJanela()
            End Try
        End Using
    End Sub
End Class
