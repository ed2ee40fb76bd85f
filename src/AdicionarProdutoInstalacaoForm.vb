' Runs a product installer behind a progress window, then prepares the form that reports the
' result. On Shown, an .MSI file goes through a MyProductSetup session: its progress, action and
' completion events update the bar and the label. Any other file is started as a process on the
' background worker, which waits for it. Both paths store a success or failure form in a MainForm
' field, set DialogResult to OK or Abort, set Complete and close. FormClosing cancels other close
' attempts while work runs, and Complete lets the final close through.
Imports System.ComponentModel

Public Class AdicionarProdutoInstalacaoForm

    ''' <summary>
    ''' Passed to StartInstall on the MSI path only, so the caller must set it before the form is
    ''' shown.
    ''' </summary>
    Public ParametrosMSI As String

    Private produtoSelecionadoDataRow As DataRow
    Private versaoSelecionadaDataRow As DataRow
    Private _arquivoInstalacao As String


    Private ProcessoInstalador As Process
    Private session As MyProductSetup

    Private Complete As Boolean = False

    Public Sub New(produtoSelecionado As DataRow, versaoSelecionada As DataRow, arquivoInstalacao As String)

        InitializeComponent()
        Me.Icon = My.Resources.valvivex
        produtoSelecionadoDataRow = produtoSelecionado
        versaoSelecionadaDataRow = versaoSelecionada
        _arquivoInstalacao = arquivoInstalacao

    End Sub

    Private Sub AdicionarProdutoInstalacaoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nomeProduto As String = produtoSelecionadoDataRow("Nome")
        ' Both suffixes are four characters long, so "Produto 5.7" becomes "Produto" before the
        ' version from the version row is appended.
        If nomeProduto.EndsWith(" 4.0") OrElse nomeProduto.EndsWith(" 5.7") Then nomeProduto = nomeProduto.Substring(0, nomeProduto.Length - 4)
        Me.Text = "VALVIVEX Instalador - Instalação do " & nomeProduto & " " & versaoSelecionadaDataRow("Versao")

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so the UI stays responsive while WaitForExit blocks. If Start
    ''' throws, the method returns and RunWorkerCompleted runs against a process that never started.
    ''' </summary>
    Private Sub InstalacaoBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles InstalacaoBackgroundWorker.DoWork

        ProcessoInstalador = New Process
        ProcessoInstalador.StartInfo.FileName = _arquivoInstalacao

        Try
            ProcessoInstalador.Start()
        Catch ex As Exception
            Return
        End Try

        ProcessoInstalador.WaitForExit()

    End Sub

    Private Sub AdicionarProdutoInstalacaoForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Once a completion handler has set Complete, nothing here cancels the close.
        If Complete Then Return

        ' With a session, every close is cancelled. If the session has stopped,
        ' session_SetupComplete sets Complete and closes again, and that close passes the check
        ' above.
        If session IsNot Nothing Then
            e.Cancel = True

            If Not session.IsRunning Then session_SetupComplete()

        End If

        ' On the non-MSI path, the form cannot close until DoWork has returned.
        If InstalacaoBackgroundWorker.IsBusy Then e.Cancel = True

    End Sub

    Private Sub AdicionarProdutoInstalacaoForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' ToUpper makes the comparison ignore case, so ".msi" and ".Msi" also take the session
        ' path.
        If System.IO.Path.GetExtension(_arquivoInstalacao).ToUpper = ".MSI" Then

            LabelControl2.Text = "Iniciando a instalação..."
            ProgressBar1.Location = MarqueeProgressBarControl1.Location
            MarqueeProgressBarControl1.Hide()
            ProgressBar1.Show()

            session = New MyProductSetup(_arquivoInstalacao)
            ' Gives the session the form's InUIThread helper, so the session can run its handlers
            ' on the form's thread.
            session.InUiThread = AddressOf InUIThread
            AddHandler session.ProgressChanged, AddressOf session_ProgressChanged
            AddHandler session.ActionStarted, AddressOf session_ActionStarted
            AddHandler session.SetupComplete, AddressOf session_SetupComplete
            session.StartInstall(ParametrosMSI)

        Else
            InstalacaoBackgroundWorker.RunWorkerAsync()
        End If

    End Sub

    Private Sub session_SetupComplete()

        ' This must be set before DialogResult and Close, or FormClosing cancels the close (setting
        ' DialogResult on a modal form already starts closing it).
        Complete = True

        ' A null or empty ErrorStatus counts as success. On failure, the log path goes to the
        ' failure form only when the session reports that the log was created.
        If String.IsNullOrEmpty(session.ErrorStatus) Then
            MainForm.AdicionarProdutos_InstalouSucessoForm = New AdicionarProdutoPosInstalacaoSucessoForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow) With {.Location = Me.Location}
            DialogResult = DialogResult.OK
        Else
            MainForm.AdicionarProdutos_InstalouFalhaForm = New AdicionarProdutoPosInstalacaoFalhaForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow, IIf(session.LogFileCreated, session.LogFile, Nothing)) With {.Location = Me.Location}
            DialogResult = DialogResult.Abort
        End If

        Me.Close()

    End Sub

    Private Sub session_ActionStarted(sender As Object, e As EventArgs)

        LabelControl2.Text = session.CurrentActionName & "..."

    End Sub

    Private Sub session_ProgressChanged(sender As Object, e As EventArgs)

        ProgressBar1.Maximum = session.ProgressTotal
        ' The value changes only for a position from 1 to Maximum. With a total of 100, a position
        ' of 0 or 150 leaves the bar as it was.
        If session.ProgressCurrentPosition > 0 AndAlso session.ProgressCurrentPosition <= ProgressBar1.Maximum Then ProgressBar1.Value = Math.Min(session.ProgressTotal, session.ProgressCurrentPosition)

    End Sub

    Private Sub InUIThread(action As Action)

        ' From another thread, Invoke runs the action on the UI thread and blocks until it
        ' finishes; on the UI thread the action runs directly.
        If Me.InvokeRequired Then
            Me.Invoke(action)
        Else
            action.Invoke()
        End If

    End Sub

    Private Sub InstalacaoBackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles InstalacaoBackgroundWorker.RunWorkerCompleted

        Try
            ' Exit code 0 is success and any other code is failure. If the process never started,
            ' reading ExitCode throws and the Catch shows the failure form.
            If ProcessoInstalador.ExitCode = 0 Then
                MainForm.AdicionarProdutos_InstalouSucessoForm = New AdicionarProdutoPosInstalacaoSucessoForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow) With {.Location = Me.Location}
                DialogResult = DialogResult.OK
            Else
                MainForm.AdicionarProdutos_InstalouFalhaForm = New AdicionarProdutoPosInstalacaoFalhaForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow) With {.Location = Me.Location}
                DialogResult = DialogResult.Abort
            End If
        Catch ex As Exception
            MainForm.AdicionarProdutos_InstalouFalhaForm = New AdicionarProdutoPosInstalacaoFalhaForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow) With {.Location = Me.Location}
            DialogResult = DialogResult.Abort
        End Try
        ProcessoInstalador.Dispose()

        ' Set before Close. The worker is no longer busy at this point, so FormClosing lets the
        ' close proceed.
        Complete = True
        Me.Close()

    End Sub

End Class
