' What the add-flow tests share: the main window's default instance, a user's click on a grid
' cell, a driver for the dialogs the forms open modally, and executable scripts as host programs.
Imports System.Reflection
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Friend Module AdicionarAjuda

    ''' <summary>The main window the forms reach as MainForm (its default instance).</summary>
    ReadOnly Property Janela As MainForm
        Get
            Return VelriVan.My.MyProject.Forms.MainForm
        End Get
    End Property

    ''' <summary>Drops the default instance, so the next test gets a fresh one.</summary>
    Sub FechaJanela()
        VelriVan.My.MyProject.Forms.MainForm = Nothing
    End Sub

    ''' <summary>The main window's table of installed products, as its Adicionar button hands it on.</summary>
    Function ProdutosInstalados() As DataTable
        Janela.CarregaProdutosInstalados()
        Return GetType(MainForm).GetField("produtosInstaladosDataTable", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Janela)
    End Function

    ''' <summary>The handle of the grid row whose field holds the value.</summary>
    Function Linha(view As GridView, campo As String, valor As String) As Integer
        For h = 0 To 100
            If view.GetRowCellValue(h, campo) Is Nothing Then Exit For
            If CStr(view.GetRowCellValue(h, campo)) = valor Then Return h
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A user's left click on a grid cell: the row takes the focus, then the grid handles the click
    ''' (a check box cell toggles through CellValueChanging, a button cell raises ButtonClick).
    ''' </summary>
    Sub ClicaCelula(view As GridView, linha As Integer, coluna As GridColumn)
        Dim grade = view.GridControl.Controls.OfType(Of DataGridView).Single()
        Dim indice = grade.Columns.Cast(Of DataGridViewColumn).Single(Function(c) c.Tag Is coluna).Index
        view.FocusedRowHandle = linha
        GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grade,
            {New DataGridViewCellMouseEventArgs(indice, linha, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
    End Sub

    ''' <summary>The editor the grid shows in a cell (as its CustomRowCellEdit handlers pick it).</summary>
    Function EditorDaCelula(view As GridView, linha As Integer, coluna As GridColumn) As Object
        Return GetType(GridView).GetMethod("GetCellEditor", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {linha, coluna, view.GetRowCellValue(linha, coluna)})
    End Function

    ''' <summary>Clicks a button once the current event is over, so a dialog it opens does not block the caller.</summary>
    Sub ClicaDepois(botao As Control)
        botao.BeginInvoke(New Action(Sub() CType(botao, Object).PerformClick()))
    End Sub

    ''' <summary>
    ''' For a Condutor: on a find-installer form (of a product or of a requisite) that found no
    ''' installer on this computer, chooses the download and clicks Continuar whenever it is enabled.
    ''' </summary>
    Sub BaixaEContinua(f As Form)
        Dim local, baixar As RadioButton, continuar As Control
        If TypeOf f Is AdicionarProdutoEncontrarInstaladorForm Then
            Dim busca = CType(f, AdicionarProdutoEncontrarInstaladorForm)
            local = busca.InstaladorLocalRadioButton : baixar = busca.FazerDownloadRadioButton : continuar = busca.NextSimpleButton
        ElseIf TypeOf f Is RequisitosEncontrarInstaladorForm Then
            Dim busca = CType(f, RequisitosEncontrarInstaladorForm)
            local = busca.InstaladorLocalRadioButton : baixar = busca.FazerDownloadRadioButton : continuar = busca.NextSimpleButton
        Else
            Return
        End If
        If local.Text.StartsWith("Não foi possível") Then
            If Not baixar.Checked Then baixar.PerformClick()
            If continuar.Enabled Then ClicaDepois(continuar)
        End If
    End Sub

    ''' <summary>An executable shell script (a host program given by the test).</summary>
    Function Script(caminho As String, corpo As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(caminho))
        File.WriteAllText(caminho, "#!/bin/sh" & vbLf & corpo & vbLf)
        Process.Start("chmod", "+x """ & caminho & """").WaitForExit()
        Return caminho
    End Function

    ''' <summary>A catalogue row of the table, found by product name (or by its UpgradeCode).</summary>
    Function Produto(nome As String) As DataRow
        Return Catalogo.catalogoDataSet.Tables("CatalogoProdutos").Select("Nome='" & nome & "'").Single()
    End Function

    Function UltimaVersao(produto As DataRow) As DataRow
        Return Catalogo.catalogoDataSet.Tables("VersoesProdutos").Select("UpgradeCode='" & produto("UpgradeCode") & "'", "DataHoraPublicacao DESC").First()
    End Function

    ''' <summary>
    ''' Acts on the program's dialogs while it lives: at each tick the action sees every visible
    ''' form. Actions must not block (use ClicaDepois), as a click may open a modal dialog. After a
    ''' minute it cancels the dialogs, so a stuck flow fails instead of hanging the run.
    ''' </summary>
    Friend Class Condutor
        Implements IDisposable

        Private ReadOnly acao As Action(Of Form)
        Private WithEvents relogio As New System.Windows.Forms.Timer With {.Interval = 150}
        Private ReadOnly limite As DateTime = DateTime.Now.AddMinutes(1)

        Sub New(acao As Action(Of Form))
            Me.acao = acao
            relogio.Start()
        End Sub

        Private Sub relogio_Tick(sender As Object, e As EventArgs) Handles relogio.Tick
            For Each forma In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList
                If DateTime.Now > limite Then forma.DialogResult = DialogResult.Cancel Else acao(forma)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            relogio.Dispose()
        End Sub
    End Class
End Module
