' Job 2, the self-update: AutoAtualizacao.AtualizaVelriVan with BaixandoAutoAtualizacao, and the
' version label of MainForm that retries it.
Public Class AutoAtualizacaoTestes
    Inherits TesteQueLimpa

    Private Shared ReadOnly Instalador As String = Path.Combine(PastaServidor, "Instalador", "VALVIVEXInstalador.exe")

    ''' <summary>The server's versaoInstalador with the lines given.</summary>
    Private Shared Function Versao(ParamArray linhas As String()) As ArquivoDoServidor
        Return New ArquivoDoServidor(Path.Combine("Instalador", "versaoInstalador"), String.Join(vbLf, linhas))
    End Function

    ''' <summary>Runs the action with every web request failing to connect (nothing listens on port 9).</summary>
    Private Shared Sub SemConexao(acao As Action)
        Dim proxy = Net.WebRequest.DefaultWebProxy
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
        Try
            acao()
        Finally
            Net.WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

    ''' <summary>
    ''' The server stand-in serves other text in one of its files (the folder is shared) until the
    ''' program opens its next window, that is right after its request; then, or on Dispose at the
    ''' latest, the original is put back. Both swaps are renames, so a reader never sees half a file.
    ''' </summary>
    Private Class ArquivoDoServidor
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

    <Fact>
    Sub OutraVersaoNoServidorPerguntaBaixaConfereAbreEPedeSaida()
        Dim pasta = NovaPastaComum()
        ' Mono's shell cannot hand a file to xdg-open here (it fails with "Access denied"), so the
        ' file is made executable ahead: the download keeps the mode and the shell runs it.
        Dim baixado = Script(Path.Combine(pasta, "VALVIVEXInstalador.exe"), "")
        Dim md5 = retornaMD5Arquivo(Instalador)
        Dim info As String = Nothing
        Dim falha, jaAtualizado, pediuSaida, observado As Boolean
        ' Reads the download window's text as it closes (its progress bar is not read: the last
        ' progress report may come after the download's end).
        Using janela As New Form, respostas As New Respostas(DialogResult.Yes), observador As New Condutor(
            Sub(f)
                Dim baixando = TryCast(f, BaixandoAutoAtualizacao)
                If baixando Is Nothing OrElse observado Then Return
                observado = True
                AddHandler baixando.FormClosed, Sub() info = baixando.InfoLabelControl.Text
            End Sub, 20)
            janela.Show()
            Using Versao("VALVIVEXInstalador.exe", "9.9.9.9", md5)
                Try
                    pediuSaida = AutoAtualizacao.AtualizaVelriVan(falha, jaAtualizado, True)
                Finally
                    ' Application.Exit left a quit message that would end the next modal window (a
                    ' later test's message box) at once: it is taken up here.
                    Application.DoEvents()
                End Try
            End Using
            Assert.True(pediuSaida)
            Assert.False(jaAtualizado)
            Assert.StartsWith("Uma nova versão do VALVIVEX Instalador foi encontrada!", respostas.Textos.Single())
            Assert.Equal("Abrindo o instalador...", info)
            Assert.Equal(md5, retornaMD5Arquivo(baixado))
            ' Application.Exit closed the windows that were open.
            Assert.True(janela.IsDisposed)
        End Using
    End Sub

    <Fact>
    Sub RecusaNomeComCaminhoEArquivoQueNaoConfere()
        NovaPastaComum()
        Dim falha, jaAtualizado As Boolean
        Using respostas As New Respostas(DialogResult.Yes)
            Using Versao("../VALVIVEXInstalador.exe", "9.9.9.9", retornaMD5Arquivo(Instalador))
                Assert.False(AutoAtualizacao.AtualizaVelriVan(falha, jaAtualizado, True))
            End Using
            Assert.Equal(2, respostas.Textos.Count)
            Assert.Equal("A atualização não foi efetuada!", respostas.Textos(1))
        End Using
        ' A file that does not match its MD5 is offered again, then given up.
        Using respostas As New Respostas(DialogResult.Yes, DialogResult.Yes, DialogResult.No)
            Using Versao("VALVIVEXInstalador.exe", "9.9.9.9", "00000000000000000000000000000000")
                Assert.False(AutoAtualizacao.AtualizaVelriVan(falha, jaAtualizado, True))
            End Using
            Assert.Equal(4, respostas.Textos.Count)
            Assert.All(respostas.Textos.Skip(1).Take(2), Sub(t) Assert.StartsWith("A validação de integridade da atualização falhou.", t))
            Assert.Equal("A atualização não foi efetuada!", respostas.Textos(3))
        End Using
    End Sub

    <Fact>
    Sub RotuloDaVersaoTentaDeNovoSoAposFalhaDeConexao()
        NovaPastaComum()
        CarregaCatalogoDoServidor()
        Using principal As New MainForm, respostas As New Respostas
            Dim rotulo = principal.VersaoSoftwareLabelControl
            SemConexao(AddressOf principal.Show)
            Assert.True(rotulo.Appearance.Options.UseImage)
            Assert.Empty(respostas.Textos)
            ' The retry reaches the server, whose version is the program's own.
            Clica(rotulo)
            Assert.False(rotulo.Appearance.Options.UseImage)
            Assert.Equal(Cursors.Default, rotulo.Cursor)
            ' Up to date, the label no longer checks: no failure is reported.
            Dim mensagens = respostas.Textos.Count
            SemConexao(Sub() Clica(rotulo))
            Assert.Equal(mensagens, respostas.Textos.Count)
        End Using
    End Sub
End Class
