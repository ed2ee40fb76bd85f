''' <summary>
''' Shows a summary of a product update before the wizard continues, starting from a row that
''' describes the installed product. On load, the form uses that row's UpgradeCode to find the
''' matching row in the catalog's first table and the newest published row in its second table. It
''' then shows both names and versions. If the newest row is not installable, it warns the user and
''' closes. Next creates the following two wizard forms on MainForm with both rows and closes with
''' OK.
''' </summary>
Public Class AtualizarProdutoSumarioForm

    Private _produtoParaAtualizarDataRow As DataRow
    ''' <summary>
    ''' Newest catalog row found on load, or Nothing when the second table has no row with that
    ''' UpgradeCode.
    ''' </summary>
    Private _produtoAtualizadoDataRow As DataRow

    Public Sub New(ByVal produtoParaAtualizarDataRow As DataRow)
        InitializeComponent()
        Me.Icon = My.Resources.valvivex
        _produtoParaAtualizarDataRow = produtoParaAtualizarDataRow
    End Sub

    Private Sub AtualizarProdutoSumarioForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim produtoInstaladoDataRow As DataRow = Catalogo.catalogoDataSet.Tables(0).Rows.Find(_produtoParaAtualizarDataRow("UpgradeCode"))

        ' Single quotes are doubled so the value stays a valid filter literal, and the descending
        ' sort makes FirstOrDefault the latest publication.
        _produtoAtualizadoDataRow = (From c In Catalogo.catalogoDataSet.Tables(1).Select("UpgradeCode='" & produtoInstaladoDataRow("UpgradeCode").ToString.Replace("'", "''") & "'", "DataHoraPublicacao DESC")).FirstOrDefault
        Dim nomeProdutoInstalado As String = _produtoParaAtualizarDataRow("Nome")
        ' Drops the last four characters, so "Produto 5.7" becomes "Produto".
        If nomeProdutoInstalado.EndsWith(" 4.0") OrElse nomeProdutoInstalado.EndsWith(" 5.7") Then nomeProdutoInstalado = nomeProdutoInstalado.Substring(0, nomeProdutoInstalado.Length - 4)

        If Not _produtoAtualizadoDataRow Is Nothing Then
            If Catalogo.versaoInstalavel(_produtoAtualizadoDataRow) Then

                Dim nomeProdutoCatalogo As String = produtoInstaladoDataRow("Nome")
                If nomeProdutoCatalogo.EndsWith(" 4.0") OrElse nomeProdutoCatalogo.EndsWith(" 5.7") Then nomeProdutoCatalogo = nomeProdutoCatalogo.Substring(0, nomeProdutoCatalogo.Length - 4)

                VersaoInstaladaLabelControl.Text = nomeProdutoInstalado & " " & _produtoParaAtualizarDataRow("Versao")
                VersaoAtualizadaLabelControl.Text = nomeProdutoCatalogo & " " & _produtoAtualizadoDataRow("Versao")
                NextSimpleButton.Enabled = True
            Else
                MsgBox("Não será possível atualizar este produto. Contate a administração!", vbExclamation, "VALVIVEX Instalador")
                NextSimpleButton.Enabled = False
                Me.Close()
            End If
        End If

        ' This also runs after Close in the failure branch, and with no catalog row the ?( ) gives
        ' Nothing, so the title ends in "-> )".
        Me.Text = "VALVIVEX Instalador - Atualização do " & nomeProdutoInstalado & " (" & _produtoParaAtualizarDataRow("Versao") & " -> " & _produtoAtualizadoDataRow?("Versao") & ")"

    End Sub

    Private Sub NextSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NextSimpleButton.Click

        ' Both rows are handed on, and each new form opens at this form's position.
        MainForm.AtualizarProdutos_EncontrarForm = New AtualizarProdutoEncontrarInstaladorForm(_produtoParaAtualizarDataRow, _produtoAtualizadoDataRow) With {.Location = Me.Location}
        MainForm.AtualizarProdutos_RequisitosForm = New RequisitosGerenciamentoForm(RequisitosGerenciamentoForm.TipoInstalacao.Atualizacao, _produtoParaAtualizarDataRow, _produtoAtualizadoDataRow) With {.Location = Me.Location}

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

End Class
