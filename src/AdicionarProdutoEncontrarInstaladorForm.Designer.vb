<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdicionarProdutoEncontrarInstaladorForm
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
        Me.NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.EncontrarInstaladorSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.DownloadPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.DLSpeedLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.DadosDownloadLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.DownloadProgressBarControl = New DevExpress.XtraEditors.ProgressBarControl()
        Me.FazerDownloadRadioButton = New System.Windows.Forms.RadioButton()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.InstaladorLocalRadioButton = New System.Windows.Forms.RadioButton()
        Me.EncontrarInstaladorLocalBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.DownloadPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DownloadPanelControl.SuspendLayout()
        CType(Me.DownloadProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NextSimpleButton
        '
        Me.NextSimpleButton.Enabled = False
        Me.NextSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.NextSimpleButton.Name = "NextSimpleButton"
        Me.NextSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.NextSimpleButton.TabIndex = 2
        Me.NextSimpleButton.Text = "Continuar"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.EncontrarInstaladorSimpleButton)
        Me.PanelControl1.Controls.Add(Me.DownloadPanelControl)
        Me.PanelControl1.Controls.Add(Me.FazerDownloadRadioButton)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.InstaladorLocalRadioButton)
        Me.PanelControl1.Location = New System.Drawing.Point(12, 12)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(760, 501)
        Me.PanelControl1.TabIndex = 4
        '
        'EncontrarInstaladorSimpleButton
        '
        Me.EncontrarInstaladorSimpleButton.Location = New System.Drawing.Point(120, 57)
        Me.EncontrarInstaladorSimpleButton.Name = "EncontrarInstaladorSimpleButton"
        Me.EncontrarInstaladorSimpleButton.Size = New System.Drawing.Size(149, 23)
        Me.EncontrarInstaladorSimpleButton.TabIndex = 5
        Me.EncontrarInstaladorSimpleButton.Text = "Encontrar manualmente"
        Me.EncontrarInstaladorSimpleButton.Visible = False
        '
        'DownloadPanelControl
        '
        Me.DownloadPanelControl.Controls.Add(Me.DLSpeedLabelControl)
        Me.DownloadPanelControl.Controls.Add(Me.LabelControl1)
        Me.DownloadPanelControl.Controls.Add(Me.DadosDownloadLabelControl)
        Me.DownloadPanelControl.Controls.Add(Me.DownloadProgressBarControl)
        Me.DownloadPanelControl.Location = New System.Drawing.Point(5, 122)
        Me.DownloadPanelControl.Name = "DownloadPanelControl"
        Me.DownloadPanelControl.Size = New System.Drawing.Size(750, 122)
        Me.DownloadPanelControl.TabIndex = 4
        Me.DownloadPanelControl.Visible = False
        '
        'DLSpeedLabelControl
        '
        Me.DLSpeedLabelControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DLSpeedLabelControl.Appearance.Options.UseTextOptions = True
        Me.DLSpeedLabelControl.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DLSpeedLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.DLSpeedLabelControl.Location = New System.Drawing.Point(580, 85)
        Me.DLSpeedLabelControl.Name = "DLSpeedLabelControl"
        Me.DLSpeedLabelControl.Size = New System.Drawing.Size(165, 13)
        Me.DLSpeedLabelControl.TabIndex = 4
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(237, 16)
        Me.LabelControl1.TabIndex = 3
        Me.LabelControl1.Text = "O pacote instalador está sendo baixado..."
        '
        'DadosDownloadLabelControl
        '
        Me.DadosDownloadLabelControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DadosDownloadLabelControl.Appearance.Options.UseTextOptions = True
        Me.DadosDownloadLabelControl.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DadosDownloadLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.DadosDownloadLabelControl.Location = New System.Drawing.Point(351, 66)
        Me.DadosDownloadLabelControl.Name = "DadosDownloadLabelControl"
        Me.DadosDownloadLabelControl.Size = New System.Drawing.Size(394, 13)
        Me.DadosDownloadLabelControl.TabIndex = 1
        '
        'DownloadProgressBarControl
        '
        Me.DownloadProgressBarControl.Location = New System.Drawing.Point(5, 42)
        Me.DownloadProgressBarControl.Name = "DownloadProgressBarControl"
        Me.DownloadProgressBarControl.Size = New System.Drawing.Size(740, 18)
        Me.DownloadProgressBarControl.TabIndex = 0
        '
        'FazerDownloadRadioButton
        '
        Me.FazerDownloadRadioButton.AutoSize = True
        Me.FazerDownloadRadioButton.Location = New System.Drawing.Point(20, 90)
        Me.FazerDownloadRadioButton.Name = "FazerDownloadRadioButton"
        Me.FazerDownloadRadioButton.Size = New System.Drawing.Size(262, 17)
        Me.FazerDownloadRadioButton.TabIndex = 3
        Me.FazerDownloadRadioButton.TabStop = True
        Me.FazerDownloadRadioButton.Text = "Fazer o download do pacote diretamente da VALVIVEX"
        Me.FazerDownloadRadioButton.UseVisualStyleBackColor = True
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(234, 16)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Selecione a origem do pacote instalador."
        '
        'InstaladorLocalRadioButton
        '
        Me.InstaladorLocalRadioButton.AutoSize = True
        Me.InstaladorLocalRadioButton.Enabled = False
        Me.InstaladorLocalRadioButton.Location = New System.Drawing.Point(20, 60)
        Me.InstaladorLocalRadioButton.Name = "InstaladorLocalRadioButton"
        Me.InstaladorLocalRadioButton.Size = New System.Drawing.Size(94, 17)
        Me.InstaladorLocalRadioButton.TabIndex = 0
        Me.InstaladorLocalRadioButton.TabStop = True
        Me.InstaladorLocalRadioButton.Text = "Carregando..."
        Me.InstaladorLocalRadioButton.UseVisualStyleBackColor = True
        '
        'EncontrarInstaladorLocalBackgroundWorker
        '
        '
        'AdicionarProdutoEncontrarInstaladorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.NextSimpleButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdicionarProdutoEncontrarInstaladorForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VALVIVEX Instalador"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.DownloadPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DownloadPanelControl.ResumeLayout(False)
        Me.DownloadPanelControl.PerformLayout()
        CType(Me.DownloadProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents InstaladorLocalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FazerDownloadRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DownloadPanelControl As DevExpress.XtraEditors.PanelControl
    Friend WithEvents DownloadProgressBarControl As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents DadosDownloadLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents EncontrarInstaladorSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents EncontrarInstaladorLocalBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents DLSpeedLabelControl As DevExpress.XtraEditors.LabelControl
End Class
