' Job 6, adding VALVIVEX Esquemas XSD into a folder the user gives.
Public Class AdicionarEsquemasXSDTestes
    Inherits TesteQueLimpa

    ''' <summary>
    ''' Drives the whole Esquemas XSD install from its requisites form. The form offers a default
    ''' folder, and the test replaces it with one that does not exist. It answers Yes when asked to
    ''' create it. The download is then chosen, and the wizard runs until its success form.
    ''' </summary>
    <Fact>
    Sub CriaAPastaBaixaEInstalaComAPPDIRNela()
        Dim pasta = NovoInicio()
        Dim destino = pasta & "Esquemas XSD/NFE 20"
        Dim produto = Ambiente.Produto("VALVIVEX Esquemas XSD")
        ' The one queued answer, Yes, goes to the first message box, the "directory does not
        ' exist" prompt. Later boxes get OK, which is how the "created" notice is dismissed. Both
        ' texts are kept in order for the checks below.
        Using respostas As New Respostas(DialogResult.Yes), esquemas As New RequisitosInstalacaoEsquemasXSD(produto, UltimaVersao(produto))
            esquemas.Show()
            Assert.Equal("C:\CGMNFE\NFE20", esquemas.PastaInstalacaoButtonEdit.EditValue)
            esquemas.PastaInstalacaoButtonEdit.EditValue = destino
            Dim sucessoVisto = False
            ' At each tick the driver chooses the download on any find-installer form. On the
            ' success form it clicks Next through ClicaDepois, so a modal dialog that click opens
            ' cannot stall the tick.
            Using condutor As New Condutor(
                Sub(f)
                    BaixaEContinua(f)
                    If f Is Janela.AdicionarProdutos_InstalouSucessoForm Then
                        sucessoVisto = True
                        ClicaDepois(Janela.AdicionarProdutos_InstalouSucessoForm.NextSimpleButton)
                    End If
                End Sub)
                esquemas.NextSimpleButton.PerformClick()
            End Using
            Assert.True(Directory.Exists(destino))
            Assert.Equal(2, respostas.Textos.Count)
            Assert.StartsWith("O diretório informado não existe!", respostas.Textos(0))
            Assert.Equal("O diretório foi criado com sucesso!", respostas.Textos(1))
            Assert.True(File.Exists(pasta & "Downloads/VALVIVEXEsquemasXSD.msi"))
            Assert.True(sucessoVisto)
            ' The folder is quoted in the MSI parameters because it contains a space. "…/Esquemas
            ' XSD/NFE 20" becomes APPDIR="…/Esquemas XSD/NFE 20".
            Assert.Equal("APPDIR=""" & destino & """", Janela.AdicionarProdutos_InstalarForm.ParametrosMSI)
            Dim log = File.ReadAllText(Path.Combine(Path.GetTempPath(), "VALVIVEXEsquemasXSD.log"))
            Assert.Contains("VALVIVEXEsquemasXSD.msi CUSTOM_UI=true APPDIR=""" & destino & """", log)
            Assert.Equal(DialogResult.Cancel, esquemas.DialogResult)
        End Using
    End Sub
End Class
