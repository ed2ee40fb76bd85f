' Main window of an installer. It builds a table of installed products by matching catalog upgrade
' codes against the Windows Uninstall registry keys, binds that table to a grid, and launches the
' add, update, modify and remove flows. The constructor empties the downloads folder. The Load
' handler then runs the self-update check, loads and refreshes the catalog, fills
' produtosInstaladosDataTable and binds it to the grid. Focusing a grid row reads that product's
' registry entry, shows its details, stores its UninstallString in the Remove button's Tag and
' enables buttons from the row's flags. The button handlers show modal forms in sequence and then
' rebuild the same table through CarregaProdutosInstalados, so the grid stays bound to one
' DataTable instance.
#Region " Imports "

Imports System.IO
Imports Ionic.Zip
Imports Microsoft.Win32
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
#End Region

''' <summary>
''' Holds the installed-products table and the flow step forms. Every step form is shown with
''' ShowDialog, so the main window is blocked until each step returns.
''' </summary>
Public Class MainForm

#Region " Forms dos Fluxos "

    ''' <summary>
    ''' Step forms of the add, update and remove flows. The handlers below create only the first
    ''' form of the add and update flows; the later steps are shown from these fields as they stand,
    ''' one ShowDialog after another.
    ''' </summary>
    Public AdicionarProdutos_PrincipalForm As AdicionarProdutoPrincipalForm
    Public AdicionarProdutos_RequisitosForm As RequisitosGerenciamentoForm
    Public AdicionarProdutos_EncontrarForm As AdicionarProdutoEncontrarInstaladorForm
    Public AdicionarProdutos_VerificarForm As AdicionarProdutoVerificacaoForm
    Public AdicionarProdutos_InstalarForm As AdicionarProdutoInstalacaoForm
    Public AdicionarProdutos_InstalouSucessoForm As AdicionarProdutoPosInstalacaoSucessoForm
    Public AdicionarProdutos_InstalouFalhaForm As AdicionarProdutoPosInstalacaoFalhaForm

    Public RemoverProdutos_VerificarForm As RemoverProdutoVerificacaoForm
    Public RemoverProdutos_DesinstalarForm As RemoverProdutoDesinstalacaoForm

    Public AtualizarProdutos_SumarioForm As AtualizarProdutoSumarioForm
    Public AtualizarProdutos_RequisitosForm As RequisitosGerenciamentoForm
    Public AtualizarProdutos_EncontrarForm As AtualizarProdutoEncontrarInstaladorForm
    Public AtualizarProdutos_VerificarForm As AtualizarProdutoVerificacaoForm
    Public AtualizarProdutos_AtualizarForm As AtualizarProdutoAtualizacaoForm
    Public AtualizarProdutos_AtualizouSucessoForm As AtualizarProdutoPosAtualizacaoSucessoForm
    Public AtualizarProdutos_AtualizouFalhaForm As AtualizarProdutoPosAtualizacaoFalhaForm

#End Region

#Region " Variáveis Gerais "

    ''' <summary>
    ''' Built once by the field initializer, before the constructor body runs. Every reload clears
    ''' and refills this same instance, so the grid binding made in the Load handler never has to be
    ''' redone.
    ''' </summary>
    Dim produtosInstaladosDataTable As DataTable = RetornaEstruturaProdutosInstalados()
#End Region

#Region " Construtor "
    
    Public Sub New()
        InitializeComponent()
        Me.Icon = My.Resources.valvivex
        ' Shows the executing assembly's four-part Major.Minor.Build.Revision version after the
        ' prefix.
        VersaoSoftwareLabelControl.Text = "Instalador v" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        ' Runs when the window is created, before the Load handler's update check and catalog
        ' load.
        DeleteOldBackups()
    End Sub

#End Region

#Region " Funções e Procedimentos Gerais "

    ''' <summary>
    ''' Retorna a estrutura da DataTable de Produtos Instalados.
    ''' </summary>
    ''' <returns>A estrutura da DataTable de Produtos Instalados.</returns>
    ''' <remarks></remarks>
    Private Function RetornaEstruturaProdutosInstalados() As DataTable

        ' Columns added without a type hold strings. ImagemStatus holds the status icon drawn in
        ' the grid. Catalogado and Atualizavel stay DBNull unless the loader sets them.
        Dim _produtosInstaladosDataTable As New DataTable("ProdutosInstalados")

        With _produtosInstaladosDataTable
            .Columns.Add("UpgradeCode")
            .Columns.Add("ProductCode")
            .Columns.Add("Nome")
            .Columns.Add("Versao")
            .Columns.Add("Arquitetura")
            .Columns.Add("ImagemStatus", GetType(Image))
            .Columns.Add("Catalogado", GetType(Boolean))
            .Columns.Add("Atualizavel", GetType(Boolean))
            .Columns("ProductCode").DataType = Type.GetType("System.String")
            .Columns("Nome").DataType = Type.GetType("System.String")
            .Columns("Versao").DataType = Type.GetType("System.String")
            .Columns("Arquitetura").DataType = Type.GetType("System.String")
            ' ProductCode is the key, so Rows.Find in the loader and in the focus handler looks
            ' rows up by the braced product code. Adding a second row with the same code throws a
            ' ConstraintException and aborts the reload.
            .PrimaryKey = New DataColumn() {.Columns("ProductCode")}
        End With

        Return _produtosInstaladosDataTable
    End Function

    ''' <summary>
    ''' Returns True when the caller must stop loading. That is either because AtualizaVelriVan
    ''' reported True, or because an unexpected error led to Application.Exit, which does not end
    ''' the current handler by itself. Returns False when no update took place.
    ''' </summary>
    Public Function VerificaAtualizaVelriVan() As Boolean
        ' Both flags stay False unless the update call sets them. The catch below relies on
        ' falhaConexao to tell a connection failure apart from other errors.
        Dim falhaConexao As Boolean
        Dim jaAtualizado As Boolean

        Try
            ' The two flags are read after the call, so they carry its outcome. When the call
            ' returns False, jaAtualizado picks how the version label looks.
            If Not AutoAtualizacao.AtualizaVelriVan(falhaConexao, jaAtualizado, True) Then
                If Not jaAtualizado Then
                    ' The image plus a hand cursor mark the version label as clickable. The
                    ' label's click handler re-runs this check only while UseImage is True.
                    VersaoSoftwareLabelControl.Appearance.Options.UseImage = True
                    VersaoSoftwareLabelControl.Cursor = System.Windows.Forms.Cursors.Hand
                Else
                    ' Already up to date: the cue is cleared, so clicks on the label do nothing.
                    VersaoSoftwareLabelControl.Appearance.Options.UseImage = False
                    VersaoSoftwareLabelControl.Cursor = System.Windows.Forms.Cursors.Default
                End If

                Return False
            Else
                Return True
            End If

        Catch ex As Exception

            ' A failed connection (falhaConexao) drops the error and returns False without a
            ' message.
            If falhaConexao Then
                Return False
            End If

            MsgBox("Ocorreu um erro inesperado ao atualizar o VALVIVEX Instalador." & Environment.NewLine & _
                   Environment.NewLine & _
                   "Mensagem de erro:" & Environment.NewLine & _
                   ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
            ' Application.Exit stops the message loop but lets this method return. Returning True
            ' therefore tells the Load handler to stop before it touches the catalog.
            Application.Exit()
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Verifica e carrega o catálogo na memória.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' With a debugger attached, the self-update check is skipped entirely and loading goes
        ' straight to the catalog.
        If Not System.Diagnostics.Debugger.IsAttached Then
            If VerificaAtualizaVelriVan() Then
                Exit Sub
            End If
        End If

        ' flagErro records a failed first load. The refresh attempt below is then skipped, but the
        ' rest of Load still runs against whatever the catalog DataSet holds.
        Dim flagErro As Boolean = False
        Dim exErro As Exception

        ' Carrega o catálogo.
        Try
            ' Loaded before any refresh, so the window has data even when the refresh below fails
            ' or reports no change.
            Catalogo.CarregaCatalogo()
        Catch ex As Exception
            flagErro = True
            exErro = ex
        End Try

        If Not flagErro Then
            Try
                Dim naoMudouVersaoCatalogo As Boolean
                ' True means a new catalog was fetched, so it is loaded again to replace the data
                ' read above. False with naoMudouVersaoCatalogo False means the refresh did not
                ' succeed, and the catalog button gets a status icon. False with the flag True
                ' means the catalog is current and nothing changes.
                If Catalogo.AtualizaCatalogo(naoMudouVersaoCatalogo, False) Then
                    Catalogo.CarregaCatalogo()
                Else
                    If Not naoMudouVersaoCatalogo Then
                        CatalogoSimpleButton.Image = DevExpress.Images.ImageResourceCache.Default.GetImage("images/tasks/status_16x16.png")
                    End If
                End If
            Catch ex As Exception
                MsgBox("Ocorreu um erro inesperado ao atualizar o catálogo de produtos VALVIVEX." & Environment.NewLine & _
                       Environment.NewLine & _
                       "Mensagem de erro:" & Environment.NewLine & _
                       ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
                Application.Exit()
                ' Leaving here keeps the rest of Load from running while the application shuts
                ' down.
                Exit Sub
            End Try
        End If

        ' Ativa o botão Adicionar se o catálogo foi carregado com sucesso.
        If Catalogo.catalogoDataSet.Tables(0).Rows.Count > 0 Then
            ' Enabled only when Tables(0) has at least one product row; otherwise the Add button
            ' keeps its designer state.
            AdicionarSimpleButton.Enabled = True
        End If

        ' Atualiza o label que mostra a data de publicação da versão do catálogo.
        Try
            ' Row 0 of Tables(2) holds the catalog version as a date, shown as dd/MM/yyyy. A
            ' missing table, row or column, or a value CDate cannot convert, shows ??? instead.
            CatalogoLabel.Text = CDate(Catalogo.catalogoDataSet.Tables(2).Rows(0).Item("Versao")).ToString("dd/MM/yyyy")
        Catch ex As Exception
            CatalogoLabel.Text = "???"
        End Try

        ' Carrega os produtos instalados.
        Try
            CarregaProdutosInstalados()
        Catch ex As Exception
            MsgBox("Não foi possível carregar a lista de produtos VALVIVEX instalados." & Environment.NewLine & _
                       Environment.NewLine & _
                       "Mensagem de erro:" & Environment.NewLine & _
                       ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
            ' Clearing drops any rows added before the failure, so the grid shows an empty list
            ' rather than a partial one.
            produtosInstaladosDataTable.Clear()
        End Try

        ' Bound after filling, so the first display already holds the rows. Later reloads change
        ' this table in place.
        ProdutosInstaladosGridControl.DataSource = produtosInstaladosDataTable

    End Sub

    ''' <summary>
    ''' Returns the version shown in the grid and stored in Versao. For one named product, it reads
    ''' the server executable's file version. Otherwise the catalog version row wins when the
    ''' ProductCode is in Tables(1). Failing that, it reads the registry DisplayVersion from the
    ''' view matching Arquitetura. Example: with Arquitetura X64 and no catalog match, it reads
    ''' DisplayVersion from Uninstall\{PRODUCTCODE} in the 64-bit view. Arquitetura must be set
    ''' before the call.
    ''' </summary>
    Public Function retornaVersao(produtoInstaladoDataRow As DataRow, versaoInstaladaCatalogoDataRow As DataRow) As String
        ' For this product the version shown is the file version of VALVIVEXMensagens.Servidor.exe
        ' in its InstallLocation. It is read through the 32-bit view whatever its Arquitetura. Any
        ' failure gives "?????".
        If produtoInstaladoDataRow.Item("Nome") = "VALVIVEX Mensagens" Then
            Try
                Using regKey As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry32)
                    ' If the Uninstall subkey is missing, OpenSubKey gives Nothing and the chained
                    ' call throws. A missing InstallLocation yields a path with no file and
                    ' GetVersionInfo throws. Both are caught below.
                    Return FileVersionInfo.GetVersionInfo(regKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall").OpenSubKey(produtoInstaladoDataRow.Item("ProductCode")).GetValue("InstallLocation") & "\VALVIVEXMensagens.Servidor.exe").FileVersion
                End Using
            Catch ex As Exception
                Return "?????"
            End Try
        Else
            If versaoInstaladaCatalogoDataRow IsNot Nothing Then
                ' Catalog rows take precedence over the registry, so the grid shows the version
                ' the catalog assigns to this ProductCode.
                Return versaoInstaladaCatalogoDataRow.Item("Versao")
            Else
                Try
                    Select Case produtoInstaladoDataRow.Item("Arquitetura")
                        Case "X86"
                            Using regKey As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry32)
                                Return CType(regKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall").OpenSubKey(produtoInstaladoDataRow.Item("ProductCode").ToString()).GetValue("DisplayVersion"), String)
                            End Using
                        Case "X64"
                            Using regKey As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry64)
                                Return CType(regKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall").OpenSubKey(produtoInstaladoDataRow.Item("ProductCode").ToString()).GetValue("DisplayVersion"), String)
                            End Using
                        ' A DBNull Arquitetura, left when neither registry view had the product,
                        ' either fails the comparison or lands here. Either way the result is
                        ' ?????.
                        Case Else
                            Throw New Exception("Estrutura inválida.")
                    End Select

                Catch ex As Exception
                    Return "?????"
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Carrega os produtos instalados na DataTable e na GridControl.
    ''' </summary>
    Public Sub CarregaProdutosInstalados()

        ' Cleared first so each call rebuilds the full list. Rows for products removed since the
        ' last load disappear, and the bound grid refreshes from the same table.
        produtosInstaladosDataTable.Clear()

        ' Carrega os produtos instalados do VALVIVEX Ecosystem.
        For Each catalogoProdutoDataRow As DataRow In Catalogo.catalogoDataSet.Tables(0).Rows
            ' UpgradeCodeInstalado fills this list with the product codes installed under this
            ' upgrade code. Each code in the list becomes its own row.
            Dim produtosInstaladosCatalogo As New List(Of Guid)
            Dim upgradeCode As String = catalogoProdutoDataRow.Item("UpgradeCode")
            ' Guid.Parse throws on a malformed UpgradeCode in the catalog, which aborts the whole
            ' reload.
            If Geral.RegistryHelper.UpgradeCodeInstalado(Guid.Parse(upgradeCode), produtosInstaladosCatalogo) Then

                For Each ProductCode As Guid In produtosInstaladosCatalogo

                    ' Guid.ToString gives lower-case hex without braces. Wrapping it in braces and
                    ' upper-casing it gives the form used below as the Uninstall subkey name and
                    ' as the ProductCode half of the Tables(1) key.
                    Dim productCodeFormatado As String = "{" & ProductCode.ToString().ToUpper() & "}"

                    ' Obtém o DataRow do produto instalado no catálogo.
                    Dim produtoInstaladoCatalogoDataRow As DataRow = Catalogo.catalogoDataSet.Tables(0).Rows.Find(upgradeCode)

                    ' Obtém o DataRow da versão do produto instalado no catálogo.
                    Dim versaoInstaladaCatalogoDataRow As DataRow = Catalogo.catalogoDataSet.Tables(1).Rows.Find(New String() {upgradeCode, productCodeFormatado})

                    ' The installer's own entry is never listed.
                    If produtoInstaladoCatalogoDataRow.Item("Nome") IsNot Nothing AndAlso produtoInstaladoCatalogoDataRow.Item("Nome") = "VALVIVEX Instalador" Then
                        Continue For
                    End If

                    ' Cria um DataRow para o produto instalado atual.
                    Dim produtoInstaladoDataRow = produtosInstaladosDataTable.NewRow()
                    produtoInstaladoDataRow.Item("UpgradeCode") = upgradeCode
                    produtoInstaladoDataRow.Item("ProductCode") = productCodeFormatado

                    If produtoInstaladoCatalogoDataRow IsNot Nothing Then
                        produtoInstaladoDataRow.Item("Nome") = produtoInstaladoCatalogoDataRow.Item("Nome")

                    End If

                    ' Verifica a arquitetura instalada.
                    Try
                        ' The 32-bit view is probed first; the 64-bit view is tried only while
                        ' Arquitetura is still DBNull. Errors in either probe are swallowed. A
                        ' product found in neither view keeps DBNull, gets ????? as its version,
                        ' and shows the not-found panel when focused.
                        Using RegKey32 As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry32)
                            If RegKey32.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall").OpenSubKey(productCodeFormatado) IsNot Nothing Then
                                produtoInstaladoDataRow.Item("Arquitetura") = "X86"
                            End If
                        End Using
                    Catch
                    End Try
                    Try
                        If produtoInstaladoDataRow.Item("Arquitetura") Is DBNull.Value Then
                            Using RegKey64 As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry64)
                                If RegKey64.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall").OpenSubKey(productCodeFormatado) IsNot Nothing Then
                                    produtoInstaladoDataRow.Item("Arquitetura") = "X64"
                                End If
                            End Using
                        End If
                    Catch
                    End Try

                    ' Função que retorna a versão do produto que será colocada no DataGrid e que vai ser acessada para verificar o update, uninstall e modificação.
                    produtoInstaladoDataRow.Item("Versao") = retornaVersao(produtoInstaladoDataRow, versaoInstaladaCatalogoDataRow)


                    ' Faz o tratamento dos produtos que estão catalogados.
                    If versaoInstaladaCatalogoDataRow IsNot Nothing Then

                        ' New Bitmap gives a separate image, so the update overlay is drawn on
                        ' this copy rather than on the cached icon.
                        Dim image As Image = New Bitmap(DevExpress.Images.ImageResourceCache.Default.GetImage("images/actions/apply_16x16.png"))
                        produtoInstaladoDataRow.Item("Catalogado") = True

                        ' The Tables(1) rows for this upgrade code are sorted by
                        ' DataHoraPublicacao with the newest first, so the first row is the latest
                        ' published build. If its ProductCode differs from the installed one, the
                        ' product is marked updatable. Example: builds A then B are published and
                        ' A is installed; the newest row is B, the codes differ, and Atualizavel
                        ' becomes True. Single quotes are doubled so that a quote in the code
                        ' stays inside the filter literal.
                        If Catalogo.catalogoDataSet.Tables(1).Select("UpgradeCode='" + upgradeCode.Replace("'", "''") + "'", "DataHoraPublicacao DESC").FirstOrDefault.Item("ProductCode") <> produtoInstaladoDataRow.Item("ProductCode") Then
                            produtoInstaladoDataRow.Item("Atualizavel") = True

                            Using graph As Graphics = Graphics.FromImage(image)
                                Dim img As Image = DevExpress.Images.ImageResourceCache.Default.GetImage("images/support/feature_16x16.png")
                                Dim newWidth, newHeight As Integer
                                ' The overlay is scaled to half size and drawn in the bottom-right
                                ' corner of the check icon. With a 16x16 overlay, newWidth and
                                ' newHeight are 8, and on a 16x16 base it is drawn at (8, 8). An
                                ' odd width of 15 would floor to 7.
                                newWidth = Convert.ToInt32(Math.Floor(img.Width / 2))
                                newHeight = Convert.ToInt32(Math.Floor(img.Height / 2))

                                ' High-quality bicubic scaling keeps the half-size overlay
                                ' legible. SourceOver blends its transparent pixels over the check
                                ' mark instead of replacing them.
                                graph.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                                graph.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                                graph.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                                graph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                                graph.CompositingMode = Drawing2D.CompositingMode.SourceOver

                                graph.DrawImage(img, image.Width - newWidth, image.Height - newHeight, newWidth, newHeight)
                            End Using

                        End If

                        ' Stores either the plain check or the check with the update overlay.
                        produtoInstaladoDataRow.Item("ImagemStatus") = image
                    Else
                        ' Installed build not in the catalog: it gets the warning icon, and
                        ' Catalogado stays DBNull.
                        produtoInstaladoDataRow.Item("ImagemStatus") = DevExpress.Images.ImageResourceCache.Default.GetImage("images/status/warning_16x16.png")
                        ' MySQL Server permite atualização manual mesmo fora do catálogo.
                        If produtoInstaladoDataRow.Item("Nome") = "MySQL Server 5.7" Then
                            produtoInstaladoDataRow.Item("Atualizavel") = True
                        End If
                    End If


                    ' Adiciona a linha à tabela de produtos instalados.
                    produtosInstaladosDataTable.Rows.Add(produtoInstaladoDataRow)
                Next

            End If
        Next

        ' Carrega os produtos instalados que não pertencem ao VALVIVEX Ecosystem.
        Using regKey As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry32)

            ' Second pass: subkeys under this 32-bit SOFTWARE key that name a product are listed
            ' when the catalog pass did not already add them.
            Dim regKeyVALVIVEX As RegistryKey

            regKeyVALVIVEX = regKey.OpenSubKey("SOFTWARE\VALVIVEX")
            If regKeyVALVIVEX IsNot Nothing Then

                ' Lista as subchaves do VALVIVEX.
                For Each svrName In regKeyVALVIVEX.GetSubKeyNames()
                    ' Reset for every subkey, so values from the previous subkey never carry over.
                    Dim svrVersion As String = ""
                    Dim productCode As String = ""

                    ' Lê o ProductCode.
                    Try
                        ' GetValue returns Nothing when the ProductCode value is absent, and an
                        ' OpenSubKey failure falls to the empty string. The length test skips both
                        ' cases.
                        productCode = regKeyVALVIVEX.OpenSubKey(svrName).GetValue("ProductCode")
                    Catch
                        productCode = ""
                    End Try

                    If productCode IsNot Nothing AndAlso productCode.Length > 0 Then
                        ' Rows.Find on the primary key skips products the catalog pass already
                        ' listed. The stored value must be in the same braced form for the match
                        ' to succeed.
                        If produtosInstaladosDataTable.Rows.Find(productCode) Is Nothing Then

                            ' Lê a versão.
                            Try
                                svrVersion = regKeyVALVIVEX.OpenSubKey(svrName).GetValue("Version")
                            Catch
                                svrVersion = ""
                            End Try

                            ' Excludes the installer's own entry, as the catalog pass does.
                            If svrName = "VALVIVEX Instalador" Then Continue For
                            ' Cria um DataRow para o produto instalado atual.
                            Dim produtoInstaladoDataRow = produtosInstaladosDataTable.NewRow()
                            produtoInstaladoDataRow.Item("ProductCode") = productCode

                            ' An empty name or version leaves the column DBNull instead of storing
                            ' an empty string.
                            If svrName Is Nothing OrElse svrName.Length > 0 Then produtoInstaladoDataRow.Item("Nome") = svrName

                            If svrVersion Is Nothing OrElse svrVersion.Length > 0 Then produtoInstaladoDataRow.Item("Versao") = svrVersion

                            ' X86 is set because these entries come from the 32-bit view, and the
                            ' focus handler then reads the 32-bit Uninstall key for this row.
                            ' Catalogado and Atualizavel are left DBNull.
                            produtoInstaladoDataRow.Item("Arquitetura") = "X86"

                            produtoInstaladoDataRow.Item("ImagemStatus") = DevExpress.Images.ImageResourceCache.Default.GetImage("images/status/warning_16x16.png")

                            ' Adiciona a linha à tabela de produtos instalados.
                            produtosInstaladosDataTable.Rows.Add(produtoInstaladoDataRow)
                        End If
                    End If

                Next

            End If

        End Using

    End Sub

#End Region

#Region " Botão Remover "

    ''' <summary>
    ''' Executa o processo de desinstalação do VALVIVEX Backup ou o MSI do produto selecionado.
    ''' </summary>
    Private Sub RemoverSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoverProdutoSimpleButton.Click
        ' Any failure in the flow ends in the message at the bottom, and the grid is not reloaded.
        ' This includes a Tag that is Nothing or a command Process.Start cannot launch.
        Try
            ' Obtém o DataRow do produto instalado.
            Dim produtoInstaladoDataRow As DataRow = ProdutosInstaladosGridView.GetFocusedDataRow
            ' Tag holds the UninstallString stored when the row was focused: the program, quoted
            ' when its path has spaces, then its arguments. For example, "MsiExec.exe /X{…}" runs
            ' MsiExec.exe with "/X{…}".
            Dim comando = System.Text.RegularExpressions.Regex.Match(Me.RemoverProdutoSimpleButton.Tag.ToString, "^\s*(?:""([^""]*)""|(\S+))\s*(.*)$")
            ' Only one of groups 1 and 2 matches, so joining them yields the program path.
            ' Example: "C:\Program Files\App\remove.exe" /S gives group 1 C:\Program
            ' Files\App\remove.exe, an empty group 2 and the arguments /S.
            Dim uninstallString As String() = {comando.Groups(1).Value & comando.Groups(2).Value, comando.Groups(3).Value}

            ' When Catalogado, read with False passed alongside, is not True, the product's own
            ' uninstall command runs and the handler blocks until that process exits.
            If Not Geral.valorNulo(produtoInstaladoDataRow.Item("Catalogado"), False) Then

                Dim pi = Process.Start(uninstallString(0), uninstallString(1))

                pi.WaitForExit()

            Else

                ' Within the catalog, only the product with this name goes through the
                ' confirmation and the verification and uninstall forms. Other catalogued products
                ' run their uninstall command like the branch above.
                If produtoInstaladoDataRow.Item("Nome") = "VALVIVEX Backup" Then

                    If MsgBox("Você deseja mesmo desinstalar o VALVIVEX Backup?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "VALVIVEX Instalador") = MsgBoxResult.No Then
                        ' Answering No returns without reloading the grid.
                        Exit Sub
                    End If
                    ' The verification form receives the row and the split command: the program
                    ' first, then its arguments.
                    RemoverProdutos_VerificarForm = New RemoverProdutoVerificacaoForm(produtoInstaladoDataRow, uninstallString)
                    RemoverProdutos_VerificarForm.Location = Location

                    If RemoverProdutos_VerificarForm.ShowDialog(Me) = DialogResult.OK Then

                        ' Shown only when verification returned OK. The uninstall form's result
                        ' picks the success or failure message.
                        If RemoverProdutos_DesinstalarForm.ShowDialog(Me) = DialogResult.OK Then
                            MsgBox("O VALVIVEX Backup foi desinstalado com sucesso.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                        Else
                            MsgBox("A desinstalação do VALVIVEX Backup falhou.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                        End If

                    End If
                Else

                    Dim pi = Process.Start(uninstallString(0), uninstallString(1))

                    pi.WaitForExit()

                End If

            End If

            ' Recarrega a grid.
            CarregaProdutosInstalados()

        Catch ex As Exception
            MsgBox("Não foi possível remover o produto." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
        End Try
    End Sub

#End Region

#Region " Botão do Logo "

    ''' <summary>
    ''' Abre o site da VALVIVEX em um novo browser.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LogoPictureEdit_DoubleClick(sender As Object, e As EventArgs) Handles LogoPictureEdit.DoubleClick

        ' The shell opens the address with its default handler. Any failure to start it is
        ' ignored.
        Try
            Dim proc As Process = New Process

            proc.StartInfo.FileName = "http://www.fornecedor.example"
            proc.Start()
        Catch
        End Try
    End Sub

#End Region

#Region " Botão Do Catalogo "

    ''' <summary>
    ''' Atualiza o catálogo de produtos.
    ''' </summary>
    Private Sub CatalogoSimpleButton_Click(sender As Object, e As EventArgs) Handles CatalogoSimpleButton.Click
        ' Declining leaves the catalog and the window unchanged.
        If MsgBox("Deseja atualizar o catálogo de produtos VALVIVEX?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "VALVIVEX Instalador") = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            Dim naoMudouVersaoCatalogo As Boolean
            naoMudouVersaoCatalogo = False
            ' True restarts the application so that the Load handler reads the new catalog from
            ' scratch. On False, naoMudouVersaoCatalogo decides the message: True means already
            ' current, False means the update did not succeed.
            If Catalogo.AtualizaCatalogo(naoMudouVersaoCatalogo, False) Then
                MsgBox("O catálogo de produtos VALVIVEX foi atualizado com sucesso!" & Environment.NewLine & _
                       "O VALVIVEX Instalador vai ser reiniciado...", , "VALVIVEX Instalador")
                Application.Restart()
            Else
                If naoMudouVersaoCatalogo Then
                    MsgBox("O catálogo de produtos VALVIVEX já está atualizado!", , "VALVIVEX Instalador")
                Else
                    MsgBox("Não foi possível atualizar o catálogo de produtos VALVIVEX.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                End If
            End If

        Catch ex As Exception
            ' Any exception gets the same message as an unsuccessful update, and the window keeps
            ' its current catalog.
            MsgBox("Não foi possível atualizar o catálogo de produtos VALVIVEX.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
            Exit Sub
        End Try

    End Sub


#Region " Adicionar / Atualizar Produtos "

    ''' <summary>
    ''' Para simplificar a navegação entre os fluxos de adição e atualização, essa sub vai carregar
    ''' todos os SimpleForms que serão usados. Eles serão concêntricos, ou seja, finalizar um será iniciar o proximo,
    ''' e assim sucessivamente até terminar. Isso elimina a necessidade de a maioria dos controles,
    ''' relativos aos produtos, ser acessada de dentro de cada Steplock. Assim nenhum fluxo pode 
    ''' acessar um Controle do outro. Através dessa subrotina isso é impossível. Alguns workarounds
    ''' serão realizados com o intuito de alcançar uma arquitetura satisfatória para o aplicativo que 
    ''' não favoreça uma adição (ou remoção) de funcionalidade para um fluxo sem props para todos os outros
    ''' </summary>
    ''' <history>
    ''' 07/09/2015 - Adição de novos forms relativos à remoção de produtos
    ''' </history>
    ''' <remarks></remarks>
    Private Sub AdicionarSimpleButton_Click(sender As Object, e As EventArgs) Handles AdicionarSimpleButton.Click
        ' The first step receives the installed-products table. Each later step is shown only
        ' after the previous one returns OK; any other result ends the flow. The requisites form
        ' is checked for Nothing before use, and the install step's result selects the success or
        ' failure form.
        Me.AdicionarProdutos_PrincipalForm = New AdicionarProdutoPrincipalForm(produtosInstaladosDataTable)
        Me.AdicionarProdutos_PrincipalForm.Location = Me.Location
        If Me.AdicionarProdutos_PrincipalForm.ShowDialog(Me) = DialogResult.OK Then
            If Me.AdicionarProdutos_RequisitosForm IsNot Nothing AndAlso Me.AdicionarProdutos_RequisitosForm.ShowDialog(Me) = DialogResult.OK Then
                If Me.AdicionarProdutos_EncontrarForm.ShowDialog(Me) = DialogResult.OK Then
                    If Me.AdicionarProdutos_VerificarForm.ShowDialog(Me) = DialogResult.OK Then
                        If Me.AdicionarProdutos_InstalarForm.ShowDialog(Me) = DialogResult.OK Then
                            Me.AdicionarProdutos_InstalouSucessoForm.ShowDialog(Me)
                        Else
                            Me.AdicionarProdutos_InstalouFalhaForm.ShowDialog(Me)
                        End If
                    End If
                End If
            End If
        End If
        ' Reloads on every exit path, even after a cancel at the first step.
        CarregaProdutosInstalados()
    End Sub


    ''' <summary>
    ''' Initialização do fluxo de atualização de produto
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AtualizarProdutoSimpleButton_Click(sender As Object, e As EventArgs) Handles AtualizarProdutoSimpleButton.Click
        ' Starts from the focused grid row. The focus handler enables this button only when that
        ' row's Atualizavel flag holds.
        Me.AtualizarProdutos_SumarioForm = New AtualizarProdutoSumarioForm(Me.ProdutosInstaladosGridView.GetFocusedDataRow)
        Me.AtualizarProdutos_SumarioForm.Location = Me.Location
        If Me.AtualizarProdutos_SumarioForm.ShowDialog(Me) = DialogResult.OK Then
            If Me.AtualizarProdutos_RequisitosForm.ShowDialog(Me) = DialogResult.OK Then
                If Me.AtualizarProdutos_EncontrarForm.ShowDialog(Me) = DialogResult.OK Then
                    If Me.AtualizarProdutos_VerificarForm.ShowDialog(Me) = DialogResult.OK Then
                        If Me.AtualizarProdutos_AtualizarForm.ShowDialog(Me) = DialogResult.OK Then
                            Me.AtualizarProdutos_AtualizouSucessoForm.ShowDialog(Me)
                            ' Unlike the add flow, the table is reloaded only after a successful
                            ' update.
                            CarregaProdutosInstalados()
                        Else
                            Me.AtualizarProdutos_AtualizouFalhaForm.ShowDialog(Me)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub VersaoSoftwareLabelControl_Click(sender As Object, e As EventArgs) Handles VersaoSoftwareLabelControl.Click
        ' UseImage is set only when the last update check returned False with jaAtualizado False.
        If VersaoSoftwareLabelControl.Appearance.Options.UseImage Then
            ' False comes back both from a check that did not update and from a connection
            ' failure, so either case shows the try-again message. On True, the update has taken
            ' over or the application is exiting.
            If Not VerificaAtualizaVelriVan() Then
                MsgBox("Não foi possível atualizar o VALVIVEX Instalador." & Environment.NewLine & "Tente novamente mais tarde.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
            End If
        End If
    End Sub

#End Region

#Region " Botão Modificar "

    ''' <summary>
    ''' Sets the detail panel and the Remove, Update and Modify buttons for the newly focused row.
    ''' </summary>
    Private Sub ProdutosInstaladosGridView_FocusedRowObjectChanged(sender As Object, e As FocusedRowObjectChangedEventArgs) Handles ProdutosInstaladosGridView.FocusedRowObjectChanged
        ' Verifica se há uma linha focada.
        If ProdutosInstaladosGridView.FocusedRowHandle <> DevExpress.XtraGrid.GridControl.InvalidRowHandle Then
            Try
                Me.InfosNaoEncontradasPanel.Hide()
                ' Obtém o DataRow do produto instalado.
                Dim produtoInstaladoDataRow As DataRow = produtosInstaladosDataTable.Rows.Find(ProdutosInstaladosGridView.GetFocusedRowCellValue(ProductCodeGridColumn))

                If produtoInstaladoDataRow Is Nothing Then
                    Throw New Exception("Produto não encontrado.")
                End If

                ' Arquitetura picks the registry view. DBNull or any other value throws into the
                ' catch, which shows the not-found panel.
                Select Case produtoInstaladoDataRow.Item("Arquitetura")
                    Case "X86"
                        'Para 32 Bits
                        Using regKey As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry32)

                            Dim regKeyProdutoInstalado As RegistryKey

                            regKeyProdutoInstalado = regKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")
                            ' If the product's Uninstall subkey is gone, this is Nothing and each
                            ' GetValue below throws inside its own Try. Only the label or button
                            ' handled by that Try is affected.
                            regKeyProdutoInstalado = regKeyProdutoInstalado.OpenSubKey(produtoInstaladoDataRow.Item("ProductCode"))

                            Try
                                Me.DirInstalacaoLabel.Text = regKeyProdutoInstalado.GetValue("InstallLocation")
                            Catch

                            End Try

                            Try
                                ' InstallDate is stored as yyyyMMdd text and shown as dd/MM/yyyy.
                                ' A missing or malformed value leaves the label text as it was.
                                Me.DataInstalacaoLabel.Text = DateTime.ParseExact(regKeyProdutoInstalado.GetValue("InstallDate"), "yyyyMMdd", Nothing).ToString("dd/MM/yyyy")
                            Catch

                            End Try

                            Try
                                Dim uninstallString As String = regKeyProdutoInstalado.GetValue("UninstallString")

                                If uninstallString IsNot Nothing AndAlso uninstallString.Length > 0 Then
                                    ' The Tag carries the uninstall command to the Remove handler,
                                    ' which splits it into program and arguments. Without a
                                    ' command, the Tag is cleared and the button disabled.
                                    Me.RemoverProdutoSimpleButton.Tag = uninstallString
                                    Me.RemoverProdutoSimpleButton.Enabled = True
                                Else
                                    Throw New Exception("Sem UninstallString. Não é possível remover por aqui.")
                                End If
                            Catch ex As Exception
                                Me.RemoverProdutoSimpleButton.Tag = Nothing
                                Me.RemoverProdutoSimpleButton.Enabled = False
                            End Try

                            Try

                                ' Update follows the Atualizavel flag set by the loader, with
                                ' False passed alongside. Any failure while reading it disables
                                ' the button.
                                If Geral.valorNulo(produtoInstaladoDataRow.Item("Atualizavel"), False) Then
                                    Me.AtualizarProdutoSimpleButton.Enabled = True
                                Else
                                    Me.AtualizarProdutoSimpleButton.Enabled = False
                                End If
                            Catch ex As Exception
                                Me.AtualizarProdutoSimpleButton.Enabled = False
                            End Try
                        End Using

                    Case "X64"
                        Using regKey As RegistryKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, RegistryView.Registry64)

                            Dim regKeyProdutoInstalado As RegistryKey

                            regKeyProdutoInstalado = regKey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")
                            ' Same steps as the X86 branch, against the 64-bit registry view.
                            regKeyProdutoInstalado = regKeyProdutoInstalado.OpenSubKey(produtoInstaladoDataRow.Item("ProductCode"))

                            Try
                                Me.DirInstalacaoLabel.Text = regKeyProdutoInstalado.GetValue("InstallLocation")
                            Catch

                            End Try

                            Try
                                Me.DataInstalacaoLabel.Text = DateTime.ParseExact(regKeyProdutoInstalado.GetValue("InstallDate"), "yyyyMMdd", Nothing).ToString("dd/MM/yyyy")
                            Catch

                            End Try

                            Try
                                Dim uninstallString As String = regKeyProdutoInstalado.GetValue("UninstallString")

                                If uninstallString IsNot Nothing AndAlso uninstallString.Length > 0 Then
                                    Me.RemoverProdutoSimpleButton.Tag = uninstallString
                                    Me.RemoverProdutoSimpleButton.Enabled = True
                                Else
                                    Throw New Exception("Sem UninstallString. Não é possível remover por aqui.")
                                End If
                            Catch ex As Exception
                                Me.RemoverProdutoSimpleButton.Tag = Nothing
                                Me.RemoverProdutoSimpleButton.Enabled = False
                            End Try

                            Try

                                If Geral.valorNulo(produtoInstaladoDataRow.Item("Atualizavel"), False) Then
                                    Me.AtualizarProdutoSimpleButton.Enabled = True
                                Else
                                    Me.AtualizarProdutoSimpleButton.Enabled = False
                                End If
                            Catch ex As Exception
                                Me.AtualizarProdutoSimpleButton.Enabled = False
                            End Try
                        End Using

                    Case Else
                        Throw New Exception("A arquitetura do produto é inválida.")

                End Select

                ' Modify is offered only for products whose name starts with this prefix.
                If produtoInstaladoDataRow.Item("Nome").ToString.StartsWith("MySQL Server") Then
                    Me.ModificarSimpleButton.Enabled = True
                Else
                    Me.ModificarSimpleButton.Enabled = False
                End If

            Catch
                ' Update, Remove and Modify do not keep the previous row's state.
                Me.AtualizarProdutoSimpleButton.Enabled = False
                Me.RemoverProdutoSimpleButton.Tag = Nothing
                Me.RemoverProdutoSimpleButton.Enabled = False
                Me.ModificarSimpleButton.Enabled = False
                Me.InfosNaoEncontradasPanel.Dock = DockStyle.Fill
                Me.InfosNaoEncontradasPanel.Show()
            End Try
            ' A row is focused, so the details panel is shown next to the grid.
            Me.ProdutosInstaladosSplitContainerControl.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Both
        Else
            ' No focused row: Update and Remove are disabled and only the grid panel is shown.
            Me.AtualizarProdutoSimpleButton.Enabled = False
            Me.RemoverProdutoSimpleButton.Tag = Nothing
            Me.RemoverProdutoSimpleButton.Enabled = False
            ' Nothing is shown if no row is currently selected.
            Me.ProdutosInstaladosSplitContainerControl.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel1
        End If
    End Sub

    Private Sub ModificarSimpleButton_Click(sender As Object, e As EventArgs) Handles ModificarSimpleButton.Click
        ' Opens the modify form as a modal dialog at the main window's position; the grid is not
        ' reloaded afterwards.
        Dim modificarForm As New RequisitosGerenciamentoMySQLForm
        modificarForm.Location = Me.Location
        modificarForm.ShowDialog(Me)
    End Sub

#End Region


#Region " Deleta backups "

    ''' <summary>
    ''' Deletes every file directly inside the Downloads folder under Geral.pastaComum and leaves
    ''' subfolders alone. The format string assumes pastaComum ends with a path separator. The first
    ''' error, such as a missing folder or a locked file, silently ends the loop and leaves the
    ''' remaining files in place.
    ''' </summary>
    Private Sub DeleteOldBackups()
        Dim files As String()

        Try
            files = IO.Directory.GetFiles(String.Format("{0}Downloads\", Geral.pastaComum))

            For Each fileAtual As String In files
                System.IO.File.Delete(fileAtual)
            Next

        Catch
        End Try
    End Sub
#End Region

End Class
