Public Class AtualizarProdutoEncontrarInstaladorForm
    Private _produtoParaAtualizarDataRow As DataRow
    Private _produtoAtualizadoDataRow As DataRow
    Private ListaDiretorios As List(Of String) = RetornaListaDiretorios()
    Private lastUpdate As DateTime
    Private lastBytes As Long = 0
    Private Downloader As New FileDownloader.FileDownloader()

    Sub New(ByVal produtoParaAtualizarDataRow As DataRow, ByVal produtoAtualizadoDataRow As DataRow)

        ' Esta chamada é exigida pelo Windows Form Designer.
        InitializeComponent()

        ' Adicionar inicialização, se necessário.
        Me.Icon = My.Resources.valvivex
        _produtoParaAtualizarDataRow = produtoParaAtualizarDataRow
        _produtoAtualizadoDataRow = produtoAtualizadoDataRow
    End Sub

    Private Function RetornaListaDiretorios() As List(Of String)
        Return New List(Of String) From {
            pastaComum & "Instaladores\", 'Pasta dos instaladores
            "C:\", 'Disco C
            Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) 'Desktop
        }
    End Function

    'Ativa o botão continuar assim que uma opção de instalador é selecionada
    Private Sub InstaladorLocalRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles InstaladorLocalRadioButton.CheckedChanged
        If InstaladorLocalRadioButton.Checked Then
            NextSimpleButton.Enabled = True
        End If
    End Sub

    Private Sub FazerDownloadRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles FazerDownloadRadioButton.CheckedChanged
        If FazerDownloadRadioButton.Checked Then
            'Aparece o progressbar somente depois que clicar c/ download, para evitar o piscar
            If FazerDownloadRadioButton.Tag <> Nothing Then
                DownloadPanelControl.Show()
            End If

            'Controle para não iniciar outro download enquanto já está executando um
            If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then
                NextSimpleButton.Enabled = False
            Else
                NextSimpleButton.Enabled = True
            End If
        Else
            DownloadPanelControl.Hide()
        End If
    End Sub

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        'Instalador local ----------------------------------------------------------------------------------
        If InstaladorLocalRadioButton.Checked Then
            'Apenas para garantir que um download estará cancelado, se essa opção for selecionada
            If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then
                Downloader.CancelDownloadAsync()
            End If

            'Caso a verificação ainda não tenha sido feita
            Dim arquivoLocal As String = InstaladorLocalRadioButton.Tag.ToString
            If IO.File.Exists(arquivoLocal) Then
                'Realiza o teste de integridade
                If Geral.retornaMD5Arquivo(arquivoLocal) = _produtoAtualizadoDataRow.Item("MD5") Then
                    'Abre AtualizarProdutoVerificacaoForm e fecha o form Atual
                    MainForm.AtualizarProdutos_VerificarForm = New AtualizarProdutoVerificacaoForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow, arquivoLocal) With {.Location = Me.Location}
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If
            End If

            'Download -------------------------------------------------------------------------------------
        ElseIf FazerDownloadRadioButton.Checked Then
            'Caso já esteja realizando o download
            If FazerDownloadRadioButton.Tag <> "DOWNLOADING" Then
                'Verifica se já existe um arquivo fazendo download antes
                If IO.File.Exists(pastaComum & "Downloads\" & _produtoAtualizadoDataRow("ArquivoInstalador")) Then
                    'Realiza o teste de integridade
                    If Geral.retornaMD5Arquivo(pastaComum & "Downloads\" & _produtoAtualizadoDataRow("ArquivoInstalador")) = _produtoAtualizadoDataRow.Item("MD5") Then
                        FazerDownloadRadioButton.Tag = pastaComum & "Downloads\" & _produtoAtualizadoDataRow("ArquivoInstalador")
                        'Caso isso aconteça depois que o download começou correnamente, então o botão é utilizado de outra forma
                        If DownloadPanelControl.Visible Then
                            Dim arquivoBaixado As String = FazerDownloadRadioButton.Tag.ToString
                            MainForm.AtualizarProdutos_VerificarForm = New AtualizarProdutoVerificacaoForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow, arquivoBaixado) With {.Location = Me.Location}
                            Me.DialogResult = DialogResult.OK
                            Me.Close()
                        Else
                            'Informar que o arquivo já foi baixado anteriormente e concluir a tela
                            LabelControl1.Text = "O download foi concluído! Clique novamente em Continuar."
                            DownloadProgressBarControl.EditValue = 100
                            DadosDownloadLabelControl.Text = ""

                            DownloadPanelControl.Show()
                        End If
                        Exit Sub
                    Else
                        MsgBox("Foi encontrado um arquivo na pasta de download do VALVIVEX Instalador, mas o teste de integridade falhou." & Environment.NewLine & "O arquivo será baixado novamente.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                    End If
                End If

                'Link FTP
                Dim LinkFTP As String = ""
                'Primeiro verifica se existe a coluna LinkFTP. Se o valor não for nulo ou em branco, pega o valor. Caso contrário, usa o link padrão da VALVIVEX
                If valorNulo(_produtoAtualizadoDataRow("LinkFTP"), "").ToString.Trim.Length > 0 Then
                    LinkFTP = _produtoAtualizadoDataRow("LinkFTP")
                Else
                    Dim nomeProdutoFormatado As String = _produtoParaAtualizarDataRow.Item("Nome").ToString.Replace("é", "e").Replace("á", "a")
                    LinkFTP = "http://instalador.example/Instaladores/" & nomeProdutoFormatado & "/" & _produtoAtualizadoDataRow("Versao") & "/" & _produtoAtualizadoDataRow("ArquivoInstalador")
                End If

                LabelControl1.Text = "O pacote instalador está sendo baixado..."
                DownloadProgressBarControl.EditValue = 0
                DadosDownloadLabelControl.Text = ""
                DownloadPanelControl.Show()

                ' A retry would otherwise add the handlers a second time.
                RemoveHandler Downloader.DownloadProgressChanged, AddressOf ProgressoDownload
                RemoveHandler Downloader.DownloadFileCompleted, AddressOf ConcluidoDownload
                AddHandler Downloader.DownloadProgressChanged, AddressOf ProgressoDownload
                AddHandler Downloader.DownloadFileCompleted, AddressOf ConcluidoDownload

                FazerDownloadRadioButton.Tag = "DOWNLOADING"

                'Evita iniciar outro download assim que a seleção do radioButton for alterada
                NextSimpleButton.Enabled = False

                Downloader.DownloadFileAsync(New Uri(LinkFTP), pastaComum & "Downloads\" & _produtoAtualizadoDataRow("ArquivoInstalador"))
            End If
        End If
    End Sub

    Private Sub ConcluidoDownload(ByVal sender As Object, ByVal e As FileDownloader.DownloadFileCompletedArgs)
        Try
            'Callback pra UI, já que essa função é chamada na thread Downloader
            If Me.InvokeRequired Then
                Dim d As New ConcluidoDownloadDelegate(AddressOf ConcluidoDownload)
                Me.Invoke(d, New Object() {sender, e})
            Else
                Select Case e.State
                    Case FileDownloader.CompletedState.Succeeded
                        LabelControl1.Text = "O download foi concluído! Clique novamente em Continuar."
                        'HACK: FazerDownloadRadioButton.Tag armazena o caminho do arquivo baixado para reaproveitá-lo, caso o download já tenha ocorrido corretamente, ou passa a função do botão para retentar o download, caso tenha ocorrido algum contratempo.
                        FazerDownloadRadioButton.Tag = e.FileName
                    Case FileDownloader.CompletedState.Canceled
                        LabelControl1.Text = "O download foi cancelado! Para tentar novamente, clique em Continuar."
                        'HACK: FazerDownloadRadioButton.Tag armazena o caminho do arquivo baixado para reaproveitá-lo, caso o download já tenha ocorrido corretamente, ou passa a função do botão para retentar o download, caso tenha ocorrido algum contratempo.
                        FazerDownloadRadioButton.Tag = "CANCELED"
                    Case FileDownloader.CompletedState.Failed
                        LabelControl1.Text = "O download falhou! Para tentar novamente, clique em Continuar."
                        'HACK: FazerDownloadRadioButton.Tag armazena o caminho do arquivo baixado para reaproveitá-lo, caso o download já tenha ocorrido corretamente, ou passa a função do botão para retentar o download, caso tenha ocorrido algum contratempo.
                        FazerDownloadRadioButton.Tag = "FAILED"
                End Select
                DLSpeedLabelControl.Text = ""
                lastBytes = 0
                NextSimpleButton.Enabled = True
            End If
            'Isso pode acontecer caso o usuário feche o app durante o download
        Catch ex As System.ObjectDisposedException

        Catch
            'Quando o arquivo não pode ser acessado
            Throw
        End Try
    End Sub

    Private Sub ProgressoDownload(ByVal sender As Object, ByVal e As FileDownloader.DownloadFileProgressChangedArgs)
        Try
            DadosDownloadLabelControl.Text = PegaBytesLegivel(e.BytesReceived) & " de " & PegaBytesLegivel(e.TotalBytesToReceive) & " recebido(s)."
            DownloadProgressBarControl.EditValue = e.ProgressPercentage

            'Stackoverflow: http://stackoverflow.com/questions/12487996/how-to-add-counter-for-download-of-contents-download-rate-speed-and-size

            If lastBytes = 0 Then
                lastUpdate = Now
                lastBytes = e.BytesReceived
            Else
                Dim agora As DateTime = Now
                Dim span As TimeSpan = agora - lastUpdate
                If span.TotalSeconds >= 1 Then
                    Dim bytesChange = e.BytesReceived - lastBytes
                    Dim cSpeed As Double = bytesChange / span.TotalSeconds
                    lastBytes = e.BytesReceived()
                    lastUpdate = agora
                    DLSpeedLabelControl.Text = PegaBytesLegivel(CType(cSpeed, Long)) & "/s"
                End If
            End If
            'Isso pode acontecer caso o usuário feche o app durante o download
        Catch ex As System.ObjectDisposedException

        Catch
            'Quando o arquivo não pode ser acessado
            Throw
        End Try
    End Sub

    Private Sub AtualizarProdutoEncontrarInstaladorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nome As String = _produtoParaAtualizarDataRow("Nome")

        If nome.EndsWith(" 4.0") Then
            'HACK: Isso foi feito para o produto ficar de acordo com o padrão dos outros produtos. Correção de nomes deve ser feita no banco.
            nome = nome.Substring(0, nome.Length - 4)
        End If

        Me.Text = "VALVIVEX Instalador - Atualização do " & nome & " (" & _produtoParaAtualizarDataRow("Versao") & " -> " & _produtoAtualizadoDataRow("Versao") & ")"

        EncontrarInstaladorLocalBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub AtualizarProdutoEncontrarInstaladorForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'Cancela o download no modo assíncrono
        If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then
            Downloader.CancelDownloadAsync()
        End If
    End Sub

    Private Sub ComecaProcurarInstalacao()
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf ComecaProcurarInstalacao)
            Me.Invoke(d)
        Else
            InstaladorLocalRadioButton.Enabled = False
            InstaladorLocalRadioButton.Tag = Nothing
            InstaladorLocalRadioButton.Text = "Procurando o instalador nesse PC..."
        End If
    End Sub

    Public Sub MsgBoxUIThread(ByVal Mensagem As Object, Optional ByVal Botoes As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Titulo As Object = Nothing)
        If Me.InvokeRequired Then
            Dim d As New MsgBoxDelegate(AddressOf MsgBoxUIThread)
            Me.Invoke(d, New Object() {Mensagem, Botoes, Titulo})
        Else
            MsgBox(Mensagem, Botoes, Titulo)
        End If
    End Sub

    Private Sub InstaladorEncontrado(ByVal Arquivo As String)
        If Me.InvokeRequired Then
            Dim d As New Update2Delegate(AddressOf InstaladorEncontrado)
            Me.Invoke(d, New Object() {Arquivo})
        Else
            InstaladorLocalRadioButton.Tag = Arquivo
            InstaladorLocalRadioButton.Text = "Usar o instalador encontrado nesse computador"
            InstaladorLocalRadioButton.Enabled = True
            InstaladorLocalRadioButton.Checked = True
            EncontrarInstaladorSimpleButton.Hide()
        End If
    End Sub

    Private Sub InstaladorNaoEncontrado()
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf InstaladorNaoEncontrado)
            Me.Invoke(d)
        Else
            InstaladorLocalRadioButton.Checked = False
            InstaladorLocalRadioButton.Enabled = False
            InstaladorLocalRadioButton.Text = "Não foi possível encontrar o instalador nesse computador"
            EncontrarInstaladorSimpleButton.Location = New Point(InstaladorLocalRadioButton.Location.X + InstaladorLocalRadioButton.Width + 10, EncontrarInstaladorSimpleButton.Location.Y)
            EncontrarInstaladorSimpleButton.Show()
        End If
    End Sub

    Private Sub EncontrarInstaladorLocalBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles EncontrarInstaladorLocalBackgroundWorker.DoWork
        Try
            'Altera o texto do botão antes de iniciar o processamento (aviso da primeira ação da thread). Evita falhas no Callback
            ComecaProcurarInstalacao()

            For Each PastaProcurada As String In Me.ListaDiretorios
                If IO.Directory.Exists(PastaProcurada) Then
                    Dim Instaladores() As String = IO.Directory.GetFiles(PastaProcurada, _produtoAtualizadoDataRow.Item("ArquivoInstalador"), IO.SearchOption.TopDirectoryOnly)
                    If Instaladores.Count > 0 AndAlso Geral.retornaMD5Arquivo(Instaladores(0)) = _produtoAtualizadoDataRow.Item("MD5") Then
                        InstaladorEncontrado(Instaladores(0))

                        Exit Sub
                    End If
                End If
            Next

            'Não encontrando em nenhum diretório, avisa para o usuário
            InstaladorNaoEncontrado()
        Catch ex As ObjectDisposedException
            'Isso pode acontecer caso o usuário feche o app durante o processamento
        Catch ex As Exception
            MsgBox("Ocorreu um erro inesperado ao tentar encontrar o instalador local." & Environment.NewLine &
                   Environment.NewLine &
                   "Mensagem de erro:" & Environment.NewLine &
                   ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
        End Try
    End Sub

    Public Sub BotaoVerificandoMD5Instalador()
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf BotaoVerificandoMD5Instalador)
            Me.Invoke(d)
        Else
            EncontrarInstaladorSimpleButton.Text = "Verificando..."
        End If
    End Sub

    Public Sub ResetaBotaoEncontrarInstalador()
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf ResetaBotaoEncontrarInstalador)
            Me.Invoke(d)
        Else
            EncontrarInstaladorSimpleButton.Text = "Encontrar manualmente"
            EncontrarInstaladorSimpleButton.Enabled = True
        End If
    End Sub

    Private Sub EncontrarInstaladorSimpleButton_Click(sender As Object, e As EventArgs) Handles EncontrarInstaladorSimpleButton.Click
        EncontrarInstaladorSimpleButton.Enabled = False
        Using ofd As New OpenFileDialog With {.Filter = "Arquivos de instalação|*.exe;*.msi"}
            If ofd.ShowDialog = DialogResult.OK Then
                'Calculando o MD5 de um arquivo de tamanho muito grande pode travar o form. Então, é rodado em uma thread separada.
                Dim verificaMD5Thread As New Threading.Thread(Sub()
                                                                              Try
                                                                                  BotaoVerificandoMD5Instalador()
                                                                                  If Geral.retornaMD5Arquivo(ofd.FileName) = _produtoAtualizadoDataRow.Item("MD5") Then
                                                                                      InstaladorEncontrado(ofd.FileName)
                                                                                  Else
                                                                                      MsgBoxUIThread("O instalador selecionado não é do produto " & _produtoParaAtualizarDataRow("Nome") & " " & _produtoAtualizadoDataRow("Versao") & ".", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                                                                                  End If
                                                                              Catch ex As Exception
                                                                                  MsgBoxUIThread("Não foi possível verificar o instalador selecionado." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                                                                              Finally
                                                                                  ResetaBotaoEncontrarInstalador()
                                                                              End Try
                                                                          End Sub) With {.IsBackground = True}
                verificaMD5Thread.Start()
            Else
                EncontrarInstaladorSimpleButton.Enabled = True
            End If
        End Using
    End Sub

    Private Delegate Sub MsgBoxDelegate(ByVal Mensagem As Object, ByVal Botoes As MsgBoxStyle, ByVal Titulo As Object)
    Private Delegate Sub UpdateDelegate()
    Private Delegate Sub Update2Delegate(ByVal Arquivo As String)
    Private Delegate Sub ConcluidoDownloadDelegate(ByVal sender As Object, ByVal e As FileDownloader.DownloadFileCompletedArgs)

End Class
