''' <summary>
''' Shows the result of a successful update. Its title names the product, with a trailing " 4.0"
''' removed, alongside the new version from the updated row. The button only closes the form; of the
''' pre-update row, only its name is read.
''' </summary>
Public Class AtualizarProdutoPosAtualizacaoSucessoForm
    Private _produtoParaAtualizarDataRow As DataRow
    Private _produtoAtualizadoDataRow As DataRow

    Public Sub New(produtoParaAtualizarDataRow As DataRow, produtoAtualizadoDataRow As DataRow)
        InitializeComponent()
        Me.Icon = My.Resources.valvivex
        _produtoParaAtualizarDataRow = produtoParaAtualizarDataRow
        _produtoAtualizadoDataRow = produtoAtualizadoDataRow
    End Sub

    Private Sub AtualizarProdutoPosAtualizacaoSucessoForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim produto As String = _produtoParaAtualizarDataRow("Nome")

        If produto.EndsWith(" 4.0") Then produto = produto.Substring(0, produto.Length - 4)

        Me.Text = "VALVIVEX Instalador - Atualização do " & produto & " " & _produtoAtualizadoDataRow("Versao")
    End Sub

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        Me.Close()
    End Sub
End Class
