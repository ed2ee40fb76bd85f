<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RequisitosInstalacaoEsquemasXSD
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.PastaInstalacaoButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.PastaInstalacaoButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(327, 16)
        Me.LabelControl2.TabIndex = 8
        Me.LabelControl2.Text = "Informe a pasta configurada nos parâmetros do sistema:"
        '
        'PastaInstalacaoButtonEdit
        '
        Me.PastaInstalacaoButtonEdit.Location = New System.Drawing.Point(20, 42)
        Me.PastaInstalacaoButtonEdit.Name = "PastaInstalacaoButtonEdit"
        Me.PastaInstalacaoButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.PastaInstalacaoButtonEdit.Size = New System.Drawing.Size(455, 20)
        Me.PastaInstalacaoButtonEdit.TabIndex = 9
        '
        'NextSimpleButton
        '
        Me.NextSimpleButton.Enabled = False
        Me.NextSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.NextSimpleButton.Name = "NextSimpleButton"
        Me.NextSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.NextSimpleButton.TabIndex = 10
        Me.NextSimpleButton.Text = "Continuar"
        '
        'RequisitosInstalacaoEsquemasXSD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.NextSimpleButton)
        Me.Controls.Add(Me.PastaInstalacaoButtonEdit)
        Me.Controls.Add(Me.LabelControl2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RequisitosInstalacaoEsquemasXSD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Instalação VALVIVEX Esquemas XSD"
        CType(Me.PastaInstalacaoButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PastaInstalacaoButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
