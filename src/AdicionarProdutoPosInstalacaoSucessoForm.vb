''' <summary>
''' Success window for a product installation: it stores the product and version rows given to its
''' constructor, builds the window title from them on load, and closes when the next button is
''' clicked.
''' </summary>
Public Class AdicionarProdutoPosInstalacaoSucessoForm


    Private produtoSelecionadoDataRow As DataRow
    Private versaoSelecionadaDataRow As DataRow


    Public Sub New(produtoSelecionado As DataRow, versaoSelecionada As DataRow)
        InitializeComponent()
        Icon = My.Resources.valvivex

        produtoSelecionadoDataRow = produtoSelecionado
        versaoSelecionadaDataRow = versaoSelecionada
    End Sub


    Private Sub AdicionarProdutoPosInstalacaoSucessoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nomeProduto As String = CStr(produtoSelecionadoDataRow.Item("Nome"))

        ' Removes a trailing " 4.0", which is four characters including the space, so a name like
        ' "X 4.0" becomes "X" before the selected version is appended.
        If nomeProduto.EndsWith(" 4.0") Then
            nomeProduto = nomeProduto.Substring(0, nomeProduto.Length - 4)
        End If

        Me.Text = "VALVIVEX Instalador - Instalação do " & nomeProduto & " " & versaoSelecionadaDataRow("Versao")
    End Sub


    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        Me.Close()
    End Sub

End Class
