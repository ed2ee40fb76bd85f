' What the add-flow tests share: the main window's default instance, a user's click on a grid
' cell, a driver for the dialogs the forms open modally, and executable scripts as host programs.
Imports System.Reflection
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Friend Module AdicionarAjuda

    ''' <summary>
    ''' A fresh data folder with the server's catalogue loaded, and no registry key that an earlier
    ''' test removed still seen.
    ''' </summary>
    Function NovoInicio() As String
        Dim pasta = NovaPastaComum()
        CarregaCatalogoDoServidor()
        EsqueceChavesApagadas()
        Return pasta
    End Function

    ''' <summary>
    ''' Mono's registry keeps each key it opened in memory, under the name it was opened by; as
    ''' RegistryHelper opens upgrade codes with a trailing backslash, deleting the key does not drop
    ''' that entry, and a product a test removed stays installed for the rest of the run. Drops the
    ''' entries of keys no longer on disk.
    ''' </summary>
    Sub EsqueceChavesApagadas()
        Dim tipo = GetType(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler")
        Dim cache = CType(tipo.GetField("dir_to_handler", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Hashtable)
        SyncLock tipo
            For Each pasta In cache.Keys.Cast(Of String).Where(Function(d) Not Directory.Exists(d)).ToList
                cache.Remove(pasta)
            Next
        End SyncLock
    End Sub

    ''' <summary>Registry keys of a test, removed on Dispose and forgotten by Mono's registry too.</summary>
    Friend Class RegistroLimpo
        Inherits Registro
        Implements IDisposable

        Public Shadows Sub Dispose() Implements IDisposable.Dispose
            MyBase.Dispose()
            EsqueceChavesApagadas()
        End Sub
    End Class

    ''' <summary>The main window the forms reach as MainForm (its default instance).</summary>
    ReadOnly Property Janela As MainForm
        Get
            Return VelriVan.My.MyProject.Forms.MainForm
        End Get
    End Property

    ''' <summary>
    ''' Leaves the program as a new start finds it: no main window (the next test gets a fresh one)
    ''' and no catalogue in memory.
    ''' </summary>
    Sub FechaJanela()
        VelriVan.My.MyProject.Forms.MainForm = Nothing
        Catalogo.catalogoDataSet.Clear()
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
        Return Executavel(caminho, Text.Encoding.UTF8.GetBytes("#!/bin/sh" & vbLf & corpo & vbLf))
    End Function

    Function Executavel(caminho As String, conteudo As Byte()) As String
        Directory.CreateDirectory(Path.GetDirectoryName(caminho))
        File.WriteAllBytes(caminho, conteudo)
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
