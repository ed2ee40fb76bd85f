''' <summary>
''' Shows a failed installation, titled with the product name and version taken from the selected
''' rows. When a log path is passed to the constructor, the form shows a button that opens that log.
''' The other button only closes the form.
''' </summary>
Public Class AdicionarProdutoPosInstalacaoFalhaForm

    Private produtoSelecionadoDataRow As DataRow
    Private versaoSelecionadaDataRow As DataRow
    Private _logFile As String = Nothing

    Sub New(produtoSelecionado As DataRow, versaoSelecionada As DataRow, Optional logFile As String = Nothing)

        InitializeComponent()
        Me.Icon = My.Resources.valvivex
        produtoSelecionadoDataRow = produtoSelecionado
        versaoSelecionadaDataRow = versaoSelecionada

        ' VB treats an empty string as equal to Nothing here, so the log button appears only for a
        ' non-empty path.
        If logFile <> Nothing Then
            _logFile = logFile
            SimpleButton1.Show()
        End If

    End Sub

    Private Sub AdicionarProdutoPosInstalacaoFalhaForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nomeProduto As String = produtoSelecionadoDataRow("Nome")
        ' Only " 4.0" is removed here, so a name like "Produto 5.7" keeps its suffix in this
        ' title, unlike on the installation form.
        If nomeProduto.EndsWith(" 4.0") Then nomeProduto = nomeProduto.Substring(0, nomeProduto.Length - 4)
        Me.Text = "VALVIVEX Instalador - Instalação do " & nomeProduto & " " & versaoSelecionadaDataRow("Versao")

    End Sub

    Private Sub NextSimpleButton_Click(sender As Object, e As EventArgs) Handles NextSimpleButton.Click

        Me.Close()

    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click

        Try
            ' Opens the log with its associated program; an error is shown.
            Process.Start(_logFile)
        Catch ex As Exception
            MsgBox("Não foi possível abrir o log da instalação." & Environment.NewLine & Environment.NewLine & "Mensagem de erro:" & Environment.NewLine & ex.Message, MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
        End Try

    End Sub

End Class
