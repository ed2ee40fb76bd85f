' Runs one prerequisite installer in a modal form and reports success as OK and failure as Abort.
' An .msi file is driven through a MyProductSetup session, whose progress, action and completion
' callbacks update the form on the UI thread. Any other file is started as a process on a
' background worker that waits for it to exit. Closing is held back until one of the completion
' handlers sets Complete, so the form stays open while an installation is still running.
Imports System.IO
Imports WixSharp.UI
Public Class RequisitosInstalacaoForm

    Private requisitoSelecionadoDataRow As DataRow
    Private _arquivoInstalacao As String
    ''' <summary>
    ''' Created on the worker thread and read afterwards by RunWorkerCompleted to get the exit code.
    ''' </summary>
    Private ProcessoInstalador As Process

    Private session As MyProductSetup
    ''' <summary>
    ''' Set only by the completion handlers just before they close the form, so FormClosing lets
    ''' that close through.
    ''' </summary>
    Private Complete As Boolean = False

    Public Sub New(requisitoSelecionado As DataRow, arquivoInstalacao As String)

        ' Essa chamada é necessária pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Icon = My.Resources.valvivex

        requisitoSelecionadoDataRow = requisitoSelecionado
        _arquivoInstalacao = arquivoInstalacao

    End Sub

    Private Sub RequisitosInstalacaoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Text = "VALVIVEX Instalador - Instalação do " & requisitoSelecionadoDataRow("Nome") & " " & requisitoSelecionadoDataRow("Versao")

    End Sub

    Private Sub InstalacaoBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles InstalacaoBackgroundWorker.DoWork

        ProcessoInstalador = New Process
        ProcessoInstalador.StartInfo.FileName = _arquivoInstalacao

        Try
            ProcessoInstalador.Start()
        Catch ex As Exception
            ' A start failure ends the work early; RunWorkerCompleted then gets an exception from
            ' ExitCode and reports Abort.
            Exit Sub
        End Try

        ProcessoInstalador.WaitForExit()

    End Sub

    Private Sub RequisitosInstalacaoForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If Not Complete Then

            ' With an MSI session the close is held back; if the session has already stopped,
            ' completion is run here, which sets Complete and closes again.
            If session IsNot Nothing Then
                e.Cancel = True

                If Not session.IsRunning Then
                    session_SetupComplete()
                End If

            End If

            If InstalacaoBackgroundWorker.IsBusy Then
                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub RequisitosInstalacaoForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Upper-casing makes the test case-insensitive, e.g. setup.msi gives .MSI.
        If Path.GetExtension(_arquivoInstalacao).ToUpper = ".MSI" Then

            'Instalador MSI

            LabelControl2.Text = "Iniciando a instalação..."
            ' The determinate bar takes the marquee's place because MSI sessions report numeric
            ' progress.
            ProgressBar1.Location = MarqueeProgressBarControl1.Location
            MarqueeProgressBarControl1.Hide()
            ProgressBar1.Show()

            session = New MyProductSetup(_arquivoInstalacao, False)
            ' Session callbacks go through InUIThread, so the handlers below may touch controls
            ' directly.
            session.InUiThread = AddressOf InUIThread
            AddHandler session.ProgressChanged, AddressOf session_ProgressChanged
            AddHandler session.ActionStarted, AddressOf session_ActionStarted
            AddHandler session.SetupComplete, AddressOf session_SetupComplete

            session.StartInstall(Nothing)

        Else

            'Qualquer outro instalador

            InstalacaoBackgroundWorker.RunWorkerAsync()

        End If

    End Sub

    Private Sub session_SetupComplete()

        ' An empty error status means the MSI finished without error.
        If String.IsNullOrEmpty(session.ErrorStatus) Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Abort
        End If

        Complete = True
        Me.Close()

    End Sub

    Private Sub session_ActionStarted(ByVal sender As Object, ByVal e As EventArgs)

        LabelControl2.Text = session.CurrentActionName & "..."

    End Sub

    Private Sub session_ProgressChanged(ByVal sender As Object, ByVal e As EventArgs)

        ProgressBar1.Maximum = session.ProgressTotal
        ' Positions outside 1..total are skipped so Value stays in range; with total 200, position
        ' 0 or 250 leaves the bar unchanged and 80 sets it to 80.
        If session.ProgressCurrentPosition > 0 AndAlso session.ProgressCurrentPosition <= ProgressBar1.Maximum Then
            ProgressBar1.Value = Math.Min(session.ProgressTotal, session.ProgressCurrentPosition)
        End If

    End Sub

    Private Sub InUIThread(ByVal action As Action)

        ' Invoke blocks the calling thread until the action has run on the UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(action)
        Else
            action.Invoke()
        End If

    End Sub

    Private Sub InstalacaoBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles InstalacaoBackgroundWorker.RunWorkerCompleted

        Try
            ' Only exit code 0 counts as success; reading ExitCode throws when the process never
            ' started, which the Catch turns into Abort.
            If ProcessoInstalador.ExitCode = 0 Then
                Me.DialogResult = DialogResult.OK
            Else
                Me.DialogResult = DialogResult.Abort
            End If
        Catch ex As Exception
            Me.DialogResult = DialogResult.Abort
        End Try
        ProcessoInstalador.Dispose()

        Complete = True
        Me.Close()

    End Sub

End Class
