' Lets the user pick one catalogue product to install, and greys out and locks any product whose
' UpgradeCode already appears in the installed-products table given to the constructor. Loading
' copies the first catalogue table and adds three helper columns. Checking a row clears every
' other check, then looks up the product and its newest version in the shared catalogue and
' enables the next button only when that version is installable. The next button opens a dedicated
' dialog for the MySQL Server and XSD schemas products. For any other product it stores a new
' requirements form on the main form and closes with OK.
Imports DevExpress.XtraEditors

Public Class AdicionarProdutoPrincipalForm

    Private _produtosInstaladosDataTable As DataTable
    ''' <summary>
    ''' Holds a row of the shared catalogue table, found by UpgradeCode, not a row of the grid's
    ''' copy, and is set each time a row is checked.
    ''' </summary>
    Public produtoSelecionadoDataRow As DataRow
    Public versaoSelecionadaDataRow As DataRow

    Public Sub New(produtosInstaladosDataTable As DataTable)

        InitializeComponent()

        Me.Icon = My.Resources.valvivex

        _produtosInstaladosDataTable = produtosInstaladosDataTable

        AddHandler CatalogoProdutosGridView.CustomDrawCell, AddressOf CatalogoProdutosGridView_CustomDrawCell
    End Sub

    Private Sub AdicionarProdutoPrincipalForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Works on a copy, so the added columns and flags never change the shared table that the
        ' later Find lookups read.
        Dim catalogoDataTable As DataTable = Catalogo.catalogoDataSet.Tables(0).Copy

        catalogoDataTable.Columns.Add("Selecao", System.Type.GetType("System.Boolean"))
        catalogoDataTable.Columns.Add("JaInstalado", System.Type.GetType("System.Boolean"))
        catalogoDataTable.Columns.Add("Mostra", System.Type.GetType("System.Boolean"))

        For Each row As DataRow In catalogoDataTable.Rows

            ' Single quotes are doubled so the UpgradeCode stays a valid filter literal, e.g. ab'c
            ' becomes 'ab''c'.
            Dim encontrados() As DataRow = _produtosInstaladosDataTable.Select("UpgradeCode='" + row("UpgradeCode").ToString.Replace("'", "''") + "'")

            ' Hides the installer product itself, matched by exact name.
            If row("Nome") = "VALVIVEX Instalador" Then
                row("Mostra") = False
            Else
                row("Mostra") = True
            End If

            If encontrados.Count > 0 Then
                row("JaInstalado") = True
            Else
                row("JaInstalado") = False
            End If

        Next

        ' A row is listed only when Mostra is true and NaoAdicionavel is not true, so the
        ' catalogue table must have a NaoAdicionavel column.
        CatalogoProdutosGridView.ActiveFilterString = "Mostra=TRUE AND NaoAdicionavel<>TRUE"

        CatalogoProdutosGridControl.DataSource = catalogoDataTable

    End Sub

    ''' <summary>
    ''' Set while the check loop below runs, so that nested change events are ignored.
    ''' </summary>
    Private ResetandoGrid As Boolean = False

    Private Sub CatalogoProdutosGridView_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles CatalogoProdutosGridView.CellValueChanging

        If e.Column Is SelecaoGridColumn Then

            ' Any change event raised while the other rows are being cleared returns here at once
            ' instead of clearing again.
            If ResetandoGrid = True Then Exit Sub

            If e.Value = True Then
                ResetandoGrid = True
                ' Clears every row, including the one being checked, so at most one product stays
                ' selected.
                For Each row As DataRow In CType(CatalogoProdutosGridControl.DataSource, DataTable).Rows
                    row("Selecao") = False
                Next
                ResetandoGrid = False

                ' Find needs a primary key on the shared catalogue table, and it is searched with
                ' the row's UpgradeCode.
                produtoSelecionadoDataRow = Catalogo.catalogoDataSet.Tables(0).Rows.Find(CatalogoProdutosGridView.GetRowCellValue(e.RowHandle, "UpgradeCode"))
                ' Versions are sorted by publication date, newest first. If a product has none,
                ' this returns Nothing and the product cannot be installed.
                versaoSelecionadaDataRow = Catalogo.catalogoDataSet.Tables(1).Select("UpgradeCode='" + produtoSelecionadoDataRow("UpgradeCode").ToString.Replace("'", "''") + "'", "DataHoraPublicacao DESC").FirstOrDefault

                If versaoSelecionadaDataRow IsNot Nothing AndAlso Catalogo.versaoInstalavel(versaoSelecionadaDataRow) Then
                    LabelControl2.Text = "Ao continuar, você irá instalar o <b>" & produtoSelecionadoDataRow("Nome") & "</b> versão <b>" & versaoSelecionadaDataRow("Versao") & "</b>."
                    LabelControl2.Show()
                    NextSimpleButton.Enabled = True
                Else
                    LabelControl2.Text = "Não será possível instalar este produto. Contate a administração!"
                    LabelControl2.Show()
                    NextSimpleButton.Enabled = False
                End If

            Else
                ' Unchecking hides the message and disables next, but the two public rows keep
                ' their last values.
                LabelControl2.Hide()
                NextSimpleButton.Enabled = False
            End If

        End If

    End Sub

    Private Sub CatalogoProdutosGridView_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles CatalogoProdutosGridView.FocusedRowChanged
        ' The check box is editable only while a row that is not installed has focus, so an
        ' installed product cannot be selected.
        If CatalogoProdutosGridView.GetRowCellValue(e.FocusedRowHandle, "JaInstalado") Then
            SelecaoGridColumn.OptionsColumn.AllowEdit = False
        Else
            SelecaoGridColumn.OptionsColumn.AllowEdit = True
        End If
    End Sub

    Private Sub CatalogoProdutosGridView_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs)
        ' A product that is already installed is drawn greyed, as it cannot be checked.
        If CatalogoProdutosGridView.GetRowCellValue(e.RowHandle, "JaInstalado") Then
            e.Appearance.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click

        ' Next is enabled only after a successful check, so the selected product row is set here.
        Dim nomeProduto As String = produtoSelecionadoDataRow("Nome")

        ' Products are matched by name prefix, and the MySQL test comes first.
        If nomeProduto.StartsWith("MySQL Server") Then

            ' Clears any requirements form left from an earlier choice before the dedicated dialog
            ' runs modally.
            My.Forms.MainForm.AdicionarProdutos_RequisitosForm = Nothing

            Dim reqMySQLForm As New RequisitosGerenciamentoMySQLForm
            reqMySQLForm.Location = Me.Location

            reqMySQLForm.ShowDialog(Me)
            reqMySQLForm.Dispose()

        ElseIf nomeProduto.StartsWith("VALVIVEX Esquemas XSD") Then
            'Caso o produto selecionado seja o VALVIVEX Esquemas XSD, instalar automaticamente
            My.Forms.MainForm.AdicionarProdutos_RequisitosForm = Nothing

            Dim acoesGerenciamento As New RequisitosInstalacaoEsquemasXSD(produtoSelecionadoDataRow, versaoSelecionadaDataRow)
            acoesGerenciamento.Location = Me.Location

            acoesGerenciamento.ShowDialog(Me)
            acoesGerenciamento.Dispose()


        Else

            ' The requirements form is only built and positioned here. The OK result marks that
            ' there is a next step to continue with.
            My.Forms.MainForm.AdicionarProdutos_RequisitosForm = New RequisitosGerenciamentoForm(RequisitosGerenciamentoForm.TipoInstalacao.Instalacao, produtoSelecionadoDataRow, versaoSelecionadaDataRow)
            My.Forms.MainForm.AdicionarProdutos_RequisitosForm.Location = Me.Location

            Me.DialogResult = DialogResult.OK

        End If

        ' Reached in every branch, so this form always closes after next is pressed.
        Me.Close()

    End Sub

End Class
