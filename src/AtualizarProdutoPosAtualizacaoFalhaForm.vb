''' <summary>
''' A form that reports a product update, taking the product row before the update, the updated
''' product row and an optional log file path. SimpleButton1 is shown only when a log path is
''' passed, and in Visual Basic an empty string also equals Nothing, so an empty path counts as no
''' log. On load, the title is built from the first row's Nome, with a trailing " 4.0" removed, and
''' the Versao of both rows; for example, Nome "X 4.0" with versions 1.2 and 1.3 gives "VALVIVEX
''' Instalador - Atualização do X (1.2 -&gt; 1.3)". NextSimpleButton only closes the form, and
''' SimpleButton1 opens the log through Process.Start, showing the error message if that throws.
''' </summary>
Public Class AtualizarProdutoPosAtualizacaoFalhaForm

    Private _produtoParaAtualizarDataRow, _produtoAtualizadoDataRow As DataRow
    Private _logFile As String = Nothing

    Public Sub New(ByVal produtoParaAtualizarDataRow As DataRow, ByVal produtoAtualizadoDataRow As DataRow, Optional ByVal logFile As String = Nothing)
        ' This call is required by the designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = My.Resources.valvivex
        _produtoParaAtualizarDataRow = produtoParaAtualizarDataRow
        _produtoAtualizadoDataRow = produtoAtualizadoDataRow

        If logFile <> Nothing Then
            _logFile = logFile
            SimpleButton1.Show()
        End If
    End Sub

    Private Sub AtualizarProdutoPosAtualizacaoFalhaForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim _nomeProdutoParaAtualizar As String = _produtoParaAtualizarDataRow.Item("Nome")

        If _nomeProdutoParaAtualizar.EndsWith(" 4.0") Then
            _nomeProdutoParaAtualizar = _nomeProdutoParaAtualizar.Substring(0, _nomeProdutoParaAtualizar.Length - 4)
        End If

        Me.Text = "VALVIVEX Instalador - Atualização do " & _nomeProdutoParaAtualizar & " (" & _produtoParaAtualizarDataRow.Item("Versao") & " -> " & _produtoAtualizadoDataRow.Item("Versao") & ")"


    End Sub

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        Me.Close()
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Try
            Process.Start(_logFile)
        Catch ex As Exception
            MsgBox("Não foi possível abrir o log da instalação." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
        End Try
    End Sub

End Class
