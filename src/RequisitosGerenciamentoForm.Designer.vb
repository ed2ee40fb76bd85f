<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RequisitosGerenciamentoForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.RequisitosGridControl = New DevExpress.XtraGrid.GridControl()
        Me.RequisitosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ImagemStatusGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImagemStatusRepositoryItemPictureEdit = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.RequisitoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.VersaoNecessariaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.VersaoInstaladaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AcoesGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AcoesInstalarRepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.AcoesAtualizarRepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.AcoesDesativadoRepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.RequisitosBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.CarregamentoBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        CType(Me.RequisitosGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RequisitosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagemStatusRepositoryItemPictureEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcoesInstalarRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcoesAtualizarRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AcoesDesativadoRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RequisitosGridControl
        '
        Me.RequisitosGridControl.Location = New System.Drawing.Point(17, 42)
        Me.RequisitosGridControl.MainView = Me.RequisitosGridView
        Me.RequisitosGridControl.Name = "RequisitosGridControl"
        Me.RequisitosGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ImagemStatusRepositoryItemPictureEdit, Me.AcoesInstalarRepositoryItemButtonEdit, Me.AcoesAtualizarRepositoryItemButtonEdit, Me.AcoesDesativadoRepositoryItemButtonEdit})
        Me.RequisitosGridControl.Size = New System.Drawing.Size(750, 247)
        Me.RequisitosGridControl.TabIndex = 2
        Me.RequisitosGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.RequisitosGridView})
        '
        'RequisitosGridView
        '
        Me.RequisitosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ImagemStatusGridColumn, Me.RequisitoGridColumn, Me.VersaoNecessariaGridColumn, Me.VersaoInstaladaGridColumn, Me.AcoesGridColumn})
        Me.RequisitosGridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.RequisitosGridView.GridControl = Me.RequisitosGridControl
        Me.RequisitosGridView.Name = "RequisitosGridView"
        Me.RequisitosGridView.OptionsCustomization.AllowColumnMoving = False
        Me.RequisitosGridView.OptionsCustomization.AllowColumnResizing = False
        Me.RequisitosGridView.OptionsCustomization.AllowFilter = False
        Me.RequisitosGridView.OptionsCustomization.AllowGroup = False
        Me.RequisitosGridView.OptionsCustomization.AllowQuickHideColumns = False
        Me.RequisitosGridView.OptionsCustomization.AllowSort = False
        Me.RequisitosGridView.OptionsFilter.AllowColumnMRUFilterList = False
        Me.RequisitosGridView.OptionsFilter.AllowFilterEditor = False
        Me.RequisitosGridView.OptionsFilter.AllowFilterIncrementalSearch = False
        Me.RequisitosGridView.OptionsFilter.AllowMRUFilterList = False
        Me.RequisitosGridView.OptionsFilter.AllowMultiSelectInCheckedFilterPopup = False
        Me.RequisitosGridView.OptionsFind.AllowFindPanel = False
        Me.RequisitosGridView.OptionsMenu.EnableColumnMenu = False
        Me.RequisitosGridView.OptionsMenu.EnableFooterMenu = False
        Me.RequisitosGridView.OptionsMenu.EnableGroupPanelMenu = False
        Me.RequisitosGridView.OptionsSelection.CheckBoxSelectorColumnWidth = 32
        Me.RequisitosGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.RequisitosGridView.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.RequisitosGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.RequisitosGridView.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[False]
        Me.RequisitosGridView.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.[False]
        Me.RequisitosGridView.OptionsSelection.ShowCheckBoxSelectorInPrintExport = DevExpress.Utils.DefaultBoolean.[False]
        Me.RequisitosGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.RequisitosGridView.OptionsView.ShowGroupPanel = False
        Me.RequisitosGridView.OptionsView.ShowIndicator = False
        '
        'ImagemStatusGridColumn
        '
        Me.ImagemStatusGridColumn.ColumnEdit = Me.ImagemStatusRepositoryItemPictureEdit
        Me.ImagemStatusGridColumn.FieldName = "ImagemStatus"
        Me.ImagemStatusGridColumn.MinWidth = 21
        Me.ImagemStatusGridColumn.Name = "ImagemStatusGridColumn"
        Me.ImagemStatusGridColumn.OptionsColumn.AllowEdit = False
        Me.ImagemStatusGridColumn.OptionsColumn.ReadOnly = True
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
        'RequisitoGridColumn
        '
        Me.RequisitoGridColumn.Caption = "Requisito"
        Me.RequisitoGridColumn.FieldName = "Nome"
        Me.RequisitoGridColumn.Name = "RequisitoGridColumn"
        Me.RequisitoGridColumn.OptionsColumn.AllowEdit = False
        Me.RequisitoGridColumn.OptionsColumn.ReadOnly = True
        Me.RequisitoGridColumn.Visible = True
        Me.RequisitoGridColumn.VisibleIndex = 1
        Me.RequisitoGridColumn.Width = 316
        '
        'VersaoNecessariaGridColumn
        '
        Me.VersaoNecessariaGridColumn.Caption = "Última versão"
        Me.VersaoNecessariaGridColumn.FieldName = "Versao"
        Me.VersaoNecessariaGridColumn.Name = "VersaoNecessariaGridColumn"
        Me.VersaoNecessariaGridColumn.OptionsColumn.AllowEdit = False
        Me.VersaoNecessariaGridColumn.OptionsColumn.ReadOnly = True
        Me.VersaoNecessariaGridColumn.Visible = True
        Me.VersaoNecessariaGridColumn.VisibleIndex = 3
        Me.VersaoNecessariaGridColumn.Width = 120
        '
        'VersaoInstaladaGridColumn
        '
        Me.VersaoInstaladaGridColumn.Caption = "Versão instalada"
        Me.VersaoInstaladaGridColumn.FieldName = "VersaoInstalada"
        Me.VersaoInstaladaGridColumn.Name = "VersaoInstaladaGridColumn"
        Me.VersaoInstaladaGridColumn.OptionsColumn.AllowEdit = False
        Me.VersaoInstaladaGridColumn.OptionsColumn.ReadOnly = True
        Me.VersaoInstaladaGridColumn.Visible = True
        Me.VersaoInstaladaGridColumn.VisibleIndex = 2
        Me.VersaoInstaladaGridColumn.Width = 120
        '
        'AcoesGridColumn
        '
        Me.AcoesGridColumn.Caption = "Ações"
        Me.AcoesGridColumn.FieldName = "StatusAcoes"
        Me.AcoesGridColumn.Name = "AcoesGridColumn"
        Me.AcoesGridColumn.OptionsColumn.ReadOnly = True
        Me.AcoesGridColumn.Visible = True
        Me.AcoesGridColumn.VisibleIndex = 4
        Me.AcoesGridColumn.Width = 171
        '
        'AcoesInstalarRepositoryItemButtonEdit
        '
        Me.AcoesInstalarRepositoryItemButtonEdit.AutoHeight = False
        Me.AcoesInstalarRepositoryItemButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Instalar", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.AcoesInstalarRepositoryItemButtonEdit.Name = "AcoesInstalarRepositoryItemButtonEdit"
        Me.AcoesInstalarRepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'AcoesAtualizarRepositoryItemButtonEdit
        '
        Me.AcoesAtualizarRepositoryItemButtonEdit.AutoHeight = False
        Me.AcoesAtualizarRepositoryItemButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Atualizar", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject2, "", Nothing, Nothing, True)})
        Me.AcoesAtualizarRepositoryItemButtonEdit.Name = "AcoesAtualizarRepositoryItemButtonEdit"
        Me.AcoesAtualizarRepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'AcoesDesativadoRepositoryItemButtonEdit
        '
        Me.AcoesDesativadoRepositoryItemButtonEdit.AutoHeight = False
        Me.AcoesDesativadoRepositoryItemButtonEdit.Name = "AcoesDesativadoRepositoryItemButtonEdit"
        Me.AcoesDesativadoRepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'NextSimpleButton
        '
        Me.NextSimpleButton.Enabled = False
        Me.NextSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.NextSimpleButton.Name = "NextSimpleButton"
        Me.NextSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.NextSimpleButton.TabIndex = 6
        Me.NextSimpleButton.Text = "Continuar"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(203, 16)
        Me.LabelControl2.TabIndex = 7
        Me.LabelControl2.Text = "Configurando a lista de requisitos..."
        '
        'RequisitosBackgroundWorker
        '
        '
        'CarregamentoBackgroundWorker
        '
        '
        'RequisitosGerenciamentoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.NextSimpleButton)
        Me.Controls.Add(Me.RequisitosGridControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RequisitosGerenciamentoForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VALVIVEX Instalador"
        CType(Me.RequisitosGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RequisitosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagemStatusRepositoryItemPictureEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcoesInstalarRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcoesAtualizarRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AcoesDesativadoRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RequisitosGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents RequisitosGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RequisitoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VersaoInstaladaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VersaoNecessariaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImagemStatusGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImagemStatusRepositoryItemPictureEdit As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RequisitosBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents AcoesGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AcoesInstalarRepositoryItemButtonEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents CarregamentoBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents AcoesAtualizarRepositoryItemButtonEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents AcoesDesativadoRepositoryItemButtonEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
End Class
