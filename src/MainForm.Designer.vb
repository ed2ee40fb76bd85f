<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ProdutosInstaladosGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProdutosInstaladosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProductCodeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImagemStatusGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImagemStatusRepositoryItemPictureEdit = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.ProdutoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.VersaoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.VersaoRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ArquiteturaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AcoesRapidasGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProdutosInstaladosSplitContainerControl = New DevExpress.XtraEditors.SplitContainerControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.InfosNaoEncontradasPanel = New System.Windows.Forms.Panel()
        Me.InfosNaoEncontradasLabel = New System.Windows.Forms.Label()
        Me.DataInstalacaoLabel = New System.Windows.Forms.Label()
        Me.InfoDataInstalacaoLabel = New System.Windows.Forms.Label()
        Me.DirInstalacaoLabel = New System.Windows.Forms.Label()
        Me.InfoDirInstalacaoLabel = New System.Windows.Forms.Label()
        Me.LogoPictureEdit = New DevExpress.XtraEditors.PictureEdit()
        Me.BotoesPanel = New System.Windows.Forms.Panel()
        Me.RemoverProdutoSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AtualizarProdutoSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ModificarSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AdicionarSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.CatalogoSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.CatalogoLabel = New System.Windows.Forms.Label()
        Me.VersaoSoftwareLabelControl = New DevExpress.XtraEditors.LabelControl()
        CType(Me.ProdutosInstaladosGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProdutosInstaladosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagemStatusRepositoryItemPictureEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VersaoRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProdutosInstaladosSplitContainerControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProdutosInstaladosSplitContainerControl.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.InfosNaoEncontradasPanel.SuspendLayout()
        CType(Me.LogoPictureEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BotoesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProdutosInstaladosGridControl
        '
        Me.ProdutosInstaladosGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProdutosInstaladosGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ProdutosInstaladosGridControl.MainView = Me.ProdutosInstaladosGridView
        Me.ProdutosInstaladosGridControl.Name = "ProdutosInstaladosGridControl"
        Me.ProdutosInstaladosGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ImagemStatusRepositoryItemPictureEdit, Me.VersaoRepositoryItemTextEdit})
        Me.ProdutosInstaladosGridControl.Size = New System.Drawing.Size(591, 435)
        Me.ProdutosInstaladosGridControl.TabIndex = 0
        Me.ProdutosInstaladosGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProdutosInstaladosGridView})
        '
        'ProdutosInstaladosGridView
        '
        Me.ProdutosInstaladosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ProductCodeGridColumn, Me.ImagemStatusGridColumn, Me.ProdutoGridColumn, Me.VersaoGridColumn, Me.ArquiteturaGridColumn, Me.AcoesRapidasGridColumn})
        Me.ProdutosInstaladosGridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFullFocus
        Me.ProdutosInstaladosGridView.GridControl = Me.ProdutosInstaladosGridControl
        Me.ProdutosInstaladosGridView.Name = "ProdutosInstaladosGridView"
        Me.ProdutosInstaladosGridView.OptionsBehavior.Editable = False
        Me.ProdutosInstaladosGridView.OptionsBehavior.ReadOnly = True
        Me.ProdutosInstaladosGridView.OptionsCustomization.AllowColumnMoving = False
        Me.ProdutosInstaladosGridView.OptionsCustomization.AllowFilter = False
        Me.ProdutosInstaladosGridView.OptionsCustomization.AllowGroup = False
        Me.ProdutosInstaladosGridView.OptionsCustomization.AllowQuickHideColumns = False
        Me.ProdutosInstaladosGridView.OptionsCustomization.AllowSort = False
        Me.ProdutosInstaladosGridView.OptionsFilter.AllowColumnMRUFilterList = False
        Me.ProdutosInstaladosGridView.OptionsFilter.AllowFilterEditor = False
        Me.ProdutosInstaladosGridView.OptionsFilter.AllowFilterIncrementalSearch = False
        Me.ProdutosInstaladosGridView.OptionsFilter.AllowMRUFilterList = False
        Me.ProdutosInstaladosGridView.OptionsFilter.AllowMultiSelectInCheckedFilterPopup = False
        Me.ProdutosInstaladosGridView.OptionsFind.AllowFindPanel = False
        Me.ProdutosInstaladosGridView.OptionsMenu.EnableColumnMenu = False
        Me.ProdutosInstaladosGridView.OptionsMenu.EnableFooterMenu = False
        Me.ProdutosInstaladosGridView.OptionsMenu.EnableGroupPanelMenu = False
        Me.ProdutosInstaladosGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.ProdutosInstaladosGridView.OptionsView.ColumnAutoWidth = False
        Me.ProdutosInstaladosGridView.OptionsView.ShowDetailButtons = False
        Me.ProdutosInstaladosGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.ProdutosInstaladosGridView.OptionsView.ShowGroupExpandCollapseButtons = False
        Me.ProdutosInstaladosGridView.OptionsView.ShowGroupPanel = False
        Me.ProdutosInstaladosGridView.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.ProdutosInstaladosGridView.OptionsView.ShowIndicator = False
        Me.ProdutosInstaladosGridView.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        '
        'ProductCodeGridColumn
        '
        Me.ProductCodeGridColumn.Caption = "ProductCode"
        Me.ProductCodeGridColumn.FieldName = "ProductCode"
        Me.ProductCodeGridColumn.Name = "ProductCodeGridColumn"
        '
        'ImagemStatusGridColumn
        '
        Me.ImagemStatusGridColumn.ColumnEdit = Me.ImagemStatusRepositoryItemPictureEdit
        Me.ImagemStatusGridColumn.FieldName = "ImagemStatus"
        Me.ImagemStatusGridColumn.Name = "ImagemStatusGridColumn"
        Me.ImagemStatusGridColumn.OptionsColumn.ShowCaption = False
        Me.ImagemStatusGridColumn.Visible = True
        Me.ImagemStatusGridColumn.VisibleIndex = 0
        Me.ImagemStatusGridColumn.Width = 21
        '
        'ImagemStatusRepositoryItemPictureEdit
        '
        Me.ImagemStatusRepositoryItemPictureEdit.Name = "ImagemStatusRepositoryItemPictureEdit"
        Me.ImagemStatusRepositoryItemPictureEdit.ZoomAccelerationFactor = 1.0R
        '
        'ProdutoGridColumn
        '
        Me.ProdutoGridColumn.Caption = "Produto"
        Me.ProdutoGridColumn.FieldName = "Nome"
        Me.ProdutoGridColumn.Name = "ProdutoGridColumn"
        Me.ProdutoGridColumn.Visible = True
        Me.ProdutoGridColumn.VisibleIndex = 1
        Me.ProdutoGridColumn.Width = 251
        '
        'VersaoGridColumn
        '
        Me.VersaoGridColumn.Caption = "Versão"
        Me.VersaoGridColumn.ColumnEdit = Me.VersaoRepositoryItemTextEdit
        Me.VersaoGridColumn.FieldName = "Versao"
        Me.VersaoGridColumn.Name = "VersaoGridColumn"
        Me.VersaoGridColumn.Visible = True
        Me.VersaoGridColumn.VisibleIndex = 2
        Me.VersaoGridColumn.Width = 94
        '
        'VersaoRepositoryItemTextEdit
        '
        Me.VersaoRepositoryItemTextEdit.AutoHeight = False
        Me.VersaoRepositoryItemTextEdit.Name = "VersaoRepositoryItemTextEdit"
        '
        'ArquiteturaGridColumn
        '
        Me.ArquiteturaGridColumn.AppearanceCell.Options.UseTextOptions = True
        Me.ArquiteturaGridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ArquiteturaGridColumn.Caption = "Arquitetura"
        Me.ArquiteturaGridColumn.FieldName = "Arquitetura"
        Me.ArquiteturaGridColumn.Name = "ArquiteturaGridColumn"
        Me.ArquiteturaGridColumn.Visible = True
        Me.ArquiteturaGridColumn.VisibleIndex = 3
        Me.ArquiteturaGridColumn.Width = 76
        '
        'AcoesRapidasGridColumn
        '
        Me.AcoesRapidasGridColumn.Caption = "Ações Rápidas"
        Me.AcoesRapidasGridColumn.Name = "AcoesRapidasGridColumn"
        Me.AcoesRapidasGridColumn.Visible = True
        Me.AcoesRapidasGridColumn.VisibleIndex = 4
        Me.AcoesRapidasGridColumn.Width = 126
        '
        'ProdutosInstaladosSplitContainerControl
        '
        Me.ProdutosInstaladosSplitContainerControl.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2
        Me.ProdutosInstaladosSplitContainerControl.Horizontal = False
        Me.ProdutosInstaladosSplitContainerControl.IsSplitterFixed = True
        Me.ProdutosInstaladosSplitContainerControl.Location = New System.Drawing.Point(12, 114)
        Me.ProdutosInstaladosSplitContainerControl.Name = "ProdutosInstaladosSplitContainerControl"
        Me.ProdutosInstaladosSplitContainerControl.Panel1.Controls.Add(Me.ProdutosInstaladosGridControl)
        Me.ProdutosInstaladosSplitContainerControl.Panel1.Text = "Grid Produtos Instalados"
        Me.ProdutosInstaladosSplitContainerControl.Panel2.Controls.Add(Me.GroupBox1)
        Me.ProdutosInstaladosSplitContainerControl.Panel2.Text = "Infos Produto Instalado"
        Me.ProdutosInstaladosSplitContainerControl.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel1
        Me.ProdutosInstaladosSplitContainerControl.Size = New System.Drawing.Size(591, 435)
        Me.ProdutosInstaladosSplitContainerControl.SplitterPosition = 169
        Me.ProdutosInstaladosSplitContainerControl.TabIndex = 1
        Me.ProdutosInstaladosSplitContainerControl.Text = "SplitContainerControl1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.InfosNaoEncontradasPanel)
        Me.GroupBox1.Controls.Add(Me.DataInstalacaoLabel)
        Me.GroupBox1.Controls.Add(Me.InfoDataInstalacaoLabel)
        Me.GroupBox1.Controls.Add(Me.DirInstalacaoLabel)
        Me.GroupBox1.Controls.Add(Me.InfoDirInstalacaoLabel)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(0, 0)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Informações do Produto"
        '
        'InfosNaoEncontradasPanel
        '
        Me.InfosNaoEncontradasPanel.Controls.Add(Me.InfosNaoEncontradasLabel)
        Me.InfosNaoEncontradasPanel.Location = New System.Drawing.Point(385, 63)
        Me.InfosNaoEncontradasPanel.Name = "InfosNaoEncontradasPanel"
        Me.InfosNaoEncontradasPanel.Size = New System.Drawing.Size(200, 100)
        Me.InfosNaoEncontradasPanel.TabIndex = 6
        Me.InfosNaoEncontradasPanel.Visible = False
        '
        'InfosNaoEncontradasLabel
        '
        Me.InfosNaoEncontradasLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfosNaoEncontradasLabel.ForeColor = System.Drawing.Color.Red
        Me.InfosNaoEncontradasLabel.Location = New System.Drawing.Point(0, 0)
        Me.InfosNaoEncontradasLabel.Name = "InfosNaoEncontradasLabel"
        Me.InfosNaoEncontradasLabel.Size = New System.Drawing.Size(200, 100)
        Me.InfosNaoEncontradasLabel.TabIndex = 0
        Me.InfosNaoEncontradasLabel.Text = "Informações não encontradas"
        Me.InfosNaoEncontradasLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataInstalacaoLabel
        '
        Me.DataInstalacaoLabel.AutoEllipsis = True
        Me.DataInstalacaoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DataInstalacaoLabel.Location = New System.Drawing.Point(182, 55)
        Me.DataInstalacaoLabel.Name = "DataInstalacaoLabel"
        Me.DataInstalacaoLabel.Size = New System.Drawing.Size(391, 13)
        Me.DataInstalacaoLabel.TabIndex = 5
        Me.DataInstalacaoLabel.Text = "..."
        '
        'InfoDataInstalacaoLabel
        '
        Me.InfoDataInstalacaoLabel.AutoSize = True
        Me.InfoDataInstalacaoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.InfoDataInstalacaoLabel.Location = New System.Drawing.Point(21, 55)
        Me.InfoDataInstalacaoLabel.Name = "InfoDataInstalacaoLabel"
        Me.InfoDataInstalacaoLabel.Size = New System.Drawing.Size(99, 13)
        Me.InfoDataInstalacaoLabel.TabIndex = 4
        Me.InfoDataInstalacaoLabel.Text = "Data da instalação:"
        '
        'DirInstalacaoLabel
        '
        Me.DirInstalacaoLabel.AutoEllipsis = True
        Me.DirInstalacaoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DirInstalacaoLabel.Location = New System.Drawing.Point(182, 32)
        Me.DirInstalacaoLabel.Name = "DirInstalacaoLabel"
        Me.DirInstalacaoLabel.Size = New System.Drawing.Size(391, 13)
        Me.DirInstalacaoLabel.TabIndex = 3
        Me.DirInstalacaoLabel.Text = "..."
        '
        'InfoDirInstalacaoLabel
        '
        Me.InfoDirInstalacaoLabel.AutoSize = True
        Me.InfoDirInstalacaoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.InfoDirInstalacaoLabel.Location = New System.Drawing.Point(21, 32)
        Me.InfoDirInstalacaoLabel.Name = "InfoDirInstalacaoLabel"
        Me.InfoDirInstalacaoLabel.Size = New System.Drawing.Size(115, 13)
        Me.InfoDirInstalacaoLabel.TabIndex = 2
        Me.InfoDirInstalacaoLabel.Text = "Diretório de instalação:"
        '
        'LogoPictureEdit
        '
        Me.LogoPictureEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LogoPictureEdit.EditValue = My.Resources.logo
        Me.LogoPictureEdit.Location = New System.Drawing.Point(12, 12)
        Me.LogoPictureEdit.Name = "LogoPictureEdit"
        Me.LogoPictureEdit.Properties.AllowFocused = False
        Me.LogoPictureEdit.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureEdit.Properties.Appearance.BorderColor = System.Drawing.Color.Transparent
        Me.LogoPictureEdit.Properties.Appearance.Options.UseBackColor = True
        Me.LogoPictureEdit.Properties.Appearance.Options.UseBorderColor = True
        Me.LogoPictureEdit.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.LogoPictureEdit.Properties.ReadOnly = True
        Me.LogoPictureEdit.Properties.ShowMenu = False
        Me.LogoPictureEdit.Properties.ZoomAccelerationFactor = 1.0R
        Me.LogoPictureEdit.Size = New System.Drawing.Size(325, 96)
        Me.LogoPictureEdit.TabIndex = 2
        '
        'BotoesPanel
        '
        Me.BotoesPanel.Controls.Add(Me.RemoverProdutoSimpleButton)
        Me.BotoesPanel.Controls.Add(Me.AtualizarProdutoSimpleButton)
        Me.BotoesPanel.Controls.Add(Me.ModificarSimpleButton)
        Me.BotoesPanel.Controls.Add(Me.AdicionarSimpleButton)
        Me.BotoesPanel.Location = New System.Drawing.Point(609, 114)
        Me.BotoesPanel.Name = "BotoesPanel"
        Me.BotoesPanel.Size = New System.Drawing.Size(163, 261)
        Me.BotoesPanel.TabIndex = 4
        '
        'RemoverProdutoSimpleButton
        '
        Me.RemoverProdutoSimpleButton.Enabled = False
        Me.RemoverProdutoSimpleButton.Location = New System.Drawing.Point(44, 90)
        Me.RemoverProdutoSimpleButton.Name = "RemoverProdutoSimpleButton"
        Me.RemoverProdutoSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoverProdutoSimpleButton.TabIndex = 3
        Me.RemoverProdutoSimpleButton.Text = "Remover"
        '
        'AtualizarProdutoSimpleButton
        '
        Me.AtualizarProdutoSimpleButton.Enabled = False
        Me.AtualizarProdutoSimpleButton.Location = New System.Drawing.Point(44, 61)
        Me.AtualizarProdutoSimpleButton.Name = "AtualizarProdutoSimpleButton"
        Me.AtualizarProdutoSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.AtualizarProdutoSimpleButton.TabIndex = 2
        Me.AtualizarProdutoSimpleButton.Text = "Atualizar"
        '
        'ModificarSimpleButton
        '
        Me.ModificarSimpleButton.Enabled = False
        Me.ModificarSimpleButton.Location = New System.Drawing.Point(44, 32)
        Me.ModificarSimpleButton.Name = "ModificarSimpleButton"
        Me.ModificarSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.ModificarSimpleButton.TabIndex = 1
        Me.ModificarSimpleButton.Text = "Modificar"
        '
        'AdicionarSimpleButton
        '
        Me.AdicionarSimpleButton.Location = New System.Drawing.Point(44, 3)
        Me.AdicionarSimpleButton.Name = "AdicionarSimpleButton"
        Me.AdicionarSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.AdicionarSimpleButton.TabIndex = 0
        Me.AdicionarSimpleButton.Text = "Adicionar"
        '
        'CatalogoSimpleButton
        '
        Me.CatalogoSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CatalogoSimpleButton.ImageLocation = DevExpress.XtraEditors.ImageLocation.TopRight
        Me.CatalogoSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.CatalogoSimpleButton.Name = "CatalogoSimpleButton"
        Me.CatalogoSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.CatalogoSimpleButton.TabIndex = 5
        Me.CatalogoSimpleButton.Text = "Catálogo"
        '
        'CatalogoLabel
        '
        Me.CatalogoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CatalogoLabel.AutoEllipsis = True
        Me.CatalogoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CatalogoLabel.Location = New System.Drawing.Point(697, 509)
        Me.CatalogoLabel.Name = "CatalogoLabel"
        Me.CatalogoLabel.Size = New System.Drawing.Size(75, 14)
        Me.CatalogoLabel.TabIndex = 6
        Me.CatalogoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VersaoSoftwareLabelControl
        '
        Me.VersaoSoftwareLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersaoSoftwareLabelControl.Appearance.Image = CType(resources.GetObject("VersaoSoftwareLabelControl.Appearance.Image"), System.Drawing.Image)
        Me.VersaoSoftwareLabelControl.Appearance.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VersaoSoftwareLabelControl.Appearance.Options.UseFont = True
        Me.VersaoSoftwareLabelControl.Appearance.Options.UseImage = True
        Me.VersaoSoftwareLabelControl.Appearance.Options.UseImageAlign = True
        Me.VersaoSoftwareLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.VersaoSoftwareLabelControl.Location = New System.Drawing.Point(180, 90)
        Me.VersaoSoftwareLabelControl.Name = "VersaoSoftwareLabelControl"
        Me.VersaoSoftwareLabelControl.Size = New System.Drawing.Size(113, 13)
        Me.VersaoSoftwareLabelControl.TabIndex = 8
        Me.VersaoSoftwareLabelControl.Text = "Instalador"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.VersaoSoftwareLabelControl)
        Me.Controls.Add(Me.CatalogoLabel)
        Me.Controls.Add(Me.CatalogoSimpleButton)
        Me.Controls.Add(Me.BotoesPanel)
        Me.Controls.Add(Me.LogoPictureEdit)
        Me.Controls.Add(Me.ProdutosInstaladosSplitContainerControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VALVIVEX Instalador"
        CType(Me.ProdutosInstaladosGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProdutosInstaladosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagemStatusRepositoryItemPictureEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VersaoRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProdutosInstaladosSplitContainerControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProdutosInstaladosSplitContainerControl.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.InfosNaoEncontradasPanel.ResumeLayout(False)
        CType(Me.LogoPictureEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BotoesPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProdutosInstaladosGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProdutosInstaladosGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ProdutosInstaladosSplitContainerControl As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents ProductCodeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProdutoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VersaoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ArquiteturaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AcoesRapidasGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DataInstalacaoLabel As System.Windows.Forms.Label
    Friend WithEvents InfoDataInstalacaoLabel As System.Windows.Forms.Label
    Friend WithEvents DirInstalacaoLabel As System.Windows.Forms.Label
    Friend WithEvents InfoDirInstalacaoLabel As System.Windows.Forms.Label
    Friend WithEvents InfosNaoEncontradasPanel As System.Windows.Forms.Panel
    Friend WithEvents InfosNaoEncontradasLabel As System.Windows.Forms.Label
    Friend WithEvents LogoPictureEdit As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents BotoesPanel As System.Windows.Forms.Panel
    Friend WithEvents RemoverProdutoSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AtualizarProdutoSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ModificarSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AdicionarSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImagemStatusGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CatalogoSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CatalogoLabel As System.Windows.Forms.Label
    Friend WithEvents ImagemStatusRepositoryItemPictureEdit As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents VersaoRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents VersaoSoftwareLabelControl As DevExpress.XtraEditors.LabelControl

End Class
