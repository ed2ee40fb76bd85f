<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdicionarProdutoPosInstalacaoSucessoForm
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
        InfoLabelControl = New DevExpress.XtraEditors.LabelControl()
        NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        SuspendLayout()
        ' 
        ' InfoLabelControl
        ' 
        InfoLabelControl.Appearance.Font = New Font("Tahoma", 14.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        InfoLabelControl.Appearance.Options.UseFont = True
        InfoLabelControl.Location = New Point(203, 269)
        InfoLabelControl.Name = "InfoLabelControl"
        InfoLabelControl.Size = New Size(378, 23)
        InfoLabelControl.TabIndex = 4
        InfoLabelControl.Text = "A instalação foi concluída com sucesso!"
        ' 
        ' NextSimpleButton
        ' 
        NextSimpleButton.Location = New Point(697, 526)
        NextSimpleButton.Name = "NextSimpleButton"
        NextSimpleButton.Size = New Size(75, 23)
        NextSimpleButton.TabIndex = 5
        NextSimpleButton.Text = "Fechar"
        ' 
        ' AdicionarProdutoPosInstalacaoSucessoForm
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(784, 561)
        Controls.Add(NextSimpleButton)
        Controls.Add(InfoLabelControl)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        Name = "AdicionarProdutoPosInstalacaoSucessoForm"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Text = "VALVIVEX Instalador"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents InfoLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton

End Class
