' Asks where the XSD schema files should go and then drives the rest of the add-product wizard.
' Load fills in a default folder, the browse button lets the user pick another, and the edit-value
' handler keeps Next enabled only while some folder text is present. Next makes sure the folder
' exists, creating it on request. It then shows the installer-finding form and MainForm's
' verification, install and result forms in turn, passing the folder to the install form as the
' APPDIR property. Whatever the outcome, this form then closes and the installed-products list is
' reloaded.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Public Class RequisitosInstalacaoEsquemasXSD

    ''' <summary>
    ''' Product and version rows given by the caller; they are only passed on to the
    ''' installer-finding form.
    ''' </summary>
    Private produtoSelecionadoDataRow As DataRow
    Private versaoSelecionadaDataRow As DataRow

    Public Sub New(produtoSelecionado As DataRow, versaoSelecionada As DataRow)

        ' Essa chamada é necessária pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Icon = My.Resources.valvivex

        produtoSelecionadoDataRow = produtoSelecionado
        versaoSelecionadaDataRow = versaoSelecionada

    End Sub

    Private Sub RequisitosInstalacaoEsquemasXSD_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Setting the value raises EditValueChanged, so Next starts enabled with this default.
        PastaInstalacaoButtonEdit.EditValue = "C:\CGMNFE\NFE20"

    End Sub

    Private Sub PastaInstalacaoButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles PastaInstalacaoButtonEdit.ButtonClick

        Dim pastaInstalador As String = Geral.valorNulo(PastaInstalacaoButtonEdit.EditValue, "")

        ' A typed folder that does not exist is dropped so the dialog opens at its own default
        ' instead.
        If pastaInstalador.Length > 0 AndAlso Not Directory.Exists(pastaInstalador) Then
            pastaInstalador = ""
        End If

        Using selecionaPastaFolderBrowserDialog As New FolderBrowserDialog

            selecionaPastaFolderBrowserDialog.Description = "Informe a pasta configurada nos parâmetros do sistema:"
            selecionaPastaFolderBrowserDialog.ShowNewFolderButton = True
            selecionaPastaFolderBrowserDialog.SelectedPath = pastaInstalador

            ' The edit is replaced only when the user confirms and the picked folder exists.
            If selecionaPastaFolderBrowserDialog.ShowDialog(Me) = DialogResult.OK AndAlso Directory.Exists(selecionaPastaFolderBrowserDialog.SelectedPath) Then
                PastaInstalacaoButtonEdit.EditValue = selecionaPastaFolderBrowserDialog.SelectedPath
            End If

        End Using

    End Sub

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click

        ' The folder must exist before the wizard continues; declining, or a failed creation,
        ' keeps the user on this form.
        If Not Directory.Exists(PastaInstalacaoButtonEdit.EditValue) Then

            If MsgBox("O diretório informado não existe!" & Environment.NewLine & "Deseja tentar criá-lo?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "VALVIVEX Instalador") = MsgBoxResult.Yes Then

                Try
                    Directory.CreateDirectory(PastaInstalacaoButtonEdit.EditValue)
                    MsgBox("O diretório foi criado com sucesso!", MsgBoxStyle.Information, "VALVIVEX Instalador")
                Catch ex As Exception
                    MsgBox("Ocorreu um erro ao tentar criar o diretório!" & Environment.NewLine & Environment.NewLine & "Mensagem de erro: " & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "VALVIVEX Instalador")
                    Exit Sub
                End Try

            Else
                Exit Sub
            End If

        End If

        Dim adicionarProdutosEncontrarInstaladorForm As New AdicionarProdutoEncontrarInstaladorForm(produtoSelecionadoDataRow, versaoSelecionadaDataRow)
        ' Placing the next step at this form's position keeps the wizard in the same spot on
        ' screen.
        adicionarProdutosEncontrarInstaladorForm.Location = Me.Location

        Using adicionarProdutosEncontrarInstaladorForm

            If adicionarProdutosEncontrarInstaladorForm.ShowDialog(Me) = DialogResult.OK Then
                If MainForm.AdicionarProdutos_VerificarForm.ShowDialog(Me) = DialogResult.OK Then

                    ' The folder is quoted so a path with spaces stays one value, e.g.
                    ' APPDIR="C:\CGMNFE\NFE20" for the default.
                    MainForm.AdicionarProdutos_InstalarForm.ParametrosMSI = "APPDIR=""" & PastaInstalacaoButtonEdit.EditValue & """"

                    If MainForm.AdicionarProdutos_InstalarForm.ShowDialog(Me) = DialogResult.OK Then
                        MainForm.AdicionarProdutos_InstalouSucessoForm.ShowDialog(Me)
                    Else
                        MainForm.AdicionarProdutos_InstalouFalhaForm.ShowDialog(Me)
                    End If

                End If
            End If

            ' Reached on every path once the installer-finding form has closed, so this form
            ' reports Cancel and the installed list is refreshed whether or not anything was
            ' installed.
            Me.DialogResult = DialogResult.Cancel
            MainForm.CarregaProdutosInstalados()
            Me.Close()

        End Using

    End Sub

    Private Sub PastaInstalacaoButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles PastaInstalacaoButtonEdit.EditValueChanged

        ' Null, DBNull and empty text all disable Next, so the user cannot continue without some
        ' folder.
        If PastaInstalacaoButtonEdit.EditValue IsNot Nothing AndAlso PastaInstalacaoButtonEdit.EditValue IsNot DBNull.Value AndAlso PastaInstalacaoButtonEdit.EditValue.ToString.Length > 0 Then
            NextSimpleButton.Enabled = True
        Else
            NextSimpleButton.Enabled = False
        End If

    End Sub

End Class
