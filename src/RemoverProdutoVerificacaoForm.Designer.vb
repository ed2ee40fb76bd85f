<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RemoverProdutoVerificacaoForm
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.VALVIVEXBackup_EmExecucaoPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.VALVIVEXBackup_FinalizarSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.VALVIVEXBackup_InfoLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.InfoLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.FinalizaVALVIVEXBackupBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.VALVIVEXBackup_EmExecucaoPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VALVIVEXBackup_EmExecucaoPanelControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'VALVIVEXBackup_EmExecucaoPanelControl
        '
        Me.VALVIVEXBackup_EmExecucaoPanelControl.Controls.Add(Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton)
        Me.VALVIVEXBackup_EmExecucaoPanelControl.Controls.Add(Me.VALVIVEXBackup_FinalizarSimpleButton)
        Me.VALVIVEXBackup_EmExecucaoPanelControl.Controls.Add(Me.VALVIVEXBackup_InfoLabelControl)
        Me.VALVIVEXBackup_EmExecucaoPanelControl.Location = New System.Drawing.Point(12, 43)
        Me.VALVIVEXBackup_EmExecucaoPanelControl.Name = "VALVIVEXBackup_EmExecucaoPanelControl"
        Me.VALVIVEXBackup_EmExecucaoPanelControl.Size = New System.Drawing.Size(760, 116)
        Me.VALVIVEXBackup_EmExecucaoPanelControl.TabIndex = 6
        Me.VALVIVEXBackup_EmExecucaoPanelControl.Visible = False
        '
        'VALVIVEXBackup_FinalizarSimpleButton
        '
        Me.VALVIVEXBackup_FinalizarSimpleButton.Location = New System.Drawing.Point(299, 58)
        Me.VALVIVEXBackup_FinalizarSimpleButton.Name = "VALVIVEXBackup_FinalizarSimpleButton"
        Me.VALVIVEXBackup_FinalizarSimpleButton.Size = New System.Drawing.Size(177, 23)
        Me.VALVIVEXBackup_FinalizarSimpleButton.TabIndex = 5
        Me.VALVIVEXBackup_FinalizarSimpleButton.Text = "Finalizar o VALVIVEX Backup"
        '
        'VALVIVEXBackup_InfoLabelControl
        '
        Me.VALVIVEXBackup_InfoLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VALVIVEXBackup_InfoLabelControl.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.VALVIVEXBackup_InfoLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.VALVIVEXBackup_InfoLabelControl.Location = New System.Drawing.Point(5, 36)
        Me.VALVIVEXBackup_InfoLabelControl.Name = "VALVIVEXBackup_InfoLabelControl"
        Me.VALVIVEXBackup_InfoLabelControl.Size = New System.Drawing.Size(750, 16)
        Me.VALVIVEXBackup_InfoLabelControl.TabIndex = 4
        Me.VALVIVEXBackup_InfoLabelControl.Text = "O VALVIVEX Backup está em execução. Deseja finalizá-lo?"
        '
        'InfoLabelControl
        '
        Me.InfoLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLabelControl.Location = New System.Drawing.Point(20, 20)
        Me.InfoLabelControl.Name = "InfoLabelControl"
        Me.InfoLabelControl.Size = New System.Drawing.Size(235, 16)
        Me.InfoLabelControl.TabIndex = 5
        Me.InfoLabelControl.Text = "Verificando condições da desinstalação..."
        '
        'NextSimpleButton
        '
        Me.NextSimpleButton.Enabled = False
        Me.NextSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.NextSimpleButton.Name = "NextSimpleButton"
        Me.NextSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.NextSimpleButton.TabIndex = 7
        Me.NextSimpleButton.Text = "Continuar"
        '
        'VALVIVEXBackup_ForcaDesinstalacaoSimpleButton
        '
        Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Location = New System.Drawing.Point(482, 58)
        Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Name = "VALVIVEXBackup_ForcaDesinstalacaoSimpleButton"
        Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Size = New System.Drawing.Size(177, 23)
        Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.TabIndex = 6
        Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Text = "Forçar a desinstalação"
        Me.VALVIVEXBackup_ForcaDesinstalacaoSimpleButton.Visible = False
        '
        'RemoverProdutoVerificacaoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.NextSimpleButton)
        Me.Controls.Add(Me.VALVIVEXBackup_EmExecucaoPanelControl)
        Me.Controls.Add(Me.InfoLabelControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RemoverProdutoVerificacaoForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VALVIVEX Instalador"
        CType(Me.VALVIVEXBackup_EmExecucaoPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VALVIVEXBackup_EmExecucaoPanelControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents VALVIVEXBackup_EmExecucaoPanelControl As DevExpress.XtraEditors.PanelControl
    Friend WithEvents VALVIVEXBackup_FinalizarSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents VALVIVEXBackup_InfoLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents InfoLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents FinalizaVALVIVEXBackupBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents VALVIVEXBackup_ForcaDesinstalacaoSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
