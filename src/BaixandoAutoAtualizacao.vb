Imports System.ComponentModel
Imports System.Net
Imports System.Net.Cache
Imports VelriVan.Geral

''' <summary>
''' Downloads a file to a local path as soon as the form loads, checks it against an expected MD5
''' hash, and on a match starts it and closes.
''' </summary>
Public Class BaixandoAutoAtualizacao
    Private _URLDownload As String
    Private _arquivoDestino As String
    Private _MD5 As String
    ''' <summary>
    ''' The no-cache policy makes each attempt, retries included, fetch from the server rather than
    ''' from a cached copy.
    ''' </summary>
    Private WithEvents WebClient As New WebClient() With {
        .CachePolicy = New RequestCachePolicy(RequestCacheLevel.NoCacheNoStore)
    }
    Private lastUpdate As Date
    ''' <summary>
    ''' A value of 0 means no speed sample has been taken yet for the current attempt.
    ''' </summary>
    Private lastBytes As Long = 0
    ''' <summary>
    ''' Stays False unless the hash matched, so callers read BaixouComSucesso after the form closes
    ''' to know whether the installer was started.
    ''' </summary>
    Private _baixouComSucesso As Boolean

#Region "Propriedades"

    Public ReadOnly Property BaixouComSucesso() As Boolean
        Get
            Return _baixouComSucesso
        End Get
    End Property

#End Region

    Public Sub New(ByVal URLDownload As String, ByVal arquivoDestino As String, ByVal MD5 As String)
        ' This call is required by the designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = My.Resources.valvivex
        _URLDownload = URLDownload
        _arquivoDestino = arquivoDestino
        _MD5 = MD5
    End Sub

    Private Sub BaixandoAutoAtualizacao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The download begins only when the form loads, so the form must be shown for anything to
        ' happen.
        WebClient.DownloadFileAsync(New Uri(_URLDownload), _arquivoDestino)
    End Sub


    Private Sub WebClient_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) Handles WebClient.DownloadFileCompleted
        If e.Cancelled = True Then
            ' Download Cancelled
            InfoLabelControl.Text = "Download cancelado."
            DLSpeedLabelControl.Text = ""
        ElseIf e.Error IsNot Nothing Then
            ' Download failed: the caller says the update was not made.
            Me.Close()
        Else
            ' Download Completed
            InfoLabelControl.Text = "Download concluído. Verificando a integridade..."
            DLSpeedLabelControl.Text = ""
            Dim md5Baixado As String = retornaMD5Arquivo(_arquivoDestino)
            ' The hashes are compared as plain strings, so the expected MD5 must use the same
            ' format and letter case that retornaMD5Arquivo returns.
            If md5Baixado = _MD5 Then
                _baixouComSucesso = True
                InfoLabelControl.Text = "Abrindo o instalador..."
                Process.Start(_arquivoDestino)
                Me.Close()
            Else
                If MsgBox("A validação de integridade da atualização falhou." & Environment.NewLine & "Deseja tentar novamente?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "VALVIVEX Instalador") = MsgBoxResult.Yes Then
                    ' Resetting this makes the first progress event of the retry record a fresh
                    ' baseline instead of measuring against the old attempt.
                    lastBytes = 0
                    WebClient.DownloadFileAsync(New Uri(_URLDownload), _arquivoDestino)
                Else
                    _baixouComSucesso = False
                    Me.Close()
                End If
            End If

        End If
    End Sub

    Private Sub BaixandoAutoAtualizacao_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a running download triggers the prompt. Answering No sets e.Cancel, which keeps the
        ' form open and lets the download continue.
        If WebClient.IsBusy Then
            If MsgBox("Deseja mesmo cancelar o download da atualização?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "VALVIVEX Instalador") = MsgBoxResult.Yes Then
                WebClient.CancelAsync()
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub WebClient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles WebClient.DownloadProgressChanged
        InfoProgressBarControl.EditValue = e.ProgressPercentage
        ' The first event only records a baseline of time and bytes.
        If lastBytes = 0 Then
            lastUpdate = Now
            lastBytes = e.BytesReceived
        Else
            Dim agora As DateTime = Now
            Dim ts As TimeSpan = agora.Subtract(lastUpdate)
            ' Speed is refreshed at most about once per second. For example, 3,000,000 bytes
            ' received over 1.5 s gives 2,000,000 bytes per second.
            If ts.TotalSeconds >= 1 Then
                Dim downloadSpeed = (e.BytesReceived - lastBytes) / ts.TotalSeconds
                lastBytes = e.BytesReceived
                lastUpdate = agora

                DLSpeedLabelControl.Text = Geral.PegaBytesLegivel(downloadSpeed) & "/s"
            End If
        End If
    End Sub

End Class
