<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BaixandoAutoAtualizacao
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
        Me.components = New System.ComponentModel.Container()
        Me.InfoProgressBarControl = New DevExpress.XtraEditors.ProgressBarControl()
        Me.InfoLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.DLSpeedLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.DLSpeedTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.InfoProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InfoProgressBarControl
        '
        Me.InfoProgressBarControl.Location = New System.Drawing.Point(12, 31)
        Me.InfoProgressBarControl.Name = "InfoProgressBarControl"
        Me.InfoProgressBarControl.Size = New System.Drawing.Size(310, 18)
        Me.InfoProgressBarControl.TabIndex = 0
        '
        'InfoLabelControl
        '
        Me.InfoLabelControl.Location = New System.Drawing.Point(12, 12)
        Me.InfoLabelControl.Name = "InfoLabelControl"
        Me.InfoLabelControl.Size = New System.Drawing.Size(113, 13)
        Me.InfoLabelControl.TabIndex = 1
        Me.InfoLabelControl.Text = "Baixando atualização..."
        '
        'DLSpeedLabelControl
        '
        Me.DLSpeedLabelControl.Appearance.Options.UseTextOptions = True
        Me.DLSpeedLabelControl.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DLSpeedLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.DLSpeedLabelControl.Location = New System.Drawing.Point(12, 55)
        Me.DLSpeedLabelControl.Name = "DLSpeedLabelControl"
        Me.DLSpeedLabelControl.Size = New System.Drawing.Size(310, 13)
        Me.DLSpeedLabelControl.TabIndex = 2
        '
        'DLSpeedTimer
        '
        Me.DLSpeedTimer.Enabled = True
        Me.DLSpeedTimer.Interval = 1000
        '
        'BaixandoAutoAtualizacao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(334, 80)
        Me.Controls.Add(Me.DLSpeedLabelControl)
        Me.Controls.Add(Me.InfoLabelControl)
        Me.Controls.Add(Me.InfoProgressBarControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "BaixandoAutoAtualizacao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Atualização do VALVIVEX Instalador"
        CType(Me.InfoProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents InfoProgressBarControl As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents InfoLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DLSpeedLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DLSpeedTimer As System.Windows.Forms.Timer
End Class
