' Checks whether a product update can go ahead before handing off to the update form. For the
' backup product only, a running "VALVIVEXBackup" process stops the check and shows a panel. From
' there the user can ask that process to close through a BackgroundWorker and XDMessaging, then
' check again with Next. For one specific version, the user can instead force the handoff. When
' the check passes, the next form is stored on MainForm, and this form closes with
' DialogResult.OK.
Imports System.ComponentModel
Imports XDMessaging

Public Class AtualizarProdutoVerificacaoForm

    ''' <summary>
    ''' Lets the three UI-update methods re-invoke themselves on the UI thread when they are called
    ''' from the worker thread.
    ''' </summary>
    Private Delegate Sub UpdateDelegate()

    ''' <summary>
    ''' These three fields are set once in the constructor and passed unchanged to
    ''' AtualizarProdutoAtualizacaoForm.
    ''' </summary>
    Private _produtoParaAtualizarDataRow As DataRow
    Private _produtoAtualizadoDataRow As DataRow
    Private _arquivoInstalacao As String

    Public Sub New(produtoParaAtualizarDataRow As DataRow, produtoAtualizadoDataRow As DataRow, arquivoInstalacao As String)

        InitializeComponent()

        Me.Icon = My.Resources.valvivex

        _produtoParaAtualizarDataRow = produtoParaAtualizarDataRow
        _produtoAtualizadoDataRow = produtoAtualizadoDataRow
        _arquivoInstalacao = arquivoInstalacao

    End Sub

    Private Sub AtualizarProdutoVerificacaoForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim nome As String = _produtoParaAtualizarDataRow("Nome")
        ' Drops a trailing " 4.0" (4 characters) from the title name, e.g. "VALVIVEX Backup 4.0"
        ' becomes "VALVIVEX Backup".
        If nome.EndsWith(" 4.0") Then
            nome = nome.Substring(0, nome.Length - 4)
        End If

        ' Shows the move from the installed version to the new one, e.g. versions 1.0 and 1.1 give
        ' "(1.0 -> 1.1)".
        Me.Text = "VALVIVEX Instalador - Atualização do " & nome & " (" & _produtoParaAtualizarDataRow("Versao") & " -> " & _produtoAtualizadoDataRow("Versao") & ")"


    End Sub

    ''' <summary>
    ''' Runs when the form is shown and on each Next click. Only the product named "VALVIVEX Backup"
    ''' is checked, and any exception from the process lookup is swallowed so the handoff proceeds.
    ''' </summary>
    Private Sub ExecutaVerificacao()
        InfoLabelControl.Text = "Verificando condições da desinstalação..."

        If _produtoParaAtualizarDataRow("Nome") = "VALVIVEX Backup" Then
            Try
                If Process.GetProcessesByName("VALVIVEXBackup").Length > 0 Then
                    InfoLabelControl.Text = "Há algo que precisa de sua atenção antes da desinstalação!"
                    ' Only this exact version string gets the swap: the force button takes the
                    ' close button's place, as the label says this version cannot honour a close
                    ' request.
                    If _produtoParaAtualizarDataRow("Versao") = "4.0.130" Then
                        VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Location = VALVIVEXBackup_FinalizarSimpleButton.Location
                        VALVIVEXBackup_FinalizarSimpleButton.Hide()
                        VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Show()
                        VALVIVEXBackup_InfoLabelControl.Text = "Uma versão que não suporta a solicitação de fechamento do VALVIVEX Backup está em execução."
                    End If

                    VALVIVEXBackup_EmExecucaoPanelControl.Show()
                    ' Keeps the form open. Next is re-enabled only by
                    ' VALVIVEXBackup_ProntoParaVerificaNovamente.
                    Return
                End If
            Catch ex As Exception

            End Try
        End If

        ' The next form opens where this one stands, and DialogResult.OK marks the check as
        ' passed.
        MainForm.AtualizarProdutos_AtualizarForm = New AtualizarProdutoAtualizacaoForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow, _arquivoInstalacao) With {.Location = Me.Location}

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' When called from the worker, Invoke runs this same method synchronously on the UI thread,
    ''' which then takes the Else branch.
    ''' </summary>
    Private Sub VALVIVEXBackup_ProntoParaVerificaNovamente()
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf VALVIVEXBackup_ProntoParaVerificaNovamente)
            Me.Invoke(d)
        Else
            InfoLabelControl.Text = "Clique em Continuar para realizar a verificação novamente."
            VALVIVEXBackup_EmExecucaoPanelControl.Hide()
            VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizar o VALVIVEX Backup"
            VALVIVEXBackup_FinalizarSimpleButton.Enabled = True
            NextSimpleButton.Enabled = True
        End If
    End Sub

    Private Sub VALVIVEXBackup_BotaoFinalizando()
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf VALVIVEXBackup_BotaoFinalizando)
            Me.Invoke(d)
        Else
            VALVIVEXBackup_FinalizarSimpleButton.Enabled = False
            VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizando..."
        End If
    End Sub


    Private Sub VALVIVEXBackup_FalhouFinalizacao()
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf VALVIVEXBackup_FalhouFinalizacao)
            Me.Invoke(d)
        Else
            MsgBox("Não foi possível finalizar o VALVIVEX Backup. Verifique se não há nenhuma tarefa em andamento.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
            VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizar o VALVIVEX Backup"
            VALVIVEXBackup_FinalizarSimpleButton.Enabled = True
        End If
    End Sub

    Private Sub VALVIVEXBackup_FinalizarSimpleButton_Click(sender As Object, e As EventArgs) Handles VALVIVEXBackup_FinalizarSimpleButton.Click
        FinalizaVALVIVEXBackupBackgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. It disables the button, sends the close request, then waits for the
    ''' first matching process. An ObjectDisposedException, which Invoke raises once the form is
    ''' disposed, is ignored. Other errors are reported, and the form is reset for another check.
    ''' </summary>
    Private Sub FinalizaVALVIVEXBackupBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles FinalizaVALVIVEXBackupBackgroundWorker.DoWork
        Try
            VALVIVEXBackup_BotaoFinalizando()

            Dim valvivexBackupProcesses = Process.GetProcessesByName("VALVIVEXBackup")
            If valvivexBackupProcesses.Length > 0 Then
                ' Asks the running backup application to close by sending "fechar" on the
                ' "VALVIVEXBackup" channel. Nothing here confirms delivery; the wait below is the
                ' only check.
                Call New XDMessagingClient().Broadcasters.GetBroadcasterForMode(XDTransportMode.HighPerformanceUI).SendToChannel("VALVIVEXBackup", "fechar")

                ' Waits up to 10000 ms (10 s) on index 0 only. A timeout reports failure and
                ' leaves Next unchanged.
                If valvivexBackupProcesses(0).WaitForExit(10000) Then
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
    ''' <summary>
    ''' Disabling Next first stops repeated clicks while the check runs.
    ''' </summary>
    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        NextSimpleButton.Enabled = False
        ExecutaVerificacao()
    End Sub

    ''' <summary>
    ''' Using Shown rather than Load makes the form visible before a passing check closes it
    ''' straight away.
    ''' </summary>
    Private Sub AtualizarProdutoVerificacaoForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ExecutaVerificacao()
    End Sub

    ''' <summary>
    ''' Skips the process check entirely and performs the same handoff as a passing check.
    ''' </summary>
    Private Sub ForcaDesinstalacaoSimpleButton_Click(sender As Object, e As EventArgs) Handles VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Click
        MainForm.AtualizarProdutos_AtualizarForm = New AtualizarProdutoAtualizacaoForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow, _arquivoInstalacao) With {
            .Location = Me.Location
        }
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
