<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdicionarProdutoPrincipalForm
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
        Me.CatalogoProdutosGridControl = New DevExpress.XtraGrid.GridControl()
        Me.CatalogoProdutosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SelecaoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SelecaoRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.NomeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.CatalogoProdutosGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CatalogoProdutosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelecaoRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CatalogoProdutosGridControl
        '
        Me.CatalogoProdutosGridControl.Location = New System.Drawing.Point(5, 42)
        Me.CatalogoProdutosGridControl.MainView = Me.CatalogoProdutosGridView
        Me.CatalogoProdutosGridControl.Name = "CatalogoProdutosGridControl"
        Me.CatalogoProdutosGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.SelecaoRepositoryItemCheckEdit})
        Me.CatalogoProdutosGridControl.Size = New System.Drawing.Size(750, 247)
        Me.CatalogoProdutosGridControl.TabIndex = 1
        Me.CatalogoProdutosGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.CatalogoProdutosGridView})
        '
        'CatalogoProdutosGridView
        '
        Me.CatalogoProdutosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SelecaoGridColumn, Me.NomeGridColumn})
        Me.CatalogoProdutosGridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.CatalogoProdutosGridView.GridControl = Me.CatalogoProdutosGridControl
        Me.CatalogoProdutosGridView.Name = "CatalogoProdutosGridView"
        Me.CatalogoProdutosGridView.OptionsCustomization.AllowColumnMoving = False
        Me.CatalogoProdutosGridView.OptionsCustomization.AllowColumnResizing = False
        Me.CatalogoProdutosGridView.OptionsCustomization.AllowFilter = False
        Me.CatalogoProdutosGridView.OptionsCustomization.AllowGroup = False
        Me.CatalogoProdutosGridView.OptionsCustomization.AllowQuickHideColumns = False
        Me.CatalogoProdutosGridView.OptionsCustomization.AllowSort = False
        Me.CatalogoProdutosGridView.OptionsFilter.AllowColumnMRUFilterList = False
        Me.CatalogoProdutosGridView.OptionsFilter.AllowFilterEditor = False
        Me.CatalogoProdutosGridView.OptionsFilter.AllowFilterIncrementalSearch = False
        Me.CatalogoProdutosGridView.OptionsFilter.AllowMRUFilterList = False
        Me.CatalogoProdutosGridView.OptionsFilter.AllowMultiSelectInCheckedFilterPopup = False
        Me.CatalogoProdutosGridView.OptionsFind.AllowFindPanel = False
        Me.CatalogoProdutosGridView.OptionsMenu.EnableColumnMenu = False
        Me.CatalogoProdutosGridView.OptionsMenu.EnableFooterMenu = False
        Me.CatalogoProdutosGridView.OptionsMenu.EnableGroupPanelMenu = False
        Me.CatalogoProdutosGridView.OptionsSelection.CheckBoxSelectorColumnWidth = 32
        Me.CatalogoProdutosGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.CatalogoProdutosGridView.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.CatalogoProdutosGridView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.CatalogoProdutosGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.CatalogoProdutosGridView.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[False]
        Me.CatalogoProdutosGridView.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.[False]
        Me.CatalogoProdutosGridView.OptionsSelection.ShowCheckBoxSelectorInPrintExport = DevExpress.Utils.DefaultBoolean.[False]
        Me.CatalogoProdutosGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.CatalogoProdutosGridView.OptionsView.ShowGroupPanel = False
        Me.CatalogoProdutosGridView.OptionsView.ShowIndicator = False
        '
        'SelecaoGridColumn
        '
        Me.SelecaoGridColumn.Caption = "Seleção"
        Me.SelecaoGridColumn.ColumnEdit = Me.SelecaoRepositoryItemCheckEdit
        Me.SelecaoGridColumn.FieldName = "Selecao"
        Me.SelecaoGridColumn.MaxWidth = 32
        Me.SelecaoGridColumn.MinWidth = 32
        Me.SelecaoGridColumn.Name = "SelecaoGridColumn"
        Me.SelecaoGridColumn.OptionsColumn.ShowCaption = False
        Me.SelecaoGridColumn.Visible = True
        Me.SelecaoGridColumn.VisibleIndex = 0
        Me.SelecaoGridColumn.Width = 32
        '
        'SelecaoRepositoryItemCheckEdit
        '
        Me.SelecaoRepositoryItemCheckEdit.AutoHeight = False
        Me.SelecaoRepositoryItemCheckEdit.Name = "SelecaoRepositoryItemCheckEdit"
        Me.SelecaoRepositoryItemCheckEdit.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'NomeGridColumn
        '
        Me.NomeGridColumn.Caption = "Produto"
        Me.NomeGridColumn.FieldName = "Nome"
        Me.NomeGridColumn.Name = "NomeGridColumn"
        Me.NomeGridColumn.OptionsColumn.AllowEdit = False
        Me.NomeGridColumn.OptionsColumn.AllowFocus = False
        Me.NomeGridColumn.OptionsColumn.ReadOnly = True
        Me.NomeGridColumn.Visible = True
        Me.NomeGridColumn.VisibleIndex = 1
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.CatalogoProdutosGridControl)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Location = New System.Drawing.Point(12, 12)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(760, 501)
        Me.PanelControl1.TabIndex = 0
        '
        'LabelControl2
        '
        Me.LabelControl2.AllowHtmlString = True
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Appearance.Options.UseTextOptions = True
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LabelControl2.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl2.Location = New System.Drawing.Point(5, 353)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(750, 16)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Ao continuar, você irá instalar o <b>X</b> versão <b>Y</b>."
        Me.LabelControl2.Visible = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(358, 16)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Selecione o produto que você quer instalar nesse computador."
        '
        'NextSimpleButton
        '
        Me.NextSimpleButton.Enabled = False
        Me.NextSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.NextSimpleButton.Name = "NextSimpleButton"
        Me.NextSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.NextSimpleButton.TabIndex = 1
        Me.NextSimpleButton.Text = "Continuar"
        '
        'AdicionarProdutoPrincipalForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.NextSimpleButton)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdicionarProdutoPrincipalForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VALVIVEX Instalador"
        CType(Me.CatalogoProdutosGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CatalogoProdutosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelecaoRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CatalogoProdutosGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents CatalogoProdutosGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SelecaoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SelecaoRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents NomeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl

End Class
