' Shows the prerequisite check for the database server: a DataTable bound to a DevExpress grid
' holds one row for the installer, whose latest version, link and hash come from a downloaded
' manifest zip and whose installed version comes from the registry. Shown starts
' CarregamentoBackgroundWorker, which resets the table, fills the row from UpdateInformation.xml,
' then starts RequisitosBackgroundWorker to compare versions and set StatusAcoes. Both workers
' touch the grid and the shared table only through the InvokeRequired helpers, which marshal each
' change to the UI thread. StatusAcoes picks the button shown per row, and the continue button is
' enabled only when no row counted as missing.
Imports DevExpress.Images
Imports DevExpress.Utils
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Net
Imports System.IO
Imports Ionic.Zip
Imports System.Xml
Public Class RequisitosGerenciamentoMySQLForm
    ''' <summary>
    ''' Shared by both workers and the grid; it is created once by the field initializer, so
    ''' clearing it in LimpaRequisitos keeps the same columns and the same object, which is bound
    ''' again later.
    ''' </summary>
    Private listaRequisitosDataTable As DataTable = RetornaEstruturaTabelaListaRequisitos()
    Public Enum TipoInstalacao
        Instalacao
        Atualizacao
    End Enum

    Private _tipoInstalacao As TipoInstalacao
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = My.Resources.valvivex
    End Sub

    ''' <summary>
    ''' Starts the load pipeline once the form is visible; that worker chains into
    ''' RequisitosBackgroundWorker itself, so nothing else is needed to start the first check.
    ''' </summary>
    Private Sub RequisitosGerenciamentoMySQLForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CarregamentoBackgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Builds the empty schema for the grid: StatusAcoes holds 1, 2 or 3 as set by
    ''' RequisitosBackgroundWorker and read by CustomRowCellEdit, and MD5 is left DBNull because the
    ''' manifest only supplies a SHA1 hash.
    ''' </summary>
    Private Function RetornaEstruturaTabelaListaRequisitos() As DataTable
        Dim tabela As New DataTable("ListaRequisitos")

        With tabela
            .Columns.Add("ImagemStatus", GetType(Image))
            .Columns.Add("StatusAcoes", GetType(Integer))
            .Columns.Add("UpgradeCodeRequisito", GetType(String))
            .Columns.Add("ProductCodeRequisito", GetType(String))

            .Columns.Add("Nome", GetType(String))
            .Columns.Add("VersaoInstalada", GetType(String))
            .Columns.Add("Versao", GetType(String))
            .Columns.Add("MD5", GetType(String))
            .Columns.Add("LinkFTP", GetType(String))
            .Columns.Add("ArquivoInstalador", GetType(String))
            .Columns.Add("SHA1", GetType(String))

        End With

        Return tabela
    End Function

    ''' <summary>
    ''' Runs on a worker thread, so every change to the table or grid goes through the Invoke
    ''' helpers. The row is added and bound before the download so the grid shows the pending icon
    ''' while the manifest is fetched.
    ''' </summary>
    Private Sub CarregamentoBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CarregamentoBackgroundWorker.DoWork
        LimpaRequisitos()

        Dim imagePendente As Image = ImageResourceCache.Default.GetImage("images/actions/refresh_16x16.png")

        Dim requisitoMySQLInstaller As DataRow = listaRequisitosDataTable.NewRow

        requisitoMySQLInstaller("ImagemStatus") = imagePendente
        ' RequisitosBackgroundWorker passes this text through Guid.Parse, so it must stay a valid
        ' GUID string.
        requisitoMySQLInstaller("UpgradeCodeRequisito") = "{18B94B70-06F1-4AC0-B308-37280DB868C2}"
        requisitoMySQLInstaller("Nome") = "MySQL Installer"

        listaRequisitosDataTable.Rows.Add(requisitoMySQLInstaller)

        ' Binds only if nothing is bound yet; LimpaRequisitos set DataSource to Nothing, so each
        ' run binds the same table again.
        DefineDataSourceRequisitosGrid(listaRequisitosDataTable)

        RefreshGridView()
        'Efetua o download do manifest.zip
        Try
            If Not Directory.Exists(Geral.pastaComum & "Downloads") Then
                Directory.CreateDirectory(Geral.pastaComum & "Downloads")
            End If

            ' The download blocks this worker thread; an unreachable host or write error drops to
            ' the Catch, leaving Versao, LinkFTP and the hash empty.
            Using client As New WebClient()
                client.DownloadFile("https://cdn.mysql.com/windows/installer/manifest.zip", Geral.pastaComum & "Downloads\MySQLmanifest.zip")
            End Using

            Using zip As ZipFile = New ZipFile(Geral.pastaComum & "Downloads\MySQLmanifest.zip")
                ' Only UpdateInformation.xml is extracted; if the zip lacks it, FirstOrDefault
                ' yields Nothing and the Extract call throws, ending in the same message box.
                zip.Entries.FirstOrDefault(Function(x) x.FileName = "UpdateInformation.xml").Extract(Geral.pastaComum & "Downloads", ExtractExistingFileAction.OverwriteSilently)

                Dim arquivoXML As XmlDocument = New XmlDocument()
                ' With no resolver the loader does not fetch external resources, such as a DTD
                ' referenced by the file.
                arquivoXML.XmlResolver = Nothing
                arquivoXML.Load(Geral.pastaComum & "Downloads\UpdateInformation.xml")

                ' SelectSingleNode looks for these names as direct children of the root element; a
                ' missing node returns Nothing and InnerText then throws into the Catch.
                Dim versao As String = arquivoXML.DocumentElement.SelectSingleNode("Version").InnerText
                Dim link As String = arquivoXML.DocumentElement.SelectSingleNode("CommunityURL").InnerText
                Dim hash As String = arquivoXML.DocumentElement.SelectSingleNode("CommunityHash").InnerText

                ' The installer file name is the last path segment of the link, so a link ending
                ' in /x/setup.msi gives setup.msi.
                Dim nomeArquivo As String = Path.GetFileName(link)

                AlterarRegistro(requisitoMySQLInstaller, "Versao", versao)
                AlterarRegistro(requisitoMySQLInstaller, "LinkFTP", link)
                AlterarRegistro(requisitoMySQLInstaller, "MD5", DBNull.Value)
                AlterarRegistro(requisitoMySQLInstaller, "SHA1", hash)
                AlterarRegistro(requisitoMySQLInstaller, "ArquivoInstalador", nomeArquivo)
            End Using

        Catch ex As Exception
            ' Failure is only reported; the row keeps its pending values and the registry check
            ' below still runs, comparing against an empty Versao.
            MsgBox("Não foi possível obter a versão atual do MySQL Installer." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
        Finally
            ' Each delete has its own empty Try so that a failure on the XML, such as a locked
            ' file, does not skip deleting the zip.
            Try
                File.Delete(Geral.pastaComum & "Downloads\UpdateInformation.xml")
            Catch

            End Try

            Try
                File.Delete(Geral.pastaComum & "Downloads\MySQLmanifest.zip")
            Catch

            End Try

        End Try

        ' Refreshes so the manifest values just written are visible before the registry check
        ' begins.
        RefreshGridView()

        ' Started from inside this DoWork, so on this path the registry check always follows a
        ' finished manifest step.
        RequisitosBackgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Sets StatusAcoes per row: 2 with the cancel icon when not installed, 1 with the apply icon
    ''' when the registry version equals Versao, 3 with an overlaid icon when another version is
    ''' installed. contagemVerificacao counts only rows that are not installed, so a version
    ''' mismatch still lets the continue button be enabled.
    ''' </summary>
    Private Sub RequisitosBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles RequisitosBackgroundWorker.DoWork
        'Efetua a verificação dos requisitos
        Dim contagemVerificacao As Integer = 0

        For Each requisitoDataRow As DataRow In listaRequisitosDataTable.Rows
            ' A fresh list per row, so product codes found for one requirement are not carried
            ' into the next.
            Dim productCodesInstalados As List(Of Guid) = New List(Of Guid)

            ' True from the helper with an empty list is treated the same as the False branch
            ' further down.
            If Geral.RegistryHelper.UpgradeCodeInstalado(Guid.Parse(requisitoDataRow("UpgradeCodeRequisito").ToString), productCodesInstalados) Then
                If productCodesInstalados.Count = 0 Then 'Requisito não instalado
                    Dim imageCancelado As Image = ImageResourceCache.Default.GetImage("images/actions/cancel_16x16.png")

                    AlterarRegistro(requisitoDataRow, "ImagemStatus", imageCancelado)
                    AlterarRegistro(requisitoDataRow, "VersaoInstalada", "Nenhuma")
                    AlterarRegistro(requisitoDataRow, "StatusAcoes", 2)

                    contagemVerificacao += 1
                    RefreshGridView()
                    Continue For
                End If

                ' Only the first product code found is used to read the installed version.
                Dim ProductCodeRequisito As Guid = productCodesInstalados.First

                ' Stays "?" if the key or value cannot be read; then it cannot equal Versao and
                ' the row is marked 3.
                Dim versao As String = "?"

                Try
                    ' The 32-bit registry view is opened explicitly, so on 64-bit Windows this
                    ' reads the WOW6432Node uninstall entries.
                    Using BaseKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
                        ' Guid.ToString gives the bare lowercase form, so braces are added and it
                        ' is uppercased to match the key name; if either subkey is missing,
                        ' OpenSubKey returns Nothing and the next call throws into the empty
                        ' Catch.
                        Using RegistroKey As Microsoft.Win32.RegistryKey = BaseKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall").OpenSubKey("{" & ProductCodeRequisito.ToString.ToUpper & "}")
                            versao = RegistroKey.GetValue("DisplayVersion")
                        End Using
                    End Using
                Catch

                End Try

                AlterarRegistro(requisitoDataRow, "VersaoInstalada", versao)

                ' A new Bitmap copy is made so the overlay below draws on this copy and not on the
                ' image returned by the cache.
                Dim imagemInstalado As Image = New Bitmap(ImageResourceCache.Default.GetImage("images/actions/apply_16x16.png"))

                ' Exact string comparison: a manifest "1.2" and a registry "1.2.0" count as
                ' different and lead to status 3.
                If Geral.valorNulo(requisitoDataRow("Versao"), "") = versao Then
                    AlterarRegistro(requisitoDataRow, "ImagemStatus", imagemInstalado)
                    AlterarRegistro(requisitoDataRow, "StatusAcoes", 1)
                    ' Ends the loop at the first up-to-date row, which also skips the
                    ' RefreshGridView at the end of the loop body.
                    Exit For
                Else
                    ' Overlays the feature icon on the bottom-right quarter. For 16x16 icons,
                    ' both halves are 8, so an 8x8 copy is drawn at (8, 8).
                    Using gD As Graphics = Graphics.FromImage(imagemInstalado)

                        Dim imagemEstrela As Image = ImageResourceCache.Default.GetImage("images/support/feature_16x16.png")

                        ' Floor keeps odd sizes inside the icon: a 15-pixel width gives 7.5,
                        ' floored to 7.
                        Dim comprimentoEstrelaMetade As Integer = Math.Floor(imagemEstrela.Width / 2)
                        Dim alturaEstrelaMetade As Integer = Math.Floor(imagemEstrela.Height / 2)

                        gD.CompositingQuality = CompositingQuality.HighQuality
                        gD.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        gD.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                        gD.SmoothingMode = SmoothingMode.AntiAlias
                        gD.CompositingMode = Drawing2D.CompositingMode.SourceOver

                        gD.DrawImage(imagemEstrela, imagemInstalado.Width - comprimentoEstrelaMetade, imagemInstalado.Height - alturaEstrelaMetade, comprimentoEstrelaMetade, alturaEstrelaMetade)
                    End Using

                    AlterarRegistro(requisitoDataRow, "ImagemStatus", imagemInstalado)
                    AlterarRegistro(requisitoDataRow, "StatusAcoes", 3)

                End If
            Else
                'Requisito não instalado
                Dim imageCancelado As Image = ImageResourceCache.Default.GetImage("images/actions/cancel_16x16.png")

                AlterarRegistro(requisitoDataRow, "ImagemStatus", imageCancelado)
                AlterarRegistro(requisitoDataRow, "VersaoInstalada", "Nenhuma")
                AlterarRegistro(requisitoDataRow, "StatusAcoes", 2)
                contagemVerificacao += 1
            End If

            RefreshGridView()
        Next

        ' Zero means no row was missing, rows marked 3 included, so the continue button is
        ' enabled; otherwise nothing here enables it.
        If contagemVerificacao = 0 Then
            LiberaBotaoContinuar()
        End If

    End Sub

    Private Delegate Sub SimplesDelegate()
    Private Delegate Sub DefineDataSourceRequisitosGridDelegate(ByRef listaRequisitosDataTable As DataTable)
    Private Delegate Sub AlterarRegistroDelegate(requisitoDataRow As DataRow, campo As String, valor As Object)

    ''' <summary>
    ''' Each helper below calls itself through Invoke when on a worker thread, so the UI-thread
    ''' branch finishes before the worker continues.
    ''' </summary>
    Private Sub LiberaBotaoContinuar()
        If Me.InvokeRequired Then
            Dim d As New SimplesDelegate(AddressOf LiberaBotaoContinuar)
            Me.Invoke(d)
        Else
            NextSimpleButton.Enabled = True
        End If
    End Sub

    Private Sub LimpaRequisitos()
        If Me.InvokeRequired Then
            Dim d As New SimplesDelegate(AddressOf LimpaRequisitos)
            Me.Invoke(d)
        Else
            ' Clear removes the rows but keeps the columns; unbinding makes
            ' DefineDataSourceRequisitosGrid bind the table again on the next load.
            listaRequisitosDataTable.Clear()
            RequisitosGridControl.DataSource = Nothing
        End If
    End Sub

    Public Sub RefreshGridView()
        If Me.InvokeRequired Then
            Dim d As New SimplesDelegate(AddressOf RefreshGridView)
            Me.Invoke(d)
        Else
            RequisitosGridView.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' Row edits go through the UI thread because the table is bound to the grid, which reacts to
    ''' each change.
    ''' </summary>
    Private Sub AlterarRegistro(requisitoDataRow As DataRow, campo As String, valor As Object)
        If Me.InvokeRequired Then
            Dim d As New AlterarRegistroDelegate(AddressOf AlterarRegistro)
            Me.Invoke(d, New Object() {requisitoDataRow, campo, valor})
        Else
            requisitoDataRow(campo) = valor
        End If
    End Sub

    Private Sub DefineDataSourceRequisitosGrid(ByRef listaRequisitosDataTable As DataTable)
        If Me.InvokeRequired Then
            Dim d As New DefineDataSourceRequisitosGridDelegate(AddressOf DefineDataSourceRequisitosGrid)
            Me.Invoke(d, New Object() {listaRequisitosDataTable})
        Else
            If RequisitosGridControl.DataSource Is Nothing Then
                RequisitosGridControl.DataSource = listaRequisitosDataTable
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chain for a missing requirement: pick an installer file, run it, then refresh the manifest
    ''' copy in the common application data folder and restart the full load so the row is rebuilt.
    ''' </summary>
    Private Sub AcoesInstalarRepositoryItemButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles AcoesInstalarRepositoryItemButtonEdit.ButtonClick
        Dim focusedDataRow As DataRow = RequisitosGridView.GetFocusedDataRow

        Using instaladorForm As New RequisitosEncontrarInstaladorForm(focusedDataRow)
            instaladorForm.Location = Me.Location

            If instaladorForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Using tela As New RequisitosInstalacaoForm(focusedDataRow, instaladorForm.ArquivoInstalacao)
                    tela.Location = Me.Location

                    If tela.ShowDialog(Me) Then
                        RequisitosGridView.FocusedRowHandle = DevExpress.XtraGrid.GridControl.InvalidRowHandle

                        Try
                            ' The manifest zip is downloaded only if absent, then all entries are
                            ' extracted into Manifest beside it; any error is ignored so the
                            ' reload below still runs.
                            Dim pasta As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\MySQL\MySQL Installer for Windows\"
                            Dim manifestPath As String = pasta & "NewManifest.zip"

                            If Not File.Exists(manifestPath) Then
                                Using client As New WebClient()
                                    client.DownloadFile("https://cdn.mysql.com/windows/installer/manifest.zip", manifestPath)
                                End Using
                            End If

                            Using zip As ZipFile = New ZipFile(manifestPath)
                                zip.ExtractAll(pasta & "Manifest")
                            End Using

                        Catch

                        End Try

                        ' Restarts from the download step, which clears the table and rebuilds the
                        ' row from a fresh manifest.
                        CarregamentoBackgroundWorker.RunWorkerAsync()
                    End If
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens the next step modally, then sets Cancel as this form's result, reloads the main form's
    ''' product list and closes.
    ''' </summary>
    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click
        Using telaAvancar As New AdicionarProdutoMySQLForm

            telaAvancar.Location = Me.Location

            telaAvancar.ShowDialog(Me)

            Me.DialogResult = Windows.Forms.DialogResult.Cancel

            MainForm.CarregaProdutosInstalados()

            Me.Close()

        End Using

    End Sub

    Private Sub RequisitosGerenciamentoMySQLForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = "VALVIVEX Instalador - Requisitos do MySQL Server"
    End Sub

    ''' <summary>
    ''' Chooses the editor per cell of AcoesGridColumn from StatusAcoes: 2 shows the install button,
    ''' 3 the update button, and 1 or any other value the disabled one; DBNull, as before the check,
    ''' keeps the column's default editor.
    ''' </summary>
    Private Sub RequisitosGridView_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles RequisitosGridView.CustomRowCellEdit
        If e.Column Is AcoesGridColumn AndAlso e.CellValue IsNot DBNull.Value Then

            Select Case CType(e.CellValue, Integer)
                Case 2
                    e.RepositoryItem = AcoesInstalarRepositoryItemButtonEdit
                Case 3
                    e.RepositoryItem = AcoesAtualizarRepositoryItemButtonEdit
                Case Else
                    e.RepositoryItem = AcoesDesativadoRepositoryItemButtonEdit
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Same chain as the install button, but it reruns only the registry check, keeping the
    ''' manifest values already in the row.
    ''' </summary>
    Private Sub AcoesAtualizarRepositoryItemButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles AcoesAtualizarRepositoryItemButtonEdit.ButtonClick
        Dim focusedDataRow As DataRow = RequisitosGridView.GetFocusedDataRow
        Using instaladorForm As New RequisitosEncontrarInstaladorForm(focusedDataRow)
            instaladorForm.Location = Me.Location

            If instaladorForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Using tela As New RequisitosInstalacaoForm(focusedDataRow, instaladorForm.ArquivoInstalacao)
                    tela.Location = Me.Location

                    If tela.ShowDialog(Me) Then
                        RequisitosGridView.FocusedRowHandle = DevExpress.XtraGrid.GridControl.InvalidRowHandle
                        RequisitosBackgroundWorker.RunWorkerAsync()
                    End If
                End Using
            End If
        End Using
    End Sub
End Class
