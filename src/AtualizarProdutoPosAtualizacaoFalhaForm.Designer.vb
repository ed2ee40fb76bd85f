<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AtualizarProdutoPosAtualizacaoFalhaForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.InfoLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.NextSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.SuspendLayout()
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(335, 301)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(114, 23)
        Me.SimpleButton1.TabIndex = 11
        Me.SimpleButton1.Text = "Mais informações"
        Me.SimpleButton1.Visible = False
        '
        'InfoLabelControl
        '
        Me.InfoLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLabelControl.Location = New System.Drawing.Point(203, 269)
        Me.InfoLabelControl.Name = "InfoLabelControl"
        Me.InfoLabelControl.Size = New System.Drawing.Size(378, 23)
        Me.InfoLabelControl.TabIndex = 10
        Me.InfoLabelControl.Text = "A atualização falhou! Tente novamente."
        '
        'NextSimpleButton
        '
        Me.NextSimpleButton.Location = New System.Drawing.Point(697, 526)
        Me.NextSimpleButton.Name = "NextSimpleButton"
        Me.NextSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.NextSimpleButton.TabIndex = 9
        Me.NextSimpleButton.Text = "Fechar"
        '
        'AtualizarProdutoPosAtualizacaoFalhaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.InfoLabelControl)
        Me.Controls.Add(Me.NextSimpleButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AtualizarProdutoPosAtualizacaoFalhaForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VALVIVEX Instalador"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents InfoLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents NextSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
