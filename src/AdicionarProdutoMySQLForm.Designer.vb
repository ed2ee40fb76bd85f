<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdicionarProdutoMySQLForm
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
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.MySQLInstallerSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.MySQLPictureEdit = New DevExpress.XtraEditors.PictureEdit()
        CType(Me.MySQLPictureEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(20, 20)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(475, 32)
        Me.LabelControl2.TabIndex = 3
        Me.LabelControl2.Text = "Toda a instalação e manutenção de aplicativos MySQL é feita pelo MySQL Installer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Clique no botão abaixo para iniciá-lo."
        '
        'MySQLInstallerSimpleButton
        '
        Me.MySQLInstallerSimpleButton.Location = New System.Drawing.Point(314, 273)
        Me.MySQLInstallerSimpleButton.Name = "MySQLInstallerSimpleButton"
        Me.MySQLInstallerSimpleButton.Size = New System.Drawing.Size(157, 51)
        Me.MySQLInstallerSimpleButton.TabIndex = 4
        Me.MySQLInstallerSimpleButton.Text = "Iniciar MySQL Installer"
        '
        'MySQLPictureEdit
        '
        Me.MySQLPictureEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.MySQLPictureEdit.EditValue = My.Resources.Resources.mysql_logo
        Me.MySQLPictureEdit.Location = New System.Drawing.Point(283, 131)
        Me.MySQLPictureEdit.Name = "MySQLPictureEdit"
        Me.MySQLPictureEdit.Properties.AllowFocused = False
        Me.MySQLPictureEdit.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.MySQLPictureEdit.Properties.ReadOnly = True
        Me.MySQLPictureEdit.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.MySQLPictureEdit.Properties.ShowMenu = False
        Me.MySQLPictureEdit.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze
        Me.MySQLPictureEdit.Properties.ZoomAccelerationFactor = 1.0R
        Me.MySQLPictureEdit.Size = New System.Drawing.Size(219, 136)
        Me.MySQLPictureEdit.TabIndex = 5
        '
        'AdicionarProdutoMySQLForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.MySQLPictureEdit)
        Me.Controls.Add(Me.MySQLInstallerSimpleButton)
        Me.Controls.Add(Me.LabelControl2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdicionarProdutoMySQLForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VALVIVEX Instalador"
        CType(Me.MySQLPictureEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents MySQLInstallerSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MySQLPictureEdit As DevExpress.XtraEditors.PictureEdit
End Class
