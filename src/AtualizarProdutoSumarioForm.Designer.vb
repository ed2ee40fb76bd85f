<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AtualizarProdutoSumarioForm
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
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.VersaoAtualizadaLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.VersaoInstaladaLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(316, 16)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Verifique as informações abaixo e clique em Continuar."
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.VersaoAtualizadaLabelControl)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.VersaoInstaladaLabelControl)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Location = New System.Drawing.Point(13, 43)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(759, 128)
        Me.PanelControl1.TabIndex = 2
        '
        'VersaoAtualizadaLabelControl
        '
        Me.VersaoAtualizadaLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersaoAtualizadaLabelControl.Location = New System.Drawing.Point(20, 89)
        Me.VersaoAtualizadaLabelControl.Name = "VersaoAtualizadaLabelControl"
        Me.VersaoAtualizadaLabelControl.Size = New System.Drawing.Size(0, 19)
        Me.VersaoAtualizadaLabelControl.TabIndex = 5
        '
        'LabelControl4
        '
        Me.LabelControl4.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl4.Location = New System.Drawing.Point(20, 67)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(84, 16)
        Me.LabelControl4.TabIndex = 4
        Me.LabelControl4.Text = "Para a versão:"
        '
        'VersaoInstaladaLabelControl
        '
        Me.VersaoInstaladaLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersaoInstaladaLabelControl.Location = New System.Drawing.Point(20, 42)
        Me.VersaoInstaladaLabelControl.Name = "VersaoInstaladaLabelControl"
        Me.VersaoInstaladaLabelControl.Size = New System.Drawing.Size(0, 19)
        Me.VersaoInstaladaLabelControl.TabIndex = 3
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(230, 16)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Você está prestes a atualizar o produto:"
        '
        'NextSimpleButton
        '
        Me.NextSimpleButton.Enabled = False
        Me.NextSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.NextSimpleButton.Name = "NextSimpleButton"
        Me.NextSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.NextSimpleButton.TabIndex = 3
        Me.NextSimpleButton.Text = "Continuar"
        '
        'AtualizarProdutoSumarioForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.NextSimpleButton)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.LabelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AtualizarProdutoSumarioForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VALVIVEX Instalador"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents VersaoAtualizadaLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents VersaoInstaladaLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
