Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Public Class RequisitosEncontrarInstaladorForm
    Private requisitoSelecionadoDataRow As DataRow
    ''' <summary>
    ''' Built by a field initializer, so the search order is fixed when the form is created. DoWork
    ''' walks this list in order and stops at the first directory holding a file with the
    ''' requirement's installer name whose hash matches.
    ''' </summary>
    Private ListaDiretorios As List(Of String) = RetornaListaDiretorios()
    ''' <summary>
    ''' Set through its backing field only when Continue accepts a verified file. A caller should
    ''' read it only after the form closes with DialogResult.OK.
    ''' </summary>
    Public ReadOnly Property ArquivoInstalacao As String
    ''' <summary>
    ''' lastUpdate and lastBytes hold the last speed sample. lastBytes = 0 means no sample has been
    ''' taken yet, and ConcluidoDownload resets it so the next download starts a fresh measurement.
    ''' </summary>
    Private lastUpdate As Date
    Private lastBytes As Long = 0
    ''' <summary>
    ''' One downloader instance is reused for every retry on this form. That is why handlers are
    ''' removed before being added again, and why both Continue and FormClosing cancel it while the
    ''' Tag says "DOWNLOADING".
    ''' </summary>
    Dim Downloader As New FileDownloader.FileDownloader With {
        .MaxAttempts = 5
    }

    Public Sub New(requisitoSelecionado As DataRow)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Icon = My.Resources.valvivex

        ' The row must be stored before the form is shown, because Load reads Nome and Versao from
        ' it and starts the background search that reads ArquivoInstalador, MD5 and SHA1.
        requisitoSelecionadoDataRow = requisitoSelecionado
    End Sub

    Private Function RetornaListaDiretorios() As List(Of String)
        Return New List(Of String) From {
            pastaComum & "Instaladores\",
            "C:\",
            Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        }
    End Function

    ''' <summary>
    ''' This only enables Continue. Unchecking is left to the other radio button's handler, which
    ''' sets Continue from the download state.
    ''' </summary>
    Private Sub InstaladorLocalRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles InstaladorLocalRadioButton.CheckedChanged
        If InstaladorLocalRadioButton.Checked Then
            NextSimpleButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The Tag on this radio button acts as download state. It is Nothing before anything starts,
    ''' "DOWNLOADING" while running, "CANCELED" or "FAILED" after an unsuccessful end, or a file
    ''' path once a file is ready. The progress panel is shown only when the Tag is not Nothing.
    ''' </summary>
    Private Sub FazerDownloadRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles FazerDownloadRadioButton.CheckedChanged
        If FazerDownloadRadioButton.Checked Then
            If FazerDownloadRadioButton.Tag <> Nothing Then DownloadPanelControl.Show()
            If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then
                NextSimpleButton.Enabled = False
            Else
                NextSimpleButton.Enabled = True
            End If
        Else
            DownloadPanelControl.Hide()
        End If
    End Sub
    ''' <summary>
    ''' MD5 takes precedence, and SHA1 is compared only when the MD5 column is DBNull. If both are
    ''' null the result is False. Any exception, such as a missing or unreadable file, is swallowed
    ''' and also gives False.
    ''' </summary>
    Public Function verificaHashArquivo(arquivo As String, arquivoDataRow As DataRow) As Boolean
        Try
            If arquivoDataRow("MD5") IsNot DBNull.Value Then
                If retornaMD5Arquivo(arquivo) = arquivoDataRow("MD5") Then Return True
            ElseIf arquivoDataRow("SHA1") IsNot DBNull.Value Then
                If retornaSHA1Arquivo(arquivo) = arquivoDataRow("SHA1") Then Return True
            End If
        Catch ex As Exception
        End Try

        Return False
    End Function

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        If InstaladorLocalRadioButton.Checked Then
            ' Choosing the local installer while a download is running cancels that download
            ' first.
            If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then Downloader.CancelDownloadAsync()

            ' The Tag holds the path set by InstaladorEncontrado. If the file is gone or its hash
            ' no longer matches, nothing happens and the form stays open.
            Dim arquivoInstalador As String = InstaladorLocalRadioButton.Tag
            If File.Exists(arquivoInstalador) Then
                If verificaHashArquivo(arquivoInstalador, requisitoSelecionadoDataRow) Then
                    _arquivoInstalacao = arquivoInstalador
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    Exit Sub
                End If
            End If
        ElseIf FazerDownloadRadioButton.Checked Then
            ' While a download runs, Continue is ignored here; it is also disabled by the
            ' handlers.
            If FazerDownloadRadioButton.Tag <> "DOWNLOADING" Then
                ' Pasta downloads
                If IO.File.Exists(pastaComum & "Downloads\" & requisitoSelecionadoDataRow("ArquivoInstalador")) Then
                    ' A file left in the Downloads folder by an earlier run or a finished download
                    ' is reused if its hash matches. After a successful download, the next
                    ' Continue click passes through this same check before closing.
                    If verificaHashArquivo(pastaComum & "Downloads\" & requisitoSelecionadoDataRow("ArquivoInstalador"), requisitoSelecionadoDataRow) Then
                        FazerDownloadRadioButton.Tag = pastaComum & "Downloads\" & requisitoSelecionadoDataRow("ArquivoInstalador")

                        ' A visible panel means the user has already seen the progress or
                        ' completion message, so this click accepts the file. If a verified file
                        ' is found before any download started, the first click only shows the
                        ' completion message, and a second click closes the form with OK.
                        If DownloadPanelControl.Visible Then
                            _arquivoInstalacao = FazerDownloadRadioButton.Tag
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Me.Close()
                            Exit Sub
                        Else
                            LabelControl1.Text = "O download foi concluído! Clique novamente em Continuar."
                            DownloadProgressBarControl.EditValue = 100
                            DadosDownloadLabelControl.Text = ""
                            DownloadPanelControl.Show()
                            Exit Sub
                        End If
                    Else
                        ' After this warning the code falls through to download again to the same
                        ' path, replacing the file that failed the check.
                        MsgBox("Foi encontrado um arquivo na pasta de download do VALVIVEX Instalador, mas o teste de integridade falhou." & Environment.NewLine & "O arquivo será baixado novamente.", vbExclamation, "VALVIVEX Instalador")
                    End If
                End If

                ' Começa o download
                Dim linkDownload As String = ""

                ' A non-blank LinkFTP is used as given. Otherwise the address is built from path
                ' segments: the name with é→e, á→a and "/"→space, then Versao, then
                ' ArquivoInstalador. For example, Nome "Runtime/x86", Versao "4.8" and file
                ' "setup.exe" give ".../Runtime x86/4.8/setup.exe".
                If Geral.valorNulo(requisitoSelecionadoDataRow("LinkFTP"), "").ToString.Trim.Length > 0 Then
                    linkDownload = requisitoSelecionadoDataRow("LinkFTP")
                Else
                    Dim requisito As String = requisitoSelecionadoDataRow("Nome").ToString.Replace("é", "e").Replace("/", " ").Replace("á", "a")
                    linkDownload = "http://instalador.example/Instalador/Instaladores/Requisitos/" & requisito & "/" & requisitoSelecionadoDataRow("Versao") & "/" & requisitoSelecionadoDataRow("ArquivoInstalador")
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
                ' The Tag is set before the call starts so that FormClosing and Continue see
                ' "DOWNLOADING" and can cancel even if completion is raised quickly.
                FazerDownloadRadioButton.Tag = "DOWNLOADING"
                NextSimpleButton.Enabled = False
                ' The destination is the same Downloads path that is hash-checked on the next
                ' Continue click.
                Downloader.DownloadFileAsync(New Uri(linkDownload), pastaComum & "Downloads\" & requisitoSelecionadoDataRow("ArquivoInstalador"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Its signature matches ConcluidoDownload so the handler can re-invoke itself on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub ConcluidoDownloadDelegate(ByVal sender As Object, ByVal e As FileDownloader.DownloadFileCompletedArgs)
    Private Sub ConcluidoDownload(sender As Object, e As FileDownloader.DownloadFileCompletedArgs)
        Try
            ' Completion can arrive off the UI thread. The marshalled call does the work and this
            ' one returns, so the lines that clear the speed label and reset lastBytes run only on
            ' the UI thread.
            If InvokeRequired Then
                Dim d As New ConcluidoDownloadDelegate(AddressOf ConcluidoDownload)
                Invoke(d, New Object() {sender, e})
                Return
            Else


                Select Case e.State
                    Case FileDownloader.CompletedState.Succeeded
                        LabelControl1.Text = "O download foi concluído! Clique novamente em Continuar."

                        ' Success stores the path in the Tag. Continue still re-verifies the hash
                        ' of the Downloads file instead of trusting this value.
                        FazerDownloadRadioButton.Tag = e.FileName
                    Case FileDownloader.CompletedState.Canceled
                        LabelControl1.Text = "O download foi cancelado! Para tentar novamente, clique em Continuar."
                        FazerDownloadRadioButton.Tag = "CANCELED"
                    Case FileDownloader.CompletedState.Failed
                        LabelControl1.Text = "O download falhou! Para tentar novamente, clique em Continuar."
                        FazerDownloadRadioButton.Tag = "FAILED"
                End Select

                ' Continue is re-enabled for all three outcomes, so a click either accepts the
                ' file or starts a retry.
                NextSimpleButton.Enabled = True
            End If

            DLSpeedLabelControl.Text = ""
            ' Resetting makes the next download's first progress event record a new baseline
            ' instead of measuring against bytes from this download.
            lastBytes = 0

        Catch ex0 As ObjectDisposedException

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Speed is recalculated at most once per second from the change in bytes. For example, a
    ''' baseline of 1,000,000 bytes and an event 2 s later at 3,000,000 bytes shows 1,000,000 bytes
    ''' per second, formatted by PegaBytesLegivel. ObjectDisposedException is ignored for events
    ''' that arrive after the form is gone.
    ''' </summary>
    Private Sub ProgressoDownload(sender As Object, e As FileDownloader.DownloadFileProgressChangedArgs)
        Try
            DadosDownloadLabelControl.Text = PegaBytesLegivel(e.BytesReceived) & " de " & PegaBytesLegivel(e.TotalBytesToReceive) & " recebido(s)."
            DownloadProgressBarControl.EditValue = e.ProgressPercentage

            ' The first event only records a baseline. If it reports 0 bytes, lastBytes stays 0
            ' and the next event records the baseline again.
            If lastBytes = 0 Then
                lastUpdate = Now
                lastBytes = e.BytesReceived
                Exit Sub
            End If

            Dim agora As Date = Now
            Dim diff As TimeSpan = agora - lastUpdate

            If diff.TotalSeconds >= 1 Then
                Dim speed As Double = (e.BytesReceived - lastBytes) / diff.TotalSeconds

                lastBytes = e.BytesReceived
                lastUpdate = agora

                DLSpeedLabelControl.Text = PegaBytesLegivel(CLng(speed)) & "/s"
            End If
        Catch ex0 As ObjectDisposedException

        Catch ex As Exception
            Throw
        End Try

    End Sub
    Private Sub RequisitosEncontrarInstaladorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "VALVIVEX Instalador - Instalação do " & requisitoSelecionadoDataRow("Nome") & " " & requisitoSelecionadoDataRow("Versao")

        ' The local search starts as soon as the form loads, so the local option is disabled until
        ' DoWork reports a result.
        EncontrarInstaladorLocalBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Delegate Sub MsgBoxDelegate(ByVal Mensagem As Object, Botoes As MsgBoxStyle, Titulo As Object)
    Private Delegate Sub UpdateDelegate()
    Private Delegate Sub Update2Delegate(ByVal Arquivo As String)

    Private Sub RequisitosEncontrarInstaladorForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancelling keeps the download from running on after the form closes. A completion
        ' callback that reaches disposed controls falls into the ignored ObjectDisposedException
        ' catch.
        If FazerDownloadRadioButton.Tag = "DOWNLOADING" Then Downloader.CancelDownloadAsync()
    End Sub

    ''' <summary>
    ''' Clearing the Tag and disabling the option during a search keeps Continue from using a path
    ''' left over from an earlier result.
    ''' </summary>
    Private Sub ComecaProcurarInstalacao()
        If InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf ComecaProcurarInstalacao)
            Invoke(d)
        Else
            InstaladorLocalRadioButton.Enabled = False
            InstaladorLocalRadioButton.Tag = Nothing
            InstaladorLocalRadioButton.Text = "Procurando o instalador nesse PC..."
        End If
    End Sub

    ''' <summary>
    ''' This and the helpers below follow one pattern: when called from a worker thread they
    ''' re-invoke themselves synchronously on the UI thread, and otherwise they update the controls
    ''' directly.
    ''' </summary>
    Public Sub BotaoVerificandoMD5Instalador()
        If InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf BotaoVerificandoMD5Instalador)
            Invoke(d)
        Else
            EncontrarInstaladorSimpleButton.Text = "Verificando..."
        End If
    End Sub

    Public Sub ResetaBotaoEncontrarInstalador()
        If InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf ResetaBotaoEncontrarInstalador)
            Invoke(d)
        Else
            EncontrarInstaladorSimpleButton.Text = "Encontrar manualmente"
            EncontrarInstaladorSimpleButton.Enabled = True
        End If

    End Sub

    Public Sub MsgBoxUIThread(Mensagem As Object, Optional Botoes As MsgBoxStyle = vbOKOnly, Optional Titulo As Object = Nothing)
        If InvokeRequired Then
            Dim d As New MsgBoxDelegate(AddressOf MsgBoxUIThread)
            Invoke(d, New Object() {Mensagem, Botoes, Titulo})
        Else
            MsgBox(Mensagem, Botoes, Titulo)
        End If
    End Sub

    Private Sub InstaladorEncontrado(Arquivo As String)
        If InvokeRequired Then
            Dim d As New Update2Delegate(AddressOf InstaladorEncontrado)
            Invoke(d, New Object() {Arquivo})
        Else
            InstaladorLocalRadioButton.Tag = Arquivo
            InstaladorLocalRadioButton.Text = "Usar o instalador encontrado nesse computador"
            InstaladorLocalRadioButton.Enabled = True
            ' Checking the option raises CheckedChanged, which enables Continue.
            InstaladorLocalRadioButton.Checked = True
            EncontrarInstaladorSimpleButton.Hide()
        End If
    End Sub

    Private Sub InstaladorNaoEncontrado()
        If InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf InstaladorNaoEncontrado)
            Invoke(d)
        Else
            InstaladorLocalRadioButton.Checked = False
            InstaladorLocalRadioButton.Enabled = False
            InstaladorLocalRadioButton.Text = "Não foi possível encontrar o instalador nesse computador"
            ' The manual-search button is placed 10 pixels to the right of the radio button's
            ' current width, keeping its own vertical position.
            EncontrarInstaladorSimpleButton.Location = New Point(InstaladorLocalRadioButton.Location.X + InstaladorLocalRadioButton.Width + 10, EncontrarInstaladorSimpleButton.Location.Y)
            EncontrarInstaladorSimpleButton.Show()
        End If


    End Sub
    ''' <summary>
    ''' Runs on the worker thread and changes the UI only through the Invoke helpers. Only the first
    ''' match in each directory is hashed; if it fails, the search moves on to the next directory,
    ''' and InstaladorNaoEncontrado runs only after every directory has been tried.
    ''' </summary>
    Private Sub EncontrarInstaladorLocalBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles EncontrarInstaladorLocalBackgroundWorker.DoWork
        Try
            ComecaProcurarInstalacao()

            For Each Diretorio In ListaDiretorios
                If IO.Directory.Exists(Diretorio) Then
                    Dim arquivos() As String = IO.Directory.GetFiles(Diretorio, requisitoSelecionadoDataRow("ArquivoInstalador"), SearchOption.TopDirectoryOnly)

                    If arquivos.Count > 0 Then
                        If verificaHashArquivo(arquivos(0), requisitoSelecionadoDataRow) Then
                            InstaladorEncontrado(arquivos(0))
                            Exit Sub
                        End If
                    End If
                End If
            Next
            InstaladorNaoEncontrado()
        Catch ex0 As ObjectDisposedException

        Catch ex As Exception
            MsgBox("Ocorreu um erro inesperado ao tentar encontrar o instalador local." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, vbCritical, "VALVIVEX Instalador")
        End Try

    End Sub

    ''' <summary>
    ''' The button stays disabled until the chosen file has been checked. Hashing runs on a
    ''' background thread so the form stays responsive. Cancelling the dialog re-enables the button
    ''' straight away.
    ''' </summary>
    Private Sub EncontrarInstaladorSimpleButton_Click(sender As Object, e As EventArgs) Handles EncontrarInstaladorSimpleButton.Click
        ' Escolher arquivo..
        EncontrarInstaladorSimpleButton.Enabled = False

        Using OpenFileDialog1 As New OpenFileDialog With {
            .Filter = "Arquivos de instalação|*.exe;*.msi"
        }
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim t As New Threading.Thread(
                    Sub()
                        Try
                            BotaoVerificandoMD5Instalador()

                            ' Any exception from hashing is swallowed by the empty Catch. Finally
                            ' always restores the button text and enables it, while a match hides
                            ' the button through InstaladorEncontrado.
                            If verificaHashArquivo(OpenFileDialog1.FileName, requisitoSelecionadoDataRow) Then
                                InstaladorEncontrado(OpenFileDialog1.FileName)
                            Else
                                MsgBoxUIThread("O instalador selecionado não é do requisito " & requisitoSelecionadoDataRow("Nome") & " " & requisitoSelecionadoDataRow("Versao") & ".", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                            End If
                        Catch
                        Finally
                            ResetaBotaoEncontrarInstalador()
                        End Try

                    End Sub)

                t.IsBackground = True
                t.Start()
            Else
                EncontrarInstaladorSimpleButton.Enabled = True
            End If

        End Using

    End Sub

End Class
