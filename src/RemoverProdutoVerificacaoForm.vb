' Before a product is uninstalled, checks whether the backup program's process is running and, if
' it is, keeps the user on this form until it is gone. The check runs when the form is first shown
' and again from the Continue button. If it passes, an uninstall form built from the same row and
' uninstall command is stored on MainForm, the result is set to OK and this form closes. The
' finish button asks the running process to close on a background worker, which reaches the
' controls only through the three Invoke-marshalled helpers; these either re-enable Continue or
' report the failure.
Imports DevExpress.XtraEditors
Imports XDMessaging
Imports System.ComponentModel

Public Class RemoverProdutoVerificacaoForm

    ''' <summary>
    ''' Parameterless delegate the helpers below use to re-run themselves on the UI thread.
    ''' </summary>
    Private Delegate Sub UpdateDelegate()

    Private produtoSelecionadoDataRow As DataRow
    ''' <summary>
    ''' Kept only to be passed on unchanged to the uninstall form.
    ''' </summary>
    Private _uninstallString As String()

    Public Sub New(produtoDataRow As DataRow, uninstallString As String())

        InitializeComponent()

        Icon = My.Resources.valvivex

        produtoSelecionadoDataRow = produtoDataRow
        _uninstallString = uninstallString
    End Sub

    Private Sub RemoverProdutoVerificacaoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Text = "VALVIVEX Instalador - Desinstalação do " & produtoSelecionadoDataRow("Nome") & " " & produtoSelecionadoDataRow("Versao")
    End Sub

    ''' <summary>
    ''' Returns early, leaving the form open with the warning panel, only when the selected product
    ''' is the backup program and a process of that name exists. Every other path, including an
    ''' exception while listing processes, goes on to the uninstall form.
    ''' </summary>
    Private Sub ExecutaVerificacao()

        InfoLabelControl.Text = "Verificando condições da desinstalação..."

        If produtoSelecionadoDataRow("Nome") = "VALVIVEX Backup" Then
            Try
                If Process.GetProcessesByName("VALVIVEXBackup").Length > 0 Then
                    InfoLabelControl.Text = "Há algo que precisa de sua atenção antes da desinstalação!"

                    ' For this one version the force button takes the finish button's place, so
                    ' the user can only skip the close request and uninstall anyway.
                    If produtoSelecionadoDataRow("Versao") = "4.0.130" Then
                        VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Location = VALVIVEXBackup_FinalizarSimpleButton.Location
                        VALVIVEXBackup_FinalizarSimpleButton.Hide()
                        VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Show()
                        VALVIVEXBackup_InfoLabelControl.Text = "Uma versão que não suporta a solicitação de fechamento do VALVIVEX Backup está em execução."
                    End If

                    VALVIVEXBackup_EmExecucaoPanelControl.Show()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
        End If

        ' The next form is handed over through MainForm rather than returned, and it opens at this
        ' form's screen position.
        MainForm.RemoverProdutos_DesinstalarForm = New RemoverProdutoDesinstalacaoForm(produtoSelecionadoDataRow, _uninstallString) With {.Location = Location}
        DialogResult = DialogResult.OK

        Close()
    End Sub

    Private Sub VALVIVEXBackup_ProntoParaVerificaNovamente()

        ' DoWork calls these helpers from a worker thread. Invoke is synchronous, so the worker
        ' waits until the controls are updated before it goes on.
        If InvokeRequired Then
            Dim method As New UpdateDelegate(AddressOf VALVIVEXBackup_ProntoParaVerificaNovamente)
            Invoke(method)
            Exit Sub
        End If

        ' Hiding the panel and enabling Continue makes the user repeat the check instead of going
        ' straight to the uninstall.
        InfoLabelControl.Text = "Clique em Continuar para realizar a verificação novamente."
        VALVIVEXBackup_EmExecucaoPanelControl.Hide()
        VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizar o VALVIVEX Backup"
        VALVIVEXBackup_FinalizarSimpleButton.Enabled = True
        NextSimpleButton.Enabled = True
    End Sub

    Private Sub VALVIVEXBackup_BotaoFinalizando()

        If InvokeRequired Then
            Dim method As New UpdateDelegate(AddressOf VALVIVEXBackup_BotaoFinalizando)
            Invoke(method)
            Exit Sub
        End If

        VALVIVEXBackup_FinalizarSimpleButton.Enabled = False
        VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizando..."
    End Sub

    Private Sub VALVIVEXBackup_FalhouFinalizacao()

        If InvokeRequired Then
            Dim method As New UpdateDelegate(AddressOf VALVIVEXBackup_FalhouFinalizacao)
            Invoke(method)
            Exit Sub
        End If

        MsgBox("Não foi possível finalizar o VALVIVEX Backup. Verifique se não há nenhuma tarefa em andamento.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
        VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizar o VALVIVEX Backup"
        VALVIVEXBackup_FinalizarSimpleButton.Enabled = True
    End Sub

    Private Sub VALVIVEXBackup_FinalizarSimpleButton_Click(sender As Object, e As EventArgs) Handles VALVIVEXBackup_FinalizarSimpleButton.Click

        ' The close request and the wait of up to ten seconds run off the UI thread, so the form
        ' stays responsive.
        FinalizaVALVIVEXBackupBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub FinalizaVALVIVEXBackupBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles FinalizaVALVIVEXBackupBackgroundWorker.DoWork

        Try

            VALVIVEXBackup_BotaoFinalizando()

            ' If the process has already exited since the check, the else branch just resets the
            ' form for another check.
            Dim valvivexBackupProcess As Process() = Process.GetProcessesByName("VALVIVEXBackup")

            If valvivexBackupProcess.Length > 0 Then

                Dim client As New XDMessagingClient()
                Dim messageSender = client.Broadcasters.GetBroadcasterForMode(XDTransportMode.HighPerformanceUI)

                ' The close request goes to the "VALVIVEXBackup" channel and carries "fechar".
                messageSender.SendToChannel("VALVIVEXBackup", "fechar")

                ' Only the first matching process is waited on, for at most 10000 ms. True means
                ' it exited within that time.
                If valvivexBackupProcess(0).WaitForExit(10000) Then

                    VALVIVEXBackup_ProntoParaVerificaNovamente()
                Else
                    VALVIVEXBackup_FalhouFinalizacao()
                    Exit Sub
                End If

            Else

                VALVIVEXBackup_ProntoParaVerificaNovamente()
            End If
        Catch ex As ObjectDisposedException

        Catch ex As Exception
            ' Any other error is shown and the form is reset, so the user can run the check again.
            MsgBox("Ocorreu um erro inesperado ao tentar finalizar o VALVIVEX Backup." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
            VALVIVEXBackup_ProntoParaVerificaNovamente()
        End Try
    End Sub

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click

        ' Disabled so the check cannot start twice. It is enabled again only after the process
        ' closes in time or an unexpected error resets the form.
        NextSimpleButton.Enabled = False

        ExecutaVerificacao()
    End Sub

    Private Sub RemoverProdutoVerificacaoForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ExecutaVerificacao()
    End Sub

    ''' <summary>
    ''' Skips closing the process and goes on exactly as a passed check does.
    ''' </summary>
    Private Sub ForcaDesinstalacaoSimpleButton_Click(sender As Object, e As EventArgs) Handles VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Click

        MainForm.RemoverProdutos_DesinstalarForm = New RemoverProdutoDesinstalacaoForm(produtoSelecionadoDataRow, _uninstallString) With {.Location = Location}
        DialogResult = DialogResult.OK

        Close()
    End Sub
End Class
