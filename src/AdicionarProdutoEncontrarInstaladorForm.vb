Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports FileDownloader

Public Class AdicionarProdutoEncontrarInstaladorForm

    ''' <summary>
    ''' Row of the chosen product; its "Nome" column names the folder in the generated download link
    ''' and appears in the window title and the mismatch message.
    ''' </summary>
    Private produtoSelecionadoDataRow As DataRow
    ''' <summary>
    ''' Row of the chosen version; its "ArquivoInstalador", "MD5", "Versao" and "LinkFTP" columns
    ''' drive the search, the integrity checks and the download.
    ''' </summary>
    Private versaoSelecionadaDataRow As DataRow
    ''' <summary>
    ''' Built during field initialization, before the constructor body runs, so the search order is
    ''' fixed: the common folder's Instaladores subfolder, then the C:\ root, then the current
    ''' user's desktop.
    ''' </summary>
    Private ListaDiretorios As List(Of String) = RetornaListaDiretorios()

    ''' <summary>
    ''' These delegates let worker-thread code re-enter a UI method through Me.Invoke with matching
    ''' arguments.
    ''' </summary>
    Private Delegate Sub UpdateDelegate()
    Private Delegate Sub Update2Delegate(ByVal Arquivo As String)
    Private Delegate Sub MsgBoxDelegate(ByVal Mensagem As Object, ByVal Botoes As MsgBoxStyle, ByVal Titulo As Object)
    Private Delegate Sub ConcluidoDownloadDelegate(ByVal sender As Object, ByVal e As DownloadFileCompletedArgs)

    ''' <summary>
    ''' Baseline time and byte count for the speed estimate; lastBytes = 0 means no baseline has
    ''' been taken yet.
    ''' </summary>
    Dim lastUpdate As DateTime
    Dim lastBytes As Long = 0

    ''' <summary>
    ''' One downloader instance serves every attempt made from this form, which is why handlers are
    ''' detached and re-attached before each download.
    ''' </summary>
    Private Downloader As New FileDownloader.FileDownloader() With {
        .MaxAttempts = 5
    }
    Public Sub New(produtoSelecionado As DataRow, versaoSelecionada As DataRow)

        ' This call is required by the designer.
        InitializeComponent()

        Icon = My.Resources.valvivex

        ' Add any initialization after the InitializeComponent() call.

        produtoSelecionadoDataRow = produtoSelecionado
        versaoSelecionadaDataRow = versaoSelecionada

    End Sub

    Private Function RetornaListaDiretorios() As List(Of String)

        Return New List(Of String) From {
            Geral.pastaComum & "Instaladores\",
            "C:\",
            Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        }

    End Function

    Private Sub InstaladorLocalRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles InstaladorLocalRadioButton.CheckedChanged
        ' Only enables Continue; disabling is left to the download radio button's handler and to
        ' the download flow.
        If InstaladorLocalRadioButton.Checked Then NextSimpleButton.Enabled = True
    End Sub

    Private Sub FazerDownloadRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles FazerDownloadRadioButton.CheckedChanged
        ' FazerDownloadRadioButton.Tag holds the download state: Nothing before any attempt,
        ' "DOWNLOADING" while running, the saved file path after success, or "CANCELED" or
        ' "FAILED".
        If FazerDownloadRadioButton.Checked Then
            ' Está sendo baixado?
            If FazerDownloadRadioButton.Tag <> Nothing Then
                ' Once any attempt has been made, the progress panel is shown again when the user
                ' switches back to this option.
                DownloadPanelControl.Show()
            End If
            ' Continue stays disabled only while a download is running, so a second download
            ' cannot start over the first.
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

        ' Local branch: the path comes from the Tag set by InstaladorEncontrado, and the MD5 is
        ' recomputed at click time, so a file changed after the scan is rejected.
        If InstaladorLocalRadioButton.Checked Then

            ' Cancelando o download
            If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then Downloader.CancelDownloadAsync()

            ' A download left running is cancelled before this, since the local file will be used
            ' instead.
            Dim ArquivoInstalador As String = InstaladorLocalRadioButton.Tag

            If File.Exists(ArquivoInstalador) AndAlso retornaMD5Arquivo(ArquivoInstalador) = versaoSelecionadaDataRow("MD5") Then

                ' The next step is handed to MainForm at this form's position; closing with OK
                ' lets the caller move on.
                MainForm.AdicionarProdutos_VerificarForm = New AdicionarProdutoVerificacaoForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow, ArquivoInstalador) With {
                    .Location = Location
                }

                Me.DialogResult = DialogResult.OK
                Me.Close()
                Exit Sub

            End If

        Else

            If FazerDownloadRadioButton.Checked Then
                ' A click while a download is running does nothing, although Continue is normally
                ' disabled then.
                If FazerDownloadRadioButton.Tag <> "DOWNLOADING" Then
                    ' Já baixou?
                    If File.Exists((pastaComum & "Downloads\") & versaoSelecionadaDataRow("ArquivoInstalador")) Then

                        ' A file of the expected name already in the Downloads folder is reused
                        ' only if its MD5 matches the version row; otherwise a warning is shown
                        ' and control falls through to a fresh download.
                        If retornaMD5Arquivo((pastaComum & "Downloads\") & versaoSelecionadaDataRow("ArquivoInstalador")) = versaoSelecionadaDataRow("MD5") Then

                            FazerDownloadRadioButton.Tag = (pastaComum & "Downloads\") & versaoSelecionadaDataRow("ArquivoInstalador")

                            ' A visible panel means the file came from a download in this session,
                            ' so the user has already seen the completion message and the form can
                            ' proceed. Otherwise the file was found on this first click, and a
                            ' second click is required. Example: click 1 sets Tag to
                            ' "DOWNLOADING", success sets the path, click 2 passes the MD5 check
                            ' here and opens the verification form.
                            If DownloadPanelControl.Visible Then

                                Dim ArquivoInstalador As String = FazerDownloadRadioButton.Tag

                                MainForm.AdicionarProdutos_VerificarForm = New AdicionarProdutoVerificacaoForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow, ArquivoInstalador) With {
                                    .Location = Location
                                }

                                Me.DialogResult = DialogResult.OK
                                Me.Close()
                                Exit Sub

                            Else

                                ' Exibindo mensagem de conclusão

                                LabelControl1.Text = "O download foi concluído! Clique novamente em Continuar."
                                DownloadProgressBarControl.EditValue = 100
                                DadosDownloadLabelControl.Text = ""

                                ' Exibindo painel
                                DownloadPanelControl.Show()
                                Exit Sub

                            End If

                        Else

                            MsgBox("Foi encontrado um arquivo na pasta de download do VALVIVEX Instalador, mas o teste de integridade falhou." & Environment.NewLine &
                                   "O arquivo será baixado novamente.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")

                        End If

                    End If

                    Dim Link As String = ""

                    ' A non-blank LinkFTP overrides the generated link.
                    If valorNulo(versaoSelecionadaDataRow("LinkFTP"), "").ToString.Trim.Length > 0 Then
                        ' Link manual
                        Link = versaoSelecionadaDataRow("LinkFTP")
                    Else
                        ' Link gerado
                        Dim produto = produtoSelecionadoDataRow("Nome").ToString.Replace("é", "e").Replace("á", "a")
                        ' The generated link is made from the product name, version and installer
                        ' file name. Only lowercase é and á are replaced, so a name like "Análise"
                        ' becomes "Analise" while uppercase accents stay as they are.
                        Link = "http://downloads.example/Instalador/Instaladores/" & produto & "/" & versaoSelecionadaDataRow("Versao") & "/" & versaoSelecionadaDataRow("ArquivoInstalador")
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

                    ' Set before the download starts so that FormClosing, the radio button handler
                    ' and later clicks all see a download in progress.
                    FazerDownloadRadioButton.Tag = "DOWNLOADING"

                    NextSimpleButton.Enabled = False

                    ' The target is the same Downloads path checked above, so the click after
                    ' completion finds the file and verifies its MD5.
                    Downloader.DownloadFileAsync(New Uri(Link), (pastaComum & "Downloads\") & versaoSelecionadaDataRow("ArquivoInstalador"))
                    Exit Sub

                End If
            End If

        End If

    End Sub


    Private Sub ConcluidoDownload(sender As Object, e As DownloadFileCompletedArgs)

        Try

            ' Completion can arrive off the UI thread. The call re-enters itself through Invoke
            ' and then runs the state update on the UI thread.
            If Me.InvokeRequired Then
                Dim x As New ConcluidoDownloadDelegate(AddressOf ConcluidoDownload)
                Me.Invoke(x, New Object() {sender, e})
            Else

                ' Tag records the outcome. On success it becomes the saved file name, and in every
                ' outcome Continue is re-enabled so the next click either proceeds or retries.
                Select Case e.State
                    Case CompletedState.Succeeded
                        LabelControl1.Text = "O download foi concluído! Clique novamente em Continuar."
                        FazerDownloadRadioButton.Tag = e.FileName
                    Case CompletedState.Canceled
                        LabelControl1.Text = "O download foi cancelado! Para tentar novamente, clique em Continuar."
                        FazerDownloadRadioButton.Tag = "CANCELED"
                    Case CompletedState.Failed
                        LabelControl1.Text = "O download falhou! Para tentar novamente, clique em Continuar."
                        FazerDownloadRadioButton.Tag = "FAILED"
                End Select

                DLSpeedLabelControl.Text = ""
                ' Clearing the baseline makes the next download measure its speed from scratch.
                lastBytes = 0
                NextSimpleButton.Enabled = True

            End If
        Catch ex As ObjectDisposedException

        Catch

            Throw

        End Try

    End Sub

    Private Sub ProgressoDownload(sender As Object, e As DownloadFileProgressChangedArgs)


        Try

            ' Updates the labels directly, without the Invoke pattern the completion handler uses.
            Me.DadosDownloadLabelControl.Text = PegaBytesLegivel(e.BytesReceived) & " de " &
                PegaBytesLegivel(e.TotalBytesToReceive) & " recebido(s)."

            DownloadProgressBarControl.EditValue = e.ProgressPercentage

            ' The first event only records a baseline. If that event reports 0 bytes, lastBytes
            ' stays 0 and the next event takes the baseline again.
            If lastBytes = 0 Then
                lastUpdate = Now
                lastBytes = e.BytesReceived
            Else
                Dim tick = Now
                Dim timeElapsed As TimeSpan = tick - lastUpdate
                ' The speed is recomputed at most about once per second. Example: a baseline of
                ' 1,000,000 bytes and then 3,000,000 bytes two seconds later gives (3,000,000 −
                ' 1,000,000) / 2 = 1,000,000 bytes per second.
                If timeElapsed.TotalSeconds >= 1 Then
                    Dim speed = (e.BytesReceived - lastBytes) / timeElapsed.TotalSeconds
                    lastBytes = e.BytesReceived
                    lastUpdate = tick
                    DLSpeedLabelControl.Text = PegaBytesLegivel(speed) & "/s"
                End If
            End If

        Catch ex As ObjectDisposedException

        Catch

            Throw

        End Try

    End Sub

    Private Sub AdicionarProdutoEncontrarInstaladorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nome = CStr(produtoSelecionadoDataRow("Nome"))
        ' Drops a trailing " 4.0" (four characters) from the title, so "Produto 4.0" becomes
        ' "Produto".
        If nome.EndsWith(" 4.0") Then nome = nome.Substring(0, nome.Length - 4)
        Text = "VALVIVEX Instalador - Instalação do " & nome & " " & versaoSelecionadaDataRow("Versao")

        ' The local search starts as soon as the form loads, off the UI thread.
        EncontrarInstaladorLocalBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub AdicionarProdutoEncontrarInstaladorForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then
            ' Only requests cancellation; the completion handler may still run afterwards.
            Downloader.CancelDownloadAsync()
        End If
    End Sub

    Private Sub ComecaProcurarInstalacao()

        ' Invoke is synchronous, so the worker waits until the radio button is disabled and its
        ' Tag is cleared before it starts searching.
        If Me.InvokeRequired Then
            Dim x As New UpdateDelegate(AddressOf ComecaProcurarInstalacao)
            Me.Invoke(x)
        Else

            InstaladorLocalRadioButton.Enabled = False
            InstaladorLocalRadioButton.Tag = Nothing
            InstaladorLocalRadioButton.Text = "Procurando o instalador nesse PC..."

        End If

    End Sub

    Public Sub BotaoVerificandoMD5Instalador()

        If Me.InvokeRequired Then
            Dim x As New UpdateDelegate(AddressOf BotaoVerificandoMD5Instalador)
            Me.Invoke(x)
        Else

            EncontrarInstaladorSimpleButton.Text = "Verificando..."

        End If

    End Sub

    Public Sub ResetaBotaoEncontrarInstalador()

        If Me.InvokeRequired Then
            Dim x As New UpdateDelegate(AddressOf ResetaBotaoEncontrarInstalador)
            Me.Invoke(x)
        Else

            EncontrarInstaladorSimpleButton.Text = "Encontrar manualmente"
            EncontrarInstaladorSimpleButton.Enabled = True

        End If

    End Sub

    Public Sub MsgBoxUIThread(ByVal Mensagem As Object, Optional Botoes As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional Titulo As Object = Nothing)

        If Me.InvokeRequired Then
            Dim x As New MsgBoxDelegate(AddressOf MsgBoxUIThread)
            Me.Invoke(x, New Object() {Mensagem, Botoes, Titulo})
        Else
            MsgBox(Mensagem, Botoes, Titulo)
        End If

    End Sub

    Private Sub InstaladorEncontrado(ByVal Arquivo As String)

        If Me.InvokeRequired Then
            Dim x As New Update2Delegate(AddressOf InstaladorEncontrado)
            Me.Invoke(x, New Object() {Arquivo})
        Else

            ' Tag carries the verified path that NextSimpleButton_Click reads. Setting Checked
            ' fires CheckedChanged, which enables Continue.
            InstaladorLocalRadioButton.Tag = Arquivo
            InstaladorLocalRadioButton.Text = "Usar o instalador encontrado nesse computador"
            InstaladorLocalRadioButton.Enabled = True
            InstaladorLocalRadioButton.Checked = True

            EncontrarInstaladorSimpleButton.Hide()

        End If

    End Sub

    Private Sub InstaladorNaoEncontrado()

        If Me.InvokeRequired Then
            Dim x As New UpdateDelegate(AddressOf InstaladorNaoEncontrado)
            Me.Invoke(x)
        Else

            InstaladorLocalRadioButton.Checked = False
            InstaladorLocalRadioButton.Enabled = False
            InstaladorLocalRadioButton.Text = "Não foi possível encontrar o instalador nesse computador"

            ' Places the manual-search button 10 pixels to the right of the radio button's current
            ' width, so it follows the longer "not found" text.
            EncontrarInstaladorSimpleButton.Location = New System.Drawing.Point(InstaladorLocalRadioButton.Location.X + InstaladorLocalRadioButton.Width + 10, EncontrarInstaladorSimpleButton.Location.Y)
            EncontrarInstaladorSimpleButton.Show()

        End If

    End Sub

    Private Sub EncontrarInstaladorLocalBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles EncontrarInstaladorLocalBackgroundWorker.DoWork

        Try

            ComecaProcurarInstalacao()

            For Each Caminho In ListaDiretorios

                If System.IO.Directory.Exists(Caminho) Then

                    ' The installer file name is used as the search pattern in each folder's top
                    ' level only. Only the first match is hashed, and a mismatch moves the search
                    ' on to the next folder.
                    Dim arrayArquivos = IO.Directory.GetFiles(Caminho, versaoSelecionadaDataRow("ArquivoInstalador"), SearchOption.TopDirectoryOnly)

                    If arrayArquivos.Count > 0 Then
                        If retornaMD5Arquivo(arrayArquivos(0)) = versaoSelecionadaDataRow("MD5") Then
                            InstaladorEncontrado(arrayArquivos(0))
                            ' The first folder whose file matches the MD5 wins; later folders are
                            ' not searched.
                            Exit Sub
                        End If
                    End If

                End If

            Next

            ' Reached only when no folder yielded a matching file.
            InstaladorNaoEncontrado()


        Catch ex As ObjectDisposedException

        Catch ex As Exception

            MsgBox("Ocorreu um erro inesperado ao tentar encontrar o instalador local." & Environment.NewLine & Environment.NewLine &
                       "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
        End Try

    End Sub

    Private Sub EncontrarInstaladorSimpleButton_Click(sender As Object, e As EventArgs) Handles EncontrarInstaladorSimpleButton.Click

        ' Disabled for the whole check so overlapping verifications cannot start. The Finally
        ' block below re-enables it.
        EncontrarInstaladorSimpleButton.Enabled = False

        Using abrirArquivoInstaladorOpenFileDialog As New OpenFileDialog With {
            .Filter = "Arquivos de instalação|*.exe;*.msi"
        }

            If abrirArquivoInstaladorOpenFileDialog.ShowDialog = DialogResult.OK Then

                ' Hashing runs on its own background thread to keep the dialog responsive. Every
                ' UI change goes through the Invoke-based helpers, and as a background thread it
                ' does not keep the process alive.
                Dim th As New Thread(
                    Sub()

                        Try

                            Dim ArquivoInstalador As String = abrirArquivoInstaladorOpenFileDialog.FileName

                            BotaoVerificandoMD5Instalador()

                            If retornaMD5Arquivo(ArquivoInstalador) = versaoSelecionadaDataRow("MD5") Then

                                InstaladorEncontrado(ArquivoInstalador)

                            Else

                                MsgBoxUIThread("O instalador selecionado não é do produto " & produtoSelecionadoDataRow("Nome") & " " & versaoSelecionadaDataRow("Versao") & ".", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")

                            End If

                        Catch ex As Exception

                            MsgBoxUIThread("Não foi possível verificar o instalador selecionado." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Exclamation, "VALVIVEX Instalador")

                        Finally

                            ' Runs on every path, restoring the button's text and enabled state
                            ' even when InstaladorEncontrado has just hidden it.
                            ResetaBotaoEncontrarInstalador()

                        End Try

                    End Sub)

                th.IsBackground = True
                th.Start()

            Else

                ' A cancelled dialog starts no thread, so the button is re-enabled here instead.
                EncontrarInstaladorSimpleButton.Enabled = True

            End If

        End Using

    End Sub

End Class
