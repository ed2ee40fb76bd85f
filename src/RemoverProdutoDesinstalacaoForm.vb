' Dialog that runs a product's uninstall command silently and reports the outcome through
' DialogResult. Showing the form starts the background worker, whose DoWork launches the command
' and blocks until it exits. RunWorkerCompleted, back on the UI thread, maps the exit code to OK
' or Abort and closes the form. Closing is refused while the worker is still busy.
Imports System.ComponentModel

Public Class RemoverProdutoDesinstalacaoForm
    Dim produtoSelecionadoDataRow As DataRow
    Dim _uninstallString As String()
    Dim ProcessoDesinstalador As Process
    ''' <summary>
    ''' The row must have Nome and Versao columns for the caption; uninstallString holds the
    ''' executable at index 0 and its arguments at index 1.
    ''' </summary>
    Public Sub New(produtoDataRow As DataRow, uninstallString As String())
        InitializeComponent()
        Me.Icon = My.Resources.valvivex
        Me.produtoSelecionadoDataRow = produtoDataRow
        Me._uninstallString = uninstallString
    End Sub
    Private Sub RemoverProdutoDesinstalacaoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "VALVIVEX Instalador - Desinstalação do " & produtoSelecionadoDataRow("Nome") & " " & produtoSelecionadoDataRow("Versao")
    End Sub

    Private Sub DesinstalacaoBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles DesinstalacaoBackgroundWorker.DoWork
        ProcessoDesinstalador = New Process()
        ProcessoDesinstalador.StartInfo.FileName = _uninstallString(0)
        ' Appends /qn, which msiexec reads as no user interface, so the removal runs without
        ' prompts.
        ProcessoDesinstalador.StartInfo.Arguments = _uninstallString(1) & " /qn"
        ProcessoDesinstalador.StartInfo.CreateNoWindow = True
        Try
            ProcessoDesinstalador.Start()
        Catch ex As Exception
            ' If the process cannot start, the worker ends here and the completion handler takes
            ' its Abort path, because reading ExitCode of a process that never started throws.
            Return
        End Try
        ProcessoDesinstalador.WaitForExit()
    End Sub
    Private Sub RemoverProdutoDesinstalacaoForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Keeps the user from closing the dialog mid-uninstall; IsBusy is already False by the
        ' time RunWorkerCompleted runs, so the Close there goes through.
        If DesinstalacaoBackgroundWorker.IsBusy Then
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Starting in Shown rather than Load lets the window appear before the uninstall begins.
    ''' </summary>
    Private Sub RemoverProdutoDesinstalacaoForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        DesinstalacaoBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub DesinstalacaoBackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles DesinstalacaoBackgroundWorker.RunWorkerCompleted
        Try
            ' Only exit code 0 counts as success; any other code, or a failure to read it, gives
            ' Abort.
            If ProcessoDesinstalador.ExitCode = 0 Then
                Me.DialogResult = DialogResult.OK
            Else
                Me.DialogResult = DialogResult.Abort
            End If
        Catch ex As Exception
            Me.DialogResult = DialogResult.Abort
        End Try
        ProcessoDesinstalador.Dispose()
        Me.Close()
    End Sub
End Class
