' Job 3 (the 'Catálogo' button) and the catalogue's rules: reading it, when to fetch a newer
' one, which versions can be installed.
Imports System.Net
Imports Ionic.Zip

Friend Module CatalogoDeTeste
    Const SENHA = "<SENHA_CATALOGO>"

    ''' <summary>The server's catalogue text.</summary>
    Function CatalogoDoServidor() As String
        Using zip = ZipFile.Read(Path.Combine(PastaServidor, "Instalador", "catalogo.valvivex")), fluxo As New MemoryStream
            zip("Catalogo.xml").ExtractWithPassword(fluxo, SENHA)
            Return Text.Encoding.UTF8.GetString(fluxo.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' Packs the server's catalogue into the data folder as the server does, with the version
    ''' date given and extra elements (products, versions) added.
    ''' </summary>
    Sub GravaCatalogo(versao As String, Optional extras As String = "")
        Dim texto = CatalogoDoServidor().Replace("<Versao>2026-01-15T12:00:00</Versao>", $"<Versao>{versao}</Versao>").Replace("</ProdutosVALVIVEX>", extras & "</ProdutosVALVIVEX>")
        Using zip As New ZipFile With {.Password = SENHA}
            zip.AddEntry("Catalogo.xml", texto)
            zip.Save(Geral.pastaComum & "catalogo.valvivex")
        End Using
    End Sub
End Module

Public Class CatalogoTestes

    ''' <summary>Sends the server's catalogue (only) through a proxy nobody listens on.</summary>
    Private Class SemCatalogoNoServidor
        Implements IWebProxy
        ''' <summary>The addresses asked for.</summary>
        Friend ReadOnly Pedidos As New List(Of Uri)
        Public Property Credentials As ICredentials Implements IWebProxy.Credentials
        Public Function GetProxy(destino As Uri) As Uri Implements IWebProxy.GetProxy
            Return New Uri("http://127.0.0.1:9")
        End Function
        Public Function IsBypassed(destino As Uri) As Boolean Implements IWebProxy.IsBypassed
            Pedidos.Add(destino)
            Return Not destino.AbsolutePath.EndsWith("/catalogo.valvivex")
        End Function
    End Class

    ' Application.Restart, called after a successful fetch, closes every form and starts the test
    ' runner again with the same arguments (Mono's Restart re-runs the entry assembly), so the
    ' button is driven here only on its branches that do not restart.
    <Fact>
    Sub BotaoCatalogoDizQueEstaAtualizadoOuQueNaoConseguiu()
        Dim pasta = NovaPastaComum()
        CarregaCatalogoDoServidor()
        Dim proxy = WebRequest.DefaultWebProxy
        Using principal As New MainForm
            principal.Show()
            Esperar(Function() principal.CatalogoLabel.Text <> "")
            Using respostas As New Respostas(DialogResult.Yes)
                principal.CatalogoSimpleButton.PerformClick()
                Assert.Equal({"Deseja atualizar o catálogo de produtos VALVIVEX?", "O catálogo de produtos VALVIVEX já está atualizado!"}, respostas.Textos)
            End Using

            ' A newer catalogue is announced, but the server's file cannot be fetched.
            Catalogo.catalogoDataSet.Tables("InfosCatalogo").Rows(0)("Versao") = #2025-01-01#
            Try
                Dim semCatalogo As New SemCatalogoNoServidor
                WebRequest.DefaultWebProxy = semCatalogo
                Assert.ThrowsAny(Of WebException)(Function() New WebClient().DownloadData("https://atualizacoes.example/Instalador/catalogo.valvivex"))
                Using respostas As New Respostas(DialogResult.Yes)
                    principal.CatalogoSimpleButton.PerformClick()
                    Assert.Equal("Não foi possível atualizar o catálogo de produtos VALVIVEX.", respostas.Textos.Last())
                    Assert.Equal(2, respostas.Textos.Count)
                End Using
                ' Both the version and the catalogue are asked for over HTTPS.
                Assert.Equal({"https://atualizacoes.example/Instalador/catalogo.valvivex", "https://atualizacoes.example/Instalador/controle"}, semCatalogo.Pedidos.Select(Function(u) u.AbsoluteUri).Distinct().OrderBy(Function(u) u))
            Finally
                WebRequest.DefaultWebProxy = proxy
            End Try
            Assert.Equal(File.ReadAllBytes(Path.Combine(PastaServidor, "Instalador", "catalogo.valvivex")), File.ReadAllBytes(pasta & "catalogo.valvivex"))
        End Using
    End Sub

    ' The button's fetching branch, as it calls it.
    <Fact>
    Sub AtualizaCatalogoBuscaONovoEGuardaOAntigo()
        Dim pasta = NovaPastaComum()
        GravaCatalogo("2025-12-01T00:00:00")
        Catalogo.CarregaCatalogo()
        Dim antigo = File.ReadAllBytes(pasta & "catalogo.valvivex")
        Dim jaAtualizado = True
        Assert.True(Catalogo.AtualizaCatalogo(jaAtualizado, False))
        Assert.False(jaAtualizado)
        Assert.Equal(antigo, File.ReadAllBytes(pasta & "catalogo.valvivex.old"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(PastaServidor, "Instalador", "catalogo.valvivex")), File.ReadAllBytes(pasta & "catalogo.valvivex"))
        Assert.False(File.Exists(pasta & "catalogo.valvivex.new"))
    End Sub

    <Fact>
    Sub CarregaCatalogoLeOZipOuPerguntaSeFalta()
        NovaPastaComum()
        Using respostas As New Respostas(DialogResult.No)
            Catalogo.CarregaCatalogo()
            Assert.StartsWith("Não foi possível carregar o catálogo", respostas.Textos.Single())
        End Using
        CarregaCatalogoDoServidor()
        Dim tabelas = Catalogo.catalogoDataSet.Tables
        Assert.Equal(#2026-01-15 12:00:00#, tabelas("InfosCatalogo").Rows(0)("Versao"))
        Assert.Equal(5, tabelas("CatalogoProdutos").Rows.Count)
        Assert.Equal("4.0.131", tabelas("VersoesProdutos").Rows.Find({"{9F9ED023-EF94-460D-B684-1C6AECA3E448}", "{475FCA18-B0F4-461E-AC14-12C9F341799F}"})("Versao"))
        Assert.Equal(2, tabelas("CatalogoProdutos").Rows.Find("{9F9ED023-EF94-460D-B684-1C6AECA3E448}").GetChildRows("VersoesProdutos").Length)
        Assert.Equal("VALVIVEX Requisito Exemplo", tabelas("RequisitosProdutos").Rows(0).GetParentRow("Requisitos")("Nome"))
    End Sub

    ' PrecisaAtualizarCatalogo, through AtualizaCatalogo's JaAtualizado (older: the test above).
    <Fact>
    Sub AtualizaCatalogoSoBuscaQuandoOCarregadoEMaisAntigoOuNenhum()
        Dim pasta = NovaPastaComum()
        CarregaCatalogoDoServidor()
        Dim jaAtualizado As Boolean
        Assert.False(Catalogo.AtualizaCatalogo(jaAtualizado, False))
        Assert.True(jaAtualizado)
        Assert.False(File.Exists(pasta & "catalogo.valvivex.old"))

        Catalogo.catalogoDataSet.Clear()
        Assert.True(Catalogo.AtualizaCatalogo(jaAtualizado, False))
        Assert.False(jaAtualizado)
        Assert.True(File.Exists(pasta & "catalogo.valvivex.old"))
    End Sub

    <Fact>
    Sub VersaoInstalavelExigeVersaoArquivoEMD5()
        Dim linha = Catalogo.catalogoDataSet.Tables("VersoesProdutos").NewRow()
        linha("Versao") = "1.0.0" : linha("ArquivoInstalador") = "a.msi" : linha("MD5") = "C56F"
        Assert.True(Catalogo.versaoInstalavel(linha))
        For Each campo In {"Versao", "ArquivoInstalador", "MD5"}
            Dim valor = linha(campo)
            linha(campo) = "  "
            Assert.False(Catalogo.versaoInstalavel(linha), campo)
            linha(campo) = DBNull.Value
            Assert.False(Catalogo.versaoInstalavel(linha), campo)
            linha(campo) = valor
        Next
    End Sub
End Class
