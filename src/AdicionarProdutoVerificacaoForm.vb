' Checks whether a product's installation can start and then hands off to the installation form.
' Showing the form runs the check, which looks for a running backup process; if one is found it
' shows a panel and waits for the user, and otherwise it stores a new installation form in
' MainForm.AdicionarProdutos_InstalarForm and closes with OK. The finish button starts a
' background worker that asks that process to close. The worker reaches the UI only through the
' Invoke-marshalled helpers, which re-enable Next so the check can run again.
Imports System.ComponentModel
Imports XDMessaging

Public Class AdicionarProdutoVerificacaoForm
    ''' <summary>
    ''' Both rows and the installer path are only read here and passed unchanged to the installation
    ''' form.
    ''' </summary>
    Private produtoSelecionadoDataRow As DataRow
    Private versaoSelecionadaDataRow As DataRow
    Private _arquivoInstalacao As String

    Private Delegate Sub UpdateDelegate()

    Public Sub New(produtoSelecionado As DataRow, versaoSelecionada As DataRow, arquivoInstalacao As String)
        InitializeComponent()
        Icon = My.Resources.valvivex
        produtoSelecionadoDataRow = produtoSelecionado
        versaoSelecionadaDataRow = versaoSelecionada
        _arquivoInstalacao = arquivoInstalacao
    End Sub

    Private Sub AdicionarProdutoVerificacaoForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim nomeProduto As String = produtoSelecionadoDataRow("Nome")
        If nomeProduto.EndsWith(" 4.0") Then
            ' Drops a trailing " 4.0" from the title only, e.g. "VALVIVEX Backup 4.0" becomes
            ' "VALVIVEX Backup".
            nomeProduto = nomeProduto.Substring(0, nomeProduto.Length - 4)
        End If

        ' The Versao column is appended as is, so the title ends in whatever that cell holds.
        Me.Text = "VALVIVEX Instalador - Instalação do " & nomeProduto & " " & versaoSelecionadaDataRow("Versao")
    End Sub

    Private Sub AdicionarProdutoVerificacaoForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ExecutaVerificacao()
    End Sub

    Private Sub ExecutaVerificacao()
        InfoLabelControl.Text = "Verificando pré-requisitos da instalação..."

        ' The raw Nome must match exactly, so a name still ending in " 4.0" skips this check,
        ' since the trim in Load only affects the title.
        If produtoSelecionadoDataRow("Nome") = "VALVIVEX Backup" Then
            ' Any failure while listing processes is swallowed, and the code then proceeds as if
            ' no process were running.
            Try
                Dim valvivexBackupProcess = System.Diagnostics.Process.GetProcessesByName("VALVIVEXBackup")
                If valvivexBackupProcess.Length > 0 Then
                    InfoLabelControl.Text = "Há algo que precisa de sua atenção antes da instalação!"
                    VALVIVEXBackup_EmExecucaoPanelControl.Show()
                    Return
                End If
            Catch ex As Exception

            End Try
        End If

        ' The caller reads this form from MainForm once OK is returned, and it opens at this
        ' form's position.
        MainForm.AdicionarProdutos_InstalarForm = New AdicionarProdutoInstalacaoForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow, _arquivoInstalacao) With {
                                                        .Location = Me.Location}
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#Region "Finalização VALVIVEX Backup"
    Private Sub VALVIVEXBackup_ProntoParaVerificaNovamente()
        ' Each helper re-calls itself through Invoke when reached from the worker thread, so
        ' control updates run on the UI thread.
        If Me.InvokeRequired Then
            Dim del As New UpdateDelegate(AddressOf VALVIVEXBackup_ProntoParaVerificaNovamente)
            Me.Invoke(del)
        Else
            InfoLabelControl.Text = "Clique em Continuar para realizar a verificação pré-instalação novamente."
            VALVIVEXBackup_EmExecucaoPanelControl.Hide()
            VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizar o VALVIVEX Backup"
            VALVIVEXBackup_FinalizarSimpleButton.Enabled = True
            ' This enables Next, which its click handler disables, so a new check can only start
            ' after a finish attempt.
            NextSimpleButton.Enabled = True
        End If
    End Sub

    Private Sub VALVIVEXBackup_BotaoFinalizando()
        If Me.InvokeRequired Then
            Dim del As New UpdateDelegate(AddressOf VALVIVEXBackup_BotaoFinalizando)
            Me.Invoke(del)
        Else
            VALVIVEXBackup_FinalizarSimpleButton.Enabled = False
            VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizando..."
        End If
    End Sub

    Private Sub VALVIVEXBackup_FalhouFinalizacao()
        If Me.InvokeRequired Then
            Dim del As New UpdateDelegate(AddressOf VALVIVEXBackup_FalhouFinalizacao)
            Me.Invoke(del)
        Else
            MsgBox("Não foi possível finalizar o VALVIVEX Backup. Verifique se não há nenhuma tarefa em andamento.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
            VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizar o VALVIVEX Backup"
            VALVIVEXBackup_FinalizarSimpleButton.Enabled = True
        End If
    End Sub

    Private Sub VALVIVEXBackup_FinalizarSimpleButton_Click(sender As Object, e As EventArgs) Handles VALVIVEXBackup_FinalizarSimpleButton.Click
        ' The finish button is disabled before the worker does any real work, which keeps clicks
        ' from starting it twice in normal use.
        FinalizaVALVIVEXBackupBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub FinalizaVALVIVEXBackupBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles FinalizaVALVIVEXBackupBackgroundWorker.DoWork
        Try
            VALVIVEXBackup_BotaoFinalizando()

            Dim valvivexBackupProcess = System.Diagnostics.Process.GetProcessesByName("VALVIVEXBackup")
            If valvivexBackupProcess.Length > 0 Then
                Dim xdm As New XDMessagingClient
                Dim broadcaster = xdm.Broadcasters.GetBroadcasterForMode(XDTransportMode.HighPerformanceUI)
                ' The "fechar" message goes out on the "VALVIVEXBackup" channel, and the running
                ' process is expected to exit on receiving it.
                broadcaster.SendToChannel("VALVIVEXBackup", "fechar")

                ' Only the first matching process is waited on, for up to 10000 ms, and any other
                ' instances are not checked here.
                If valvivexBackupProcess(0).WaitForExit(10000) Then
                    VALVIVEXBackup_ProntoParaVerificaNovamente()
                Else
                    VALVIVEXBackup_FalhouFinalizacao()
                    Return
                End If
            Else
                VALVIVEXBackup_ProntoParaVerificaNovamente()
            End If
        Catch ex As ObjectDisposedException

        Catch ex As Exception
            MsgBox("Ocorreu um erro inesperado ao tentar finalizar o VALVIVEX Backup." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
            VALVIVEXBackup_ProntoParaVerificaNovamente()
        End Try
    End Sub
#End Region

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        NextSimpleButton.Enabled = False
        ExecutaVerificacao()
    End Sub
End Class
