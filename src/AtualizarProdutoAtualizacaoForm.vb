' Runs a product update from an installer file and reports the outcome. It prepares either a
' success or a failure follow-up form on MainForm, then closes with OK or Abort. When the form is
' shown, an .MSI file is driven through a MyProductSetup session. That session's action and
' progress events update a label and a determinate progress bar, marshalled onto the UI thread
' through InUIThread. Any other file is launched as a process on a background worker that waits
' for it to exit, and the result is judged by its exit code. Both paths set the shared Complete
' flag, without which FormClosing cancels the close while a session exists or the worker is busy.
Imports System.ComponentModel
Imports System.IO

Public Class AtualizarProdutoAtualizacaoForm
    Private _produtoParaAtualizarDataRow As DataRow
    Private _produtoAtualizadoDataRow As DataRow
    Private _arquivoInstalacao As String
    Private ProcessoInstalador As Process
    Private session As MyProductSetup
    Private Complete As Boolean = False

    Public Sub New(produtoParaAtualizarDataRow As DataRow, produtoAtualizadoDataRow As DataRow, arquivoInstalacao As String)
        InitializeComponent()
        Me.Icon = My.Resources.valvivex
        _produtoParaAtualizarDataRow = produtoParaAtualizarDataRow
        _produtoAtualizadoDataRow = produtoAtualizadoDataRow
        _arquivoInstalacao = arquivoInstalacao
    End Sub

    Private Sub AtualizarProdutoAtualizacaoForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim produto As String = _produtoParaAtualizarDataRow("Nome")

        ' Drops a trailing " 4.0", four characters counting the space, so "Produto 4.0" becomes
        ' "Produto".
        If produto.EndsWith(" 4.0") Then produto = produto.Substring(0, produto.Length - 4)

        Me.Text = "VALVIVEX Instalador - Atualização do " & produto & " (" & _produtoParaAtualizarDataRow("Versao") & " -> " & _produtoAtualizadoDataRow("Versao") & ")"
    End Sub

    Private Sub AtualizacaoBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles AtualizacaoBackgroundWorker.DoWork
        ProcessoInstalador = New Process()
        ProcessoInstalador.StartInfo.FileName = _arquivoInstalacao

        ' If the installer cannot start, DoWork returns without waiting, and RunWorkerCompleted's
        ' read of ExitCode on the unstarted process throws and lands in its Catch, giving the
        ' failure form.
        Try
            ProcessoInstalador.Start()
        Catch ex As Exception
            Return
        End Try

        ' Blocks the worker thread, not the UI thread, until the installer exits, so ExitCode is
        ' readable in RunWorkerCompleted.
        ProcessoInstalador.WaitForExit()
    End Sub

    Private Sub AtualizarProdutoAtualizacaoForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Complete Then
            If session IsNot Nothing Then
                e.Cancel = True
                ' A session that has stopped running is finished here: session_SetupComplete sets
                ' Complete and calls Close again, which this handler then lets through.
                If Not session.IsRunning Then Me.session_SetupComplete()
            End If

            If AtualizacaoBackgroundWorker.IsBusy Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub AtualizarProdutoAtualizacaoForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The extension check is case-insensitive through ToUpper, so ".msi" and ".MSI" both take
        ' the session path.
        If Path.GetExtension(_arquivoInstalacao).ToUpper() = ".MSI" Then
            LabelControl2.Text = "Iniciando a atualização..."
            ' The determinate bar takes the marquee's place, since the session reports real
            ' progress.
            ProgressBar1.Location = MarqueeProgressBarControl1.Location
            MarqueeProgressBarControl1.Hide()
            ProgressBar1.Show()

            session = New MyProductSetup(_arquivoInstalacao, True)
            ' Session callbacks are routed through InUIThread so they can touch controls safely
            ' from any thread.
            session.InUiThread = New Action(Of Action)(AddressOf InUIThread)
            AddHandler session.ProgressChanged, AddressOf session_ProgressChanged
            AddHandler session.ActionStarted, AddressOf session_ActionStarted
            AddHandler session.SetupComplete, AddressOf session_SetupComplete

            session.StartInstall(Nothing)
        Else
            AtualizacaoBackgroundWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub session_SetupComplete()
        ' Set before DialogResult and Close, so FormClosing lets the close through (setting
        ' DialogResult on a modal form already starts closing it).
        Complete = True
        ' An empty or null ErrorStatus counts as success; on failure the session's LogFile is
        ' handed to the failure form.
        If String.IsNullOrEmpty(session.ErrorStatus) Then
            MainForm.AtualizarProdutos_AtualizouSucessoForm = New AtualizarProdutoPosAtualizacaoSucessoForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow) With {.Location = Me.Location}
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MainForm.AtualizarProdutos_AtualizouFalhaForm = New AtualizarProdutoPosAtualizacaoFalhaForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow, session.LogFile) With {.Location = Me.Location}
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        End If

        Me.Close()
    End Sub

    Private Sub session_ActionStarted(sender As Object, e As EventArgs)
        LabelControl2.Text = session.CurrentActionName & "..."
    End Sub

    Private Sub session_ProgressChanged(sender As Object, e As EventArgs)
        ProgressBar1.Maximum = session.ProgressTotal
        ' Maximum is set first so the check uses the new total; positions of zero or beyond it are
        ' skipped, e.g. total 200 with position 250 leaves Value unchanged.
        If session.ProgressCurrentPosition > 0 AndAlso session.ProgressCurrentPosition <= ProgressBar1.Maximum Then ProgressBar1.Value = Math.Min(session.ProgressTotal, session.ProgressCurrentPosition)
    End Sub

    Private Sub InUIThread(action As Action)
        If Me.InvokeRequired Then
            ' Invoke blocks the calling thread until the action has run on the UI thread.
            Invoke(action)
        Else
            action.Invoke()
        End If
    End Sub

#Region "BackgroundWorker"
    Private Sub AtualizacaoBackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles AtualizacaoBackgroundWorker.RunWorkerCompleted
        Try
            ' Exit code 0 means success; any other code gives the failure form with no log file.
            If ProcessoInstalador.ExitCode = 0 Then
                MainForm.AtualizarProdutos_AtualizouSucessoForm = New AtualizarProdutoPosAtualizacaoSucessoForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow) With {.Location = Me.Location}
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                MainForm.AtualizarProdutos_AtualizouFalhaForm = New AtualizarProdutoPosAtualizacaoFalhaForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow, Nothing) With {.Location = Me.Location}
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        Catch ex As Exception
            MainForm.AtualizarProdutos_AtualizouFalhaForm = New AtualizarProdutoPosAtualizacaoFalhaForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow, Nothing) With {.Location = Me.Location}
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        End Try

        ' On this path session is Nothing and the worker is no longer busy, so FormClosing would
        ' not cancel whether Complete is set before or after.
        Complete = True
        Me.Close()
    End Sub
#End Region
End Class
