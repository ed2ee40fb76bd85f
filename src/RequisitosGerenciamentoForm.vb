' Lists the requisites of a chosen product version in a grid, marks each one as installed, missing
' or installed in another version, and enables Continuar only when nothing counted as missing
' remains. When the form is shown it selects the version's requisites. With none, it closes at
' once with OK. Otherwise CarregamentoBackgroundWorker builds listaRequisitosDataTable from each
' requisite's newest published version, binds it to the grid and starts
' RequisitosBackgroundWorker, which checks the Windows registry. Both workers reach the bound grid
' and its rows only through the Invoke helpers below. The StatusAcoes value a row receives picks
' its action button, and a finished install or update runs the registry check again.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32

Public Class RequisitosGerenciamentoForm

    Dim produtoSelecionadoDataRow As DataRow
    Dim versaoSelecionadaDataRow As DataRow
    Dim requisitosVersaoDataRow() As DataRow
    ''' <summary>
    ''' Filled once by CarregamentoBackgroundWorker. After that, the registry check and the action
    ''' buttons only change values in its existing rows.
    ''' </summary>
    Dim listaRequisitosDataTable As DataTable = RetornaEstruturaTabelaListaRequisitos()

    ''' <summary>
    ''' Read only in NextSimpleButton_Click, where it decides whether the next installer form is
    ''' prepared for MainForm.
    ''' </summary>
    Private _tipoInstalacao As TipoInstalacao

    ''' <summary>
    ''' Both DataRows are kept for later use: the product row must have UpgradeCode and Nome, and
    ''' the version row must have ProductCode and Versao.
    ''' </summary>
    Public Sub New(ByVal tipoInstalacao As TipoInstalacao, ByVal produtoSelecionado As DataRow, ByVal versaoSelecionada As DataRow)
        ' Esta chamada é exigida pelo designer.
        InitializeComponent()

        Me.Icon = My.Resources.valvivex
        Me.produtoSelecionadoDataRow = produtoSelecionado
        Me.versaoSelecionadaDataRow = versaoSelecionada
        Me._tipoInstalacao = tipoInstalacao
    End Sub

    Private Sub RequisitosGerenciamentoForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Refresh()

        ' Requisites are matched on the product's UpgradeCode together with the version's
        ' ProductCode. Both values are joined into the filter text inside single quotes.
        requisitosVersaoDataRow = catalogoDataSet.Tables("RequisitosProdutos").Select("UpgradeCodeProduto='" & Me.produtoSelecionadoDataRow("UpgradeCode") & "' AND ProductCodeVersaoProduto='" & Me.versaoSelecionadaDataRow("ProductCode") & "'")

        Dim requisitosEncontrarInstaladorForm As AdicionarProdutoEncontrarInstaladorForm

        'Se não houver nenhum requisito
        If requisitosVersaoDataRow.Count = 0 Then
            ' With no requisites there is nothing to check, so the next installer form is handed
            ' to MainForm and this form closes with OK before the grid is ever filled. This path
            ' does not look at _tipoInstalacao, unlike NextSimpleButton_Click.
            requisitosEncontrarInstaladorForm = New AdicionarProdutoEncontrarInstaladorForm(Me.produtoSelecionadoDataRow, Me.versaoSelecionadaDataRow)
            requisitosEncontrarInstaladorForm.Location = Me.Location
            MainForm.AdicionarProdutos_EncontrarForm = requisitosEncontrarInstaladorForm

            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            ' Loading runs off the UI thread; the registry check is chained from the end of this
            ' worker, not started here.
            CarregamentoBackgroundWorker.RunWorkerAsync()
        End If

    End Sub

    ''' <summary>
    ''' Defines the in-memory table the grid binds to. Column names must match what the grid columns
    ''' and the other methods in this form read and write.
    ''' </summary>
    Private Function RetornaEstruturaTabelaListaRequisitos() As DataTable
        Dim tabela = New DataTable("ListaRequisitos")
        With tabela.Columns
            .Add("ImagemStatus", GetType(Image))
            ' 1 means the listed version is installed, 2 means not installed, and 3 means another
            ' version is installed. It stays DBNull until the registry check reaches the row, and
            ' CustomRowCellEdit maps it to a button.
            .Add("StatusAcoes", GetType(Int32))
            .Add("UpgradeCodeRequisito", GetType(String))
            .Add("ProductCodeRequisito", GetType(String))
            .Add("Nome", GetType(String))
            .Add("VersaoInstalada", GetType(String))
            .Add("Versao", GetType(String))
            .Add("MD5", GetType(String))
            .Add("LinkFTP", GetType(String))
            .Add("ArquivoInstalador", GetType(String))
            ' When True, having another version installed still counts as missing and keeps
            ' Continuar disabled.
            .Add("ForcaVersao", GetType(Boolean))
        End With

        Return tabela
    End Function

    Private Sub CarregamentoBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles CarregamentoBackgroundWorker.DoWork
        For Each requisitoProdutoDataRow In requisitosVersaoDataRow
            ' Rows.Find looks up the catalog entry by the primary key of CatalogoRequisitos, using
            ' the requisite's UpgradeCode.
            Dim requisitoCatalogoDataRow = catalogoDataSet.Tables("CatalogoRequisitos").Rows.Find(requisitoProdutoDataRow("UpgradeCodeRequisito"))
            ' Sorting by DataHoraPublicacao DESC and taking the first row picks the most recently
            ' published version; FirstOrDefault yields Nothing when the requisite has no versions.
            Dim requisitoVersoesDataRow = catalogoDataSet.Tables("VersoesRequisitos").Select("UpgradeCode='" & requisitoProdutoDataRow("UpgradeCodeRequisito") & "'", "DataHoraPublicacao DESC").FirstOrDefault

            ' The refresh icon marks a row whose registry check has not run yet.
            Dim imagem As Image = DevExpress.Images.ImageResourceCache.Default.GetImage("images/actions/refresh_16x16.png")

            ' A requisite with no published version is left out of the list, so it is never
            ' checked and cannot block Continuar.
            If Not requisitoVersoesDataRow Is Nothing Then
                Dim requisitoListadoDataRow As DataRow = listaRequisitosDataTable.NewRow
                requisitoListadoDataRow("ImagemStatus") = imagem
                requisitoListadoDataRow("UpgradeCodeRequisito") = requisitoProdutoDataRow("UpgradeCodeRequisito")
                requisitoListadoDataRow("ProductCodeRequisito") = requisitoVersoesDataRow("ProductCode")
                requisitoListadoDataRow("Nome") = requisitoCatalogoDataRow("Nome")
                requisitoListadoDataRow("Versao") = requisitoVersoesDataRow("Versao")
                requisitoListadoDataRow("MD5") = requisitoVersoesDataRow("MD5")
                requisitoListadoDataRow("LinkFTP") = requisitoVersoesDataRow("LinkFTP")
                requisitoListadoDataRow("ArquivoInstalador") = requisitoVersoesDataRow("ArquivoInstalador")
                requisitoListadoDataRow("ForcaVersao") = valorNulo(requisitoProdutoDataRow("ForcaVersao"), False)
                listaRequisitosDataTable.Rows.Add(requisitoListadoDataRow)
            End If
        Next

        ' Rows were added on the worker thread while the table was still unbound; binding then
        ' goes through Invoke on the UI thread.
        DefineDataSourceRequisitosGrid(listaRequisitosDataTable)
        RefreshGridView()

        ' Starting the second worker last guarantees that the table is complete and bound before
        ' any registry lookup changes its rows.
        RequisitosBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub RequisitosBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RequisitosBackgroundWorker.DoWork
        ' Counts requisites that block Continuar. It is a local, so each new run, including reruns
        ' after an install, starts from zero.
        Dim quantidadeFaltando As Integer = 0

        For Each requisitoListadoDataRow As DataRow In listaRequisitosDataTable.Rows
            ' A fresh list for each row, which RegistryHelper fills with the ProductCodes it finds
            ' installed for this UpgradeCode. If the list comes back empty, the row is left
            ' unchanged.
            Dim productCodeInstaladoList As List(Of Guid) = New List(Of Guid)
            If RegistryHelper.UpgradeCodeInstalado(Guid.Parse(requisitoListadoDataRow("UpgradeCodeRequisito").ToString), productCodeInstaladoList) Then
                ' Snapshot so that a later exact match can undo the counts added for the differing
                ' codes before it.
                Dim quantidadeFaltandoAntes As Integer = quantidadeFaltando
                'Iterando o registro WIN32 à procura da mesma versão do programa citado na lista instalada
                For Each productCodeInstalado As Guid In productCodeInstaladoList
                    'Se encontrou a mesma versão, atualiza a imagem, demarca como instalador e adiciona que a versão já está intalada
                    Dim imagemInstalado As Image = New Bitmap(DevExpress.Images.ImageResourceCache.Default.GetImage("images/actions/apply_16x16.png"))
                    ' Guid.ToString gives lowercase hex without braces, so it is uppercased and
                    ' wrapped in braces to compare with the stored ProductCode text.
                    If requisitoListadoDataRow("ProductCodeRequisito") = "{" & productCodeInstalado.ToString.ToUpper & "}" Then
                        AlterarRegistro(requisitoListadoDataRow, "ImagemStatus", imagemInstalado)
                        AlterarRegistro(requisitoListadoDataRow, "VersaoInstalada", requisitoListadoDataRow("Versao").ToString)
                        AlterarRegistro(requisitoListadoDataRow, "StatusAcoes", 1)
                        ' The differing codes counted before this one are not missing after all.
                        quantidadeFaltando = quantidadeFaltandoAntes
                        Exit For
                    Else
                        ' Each installed code that differs is counted once, but only when
                        ' ForcaVersao is set, so an older version of a non-forced requisite does
                        ' not block Continuar. A later match takes the count back. The count is
                        ' only ever compared against zero.
                        If CBool(requisitoListadoDataRow("ForcaVersao")) Then quantidadeFaltando += 1
                        'Se não encontrou e a mesma versão está intalada, busca a mesma imagem,
                        'ao qual, no canto inferior direito, tem uma estrela branca em um cículo laranja
                        Using G As Graphics = Graphics.FromImage(imagemInstalado)
                            ' The star is drawn at half its size in the bottom-right corner: a
                            ' 16x16 star becomes 8x8 at (8,8) on the 16x16 check icon.
                            Dim imagemEstrela As Image = DevExpress.Images.ImageResourceCache.Default.GetImage("images/support/feature_16x16.png")

                            Dim comprimentoEstrelaMetade As Integer = System.Convert.ToInt32(Math.Floor(imagemEstrela.Width / 2))
                            Dim alturaEstrelaMetade As Integer = System.Convert.ToInt32(Math.Floor(imagemEstrela.Height / 2))

                            G.CompositingQuality = CompositingQuality.HighQuality
                            G.InterpolationMode = InterpolationMode.HighQualityBicubic
                            G.PixelOffsetMode = PixelOffsetMode.HighQuality
                            G.SmoothingMode = SmoothingMode.AntiAlias
                            ' SourceOver blends the star's transparent pixels over the check icon
                            ' instead of replacing them.
                            G.CompositingMode = CompositingMode.SourceOver

                            G.DrawImage(imagemEstrela, imagemInstalado.Width - comprimentoEstrelaMetade, imagemInstalado.Height - alturaEstrelaMetade, comprimentoEstrelaMetade, alturaEstrelaMetade)
                        End Using

                        ' When several differing codes are installed, each pass overwrites the
                        ' image and VersaoInstalada, so the last one wins unless an exact match
                        ' comes later.
                        AlterarRegistro(requisitoListadoDataRow, "ImagemStatus", imagemInstalado)

                        Try
                            ' The version is read from DisplayVersion under the 32-bit view of the
                            ' HKLM Uninstall key named by the braced ProductCode. OpenSubKey
                            ' returns Nothing for a missing key, so the next call throws and lands
                            ' in the Catch.
                            Using localMachineRegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
                                Using uninstallRegistryKey As RegistryKey = localMachineRegistryKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")
                                    Using productCodeRegistryKey As RegistryKey = uninstallRegistryKey.OpenSubKey("{" & productCodeInstalado.ToString.ToUpper & "}")

                                        AlterarRegistro(requisitoListadoDataRow, "VersaoInstalada", productCodeRegistryKey.GetValue("DisplayVersion"))
                                    End Using
                                End Using
                            End Using
                        Catch ex As Exception
                            ' Any failure while reading shows "?" instead of stopping the check of
                            ' the remaining rows.
                            AlterarRegistro(requisitoListadoDataRow, "VersaoInstalada", "?")
                        End Try

                        AlterarRegistro(requisitoListadoDataRow, "StatusAcoes", 3)
                    End If
                Next
            Else
                ' No installed product has this UpgradeCode, so the row is always counted as
                ' missing, whatever its ForcaVersao value.
                Dim imagem As Image = DevExpress.Images.ImageResourceCache.Default.GetImage("images/actions/cancel_16x16.png")
                AlterarRegistro(requisitoListadoDataRow, "ImagemStatus", imagem)
                AlterarRegistro(requisitoListadoDataRow, "VersaoInstalada", "Nenhuma")
                AlterarRegistro(requisitoListadoDataRow, "StatusAcoes", 2)
                quantidadeFaltando += 1
            End If
            ' Refreshing after each row lets the user watch the icons change one by one.
            RefreshGridView()
        Next

        ' The button is only ever enabled here, never disabled, so a rerun that still finds
        ' missing requisites leaves its current state alone.
        If quantidadeFaltando = 0 Then LiberaBotaoContinuar()
    End Sub

    ''' <summary>
    ''' Called from the worker thread, it reposts itself onto the UI thread through Invoke, because
    ''' the button may only be touched there.
    ''' </summary>
    Private Sub LiberaBotaoContinuar()
        If Me.InvokeRequired Then
            Dim d As New SimplesDelegate(AddressOf LiberaBotaoContinuar)
            Me.Invoke(d)
        Else
            Me.NextSimpleButton.Enabled = True
        End If
    End Sub

    Private Delegate Sub SimplesDelegate()

    ''' <summary>
    ''' Public, and safe to call from either thread, because it marshals itself onto the UI thread
    ''' the same way.
    ''' </summary>
    Public Sub RefreshGridView()
        If Me.InvokeRequired Then
            Dim d As New SimplesDelegate(AddressOf RefreshGridView)
            Me.Invoke(d)
        Else
            Me.RequisitosGridView.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' The rows belong to a table bound to the grid, so every write is made on the UI thread.
    ''' Invoke waits until the write finishes, which keeps the worker's writes in order.
    ''' </summary>
    Private Sub AlterarRegistro(requisitoDataRow As DataRow, campo As String, valor As Object)
        If Me.InvokeRequired Then
            Dim d As New AlterarRegistroDelegate(AddressOf AlterarRegistro)
            Me.Invoke(d, New Object() {requisitoDataRow, campo, valor})
        Else
            requisitoDataRow(campo) = valor
        End If
    End Sub

    Private Delegate Sub AlterarRegistroDelegate(requisitoDataRow As DataRow, campo As String, valor As Object)

    ''' <summary>
    ''' When called through Invoke, the table travels inside the argument array, so the ByRef
    ''' parameter never reassigns the caller's variable.
    ''' </summary>
    Private Sub DefineDataSourceRequisitosGrid(ByRef listaRequisitosDataTable As DataTable)
        If Me.InvokeRequired Then
            Dim d As New DefineDataSourceRequisitosGridDelegate(AddressOf DefineDataSourceRequisitosGrid)
            Me.Invoke(d, New Object() {listaRequisitosDataTable})
        Else
            Me.RequisitosGridControl.DataSource = listaRequisitosDataTable
        End If
    End Sub

    Private Delegate Sub DefineDataSourceRequisitosGridDelegate(ByRef listaRequisitosDataTable As DataTable)

    ''' <summary>
    ''' Runs for rows with StatusAcoes 2: the user picks an installer file, the install form runs
    ''' with it, and then the registry check runs again.
    ''' </summary>
    Private Sub AcoesInstalarRepositoryItemButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles AcoesInstalarRepositoryItemButtonEdit.ButtonClick
        Dim requisitoListadoDataRow As DataRow = Me.RequisitosGridView.GetFocusedDataRow

        Using requisitosEncontrarInstaladorForm As New RequisitosEncontrarInstaladorForm(requisitoListadoDataRow)
            requisitosEncontrarInstaladorForm.Location = Me.Location
            If requisitosEncontrarInstaladorForm.ShowDialog(Me) = DialogResult.OK Then
                Using requisitosInstalacaoForm As New RequisitosInstalacaoForm(requisitoListadoDataRow, requisitosEncontrarInstaladorForm.ArquivoInstalacao)
                    requisitosInstalacaoForm.Location = Me.Location
                    ' The DialogResult is converted to Boolean here, so any result other than None
                    ' counts as true and starts the recheck.
                    If requisitosInstalacaoForm.ShowDialog(Me) Then
                        'Força a atualização da grid e tabela, controlada internamente
                        Me.RequisitosGridView.FocusedRowHandle = DevExpress.XtraGrid.GridControl.InvalidRowHandle
                        Me.RequisitosBackgroundWorker.RunWorkerAsync()
                    End If
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' A trailing " 4.0" or " 5.7" is four characters and is cut off, so "MySQL Server 5.7" becomes
    ''' "MySQL Server" and takes the MySQL path.
    ''' </summary>
    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        Dim nomeProdutoSelecionado = CStr(produtoSelecionadoDataRow("Nome"))

        If nomeProdutoSelecionado.EndsWith(" 4.0") OrElse nomeProdutoSelecionado.EndsWith(" 5.7") Then
            nomeProdutoSelecionado = nomeProdutoSelecionado.Substring(0, nomeProdutoSelecionado.Length - 4)
        End If

        ' The MySQL path runs its own dialog and then closes this form with Cancel whatever that
        ' dialog returned, after MainForm reloads its installed products.
        If nomeProdutoSelecionado = "MySQL Server" Then
            Using adicionarProdutoMySQLForm As New AdicionarProdutoMySQLForm
                adicionarProdutoMySQLForm.Location = Me.Location
                adicionarProdutoMySQLForm.ShowDialog(Me)
                Me.DialogResult = DialogResult.Cancel
                MainForm.CarregaProdutosInstalados()
                Me.Close()
            End Using
        Else
            ' Only Instalacao prepares the next installer form for MainForm. Atualizacao closes
            ' with OK without preparing one.
            Select Case Me._tipoInstalacao

                Case TipoInstalacao.Instalacao
                    Dim requisitosEncontrarInstaladorForm As AdicionarProdutoEncontrarInstaladorForm
                    requisitosEncontrarInstaladorForm = New AdicionarProdutoEncontrarInstaladorForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow)
                    requisitosEncontrarInstaladorForm.Location = Me.Location
                    MainForm.AdicionarProdutos_EncontrarForm = requisitosEncontrarInstaladorForm

            End Select

            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The same suffix is stripped for the window title because the version column already supplies
    ''' the version.
    ''' </summary>
    Private Sub RequisitosGerenciamentoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nomeProdutoSelecionado = CStr(produtoSelecionadoDataRow("Nome"))

        If nomeProdutoSelecionado.EndsWith(" 4.0") OrElse nomeProdutoSelecionado.EndsWith(" 5.7") Then
            nomeProdutoSelecionado = nomeProdutoSelecionado.Substring(0, nomeProdutoSelecionado.Length - 4)
        End If

        Me.Text = "VALVIVEX Instalador - Requisitos do " & nomeProdutoSelecionado & " " & versaoSelecionadaDataRow("Versao")
    End Sub

    Private Sub RequisitosGridView_CustomRowCellEdit(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles RequisitosGridView.CustomRowCellEdit
        ' DBNull means the row is still waiting for its check, so the column's default editor
        ' stays in place.
        If e.Column Is Me.AcoesGridColumn AndAlso e.CellValue IsNot DBNull.Value Then
            ' Status 2 shows the install button, 3 the update button, and every other value, which
            ' in this form means 1, the disabled button.
            Select Case CType(e.CellValue, Int32)
                Case 2
                    e.RepositoryItem = Me.AcoesInstalarRepositoryItemButtonEdit
                Case 3
                    e.RepositoryItem = Me.AcoesAtualizarRepositoryItemButtonEdit
                Case Else
                    e.RepositoryItem = Me.AcoesDesativadoRepositoryItemButtonEdit
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Runs for rows with StatusAcoes 3 and follows the same flow as the install button, including
    ''' the recheck on any result other than None.
    ''' </summary>
    Private Sub AcoesAtualizarRepositoryItemButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles AcoesAtualizarRepositoryItemButtonEdit.ButtonClick
        Dim requisitoListadoDataRow As DataRow = Me.RequisitosGridView.GetFocusedDataRow

        Using requisitosEncontrarInstaladorForm As New RequisitosEncontrarInstaladorForm(requisitoListadoDataRow)
            requisitosEncontrarInstaladorForm.Location = Me.Location
            If requisitosEncontrarInstaladorForm.ShowDialog(Me) = DialogResult.OK Then
                Using requisitosInstalacaoForm As New RequisitosInstalacaoForm(requisitoListadoDataRow, requisitosEncontrarInstaladorForm.ArquivoInstalacao)
                    requisitosInstalacaoForm.Location = Me.Location
                    If requisitosInstalacaoForm.ShowDialog(Me) Then
                        'Força a atualização da grid e tabela, controlada internamente
                        Me.RequisitosGridView.FocusedRowHandle = DevExpress.XtraGrid.GridControl.InvalidRowHandle
                        Me.RequisitosBackgroundWorker.RunWorkerAsync()
                    End If
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Chosen by the caller of the constructor; only NextSimpleButton_Click reads it.
    ''' </summary>
    Public Enum TipoInstalacao

        Instalacao

        ''' <summary>
        ''' Quando atualiza e remove versões
        ''' </summary>
        Atualizacao

    End Enum

End Class
