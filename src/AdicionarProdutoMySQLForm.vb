' Starts maintenance through the locally installed MySQL Installer when its button is clicked. If
' the console tool exists, it first refreshes the community catalog silently. It then runs the
' graphical installer with "Community" and closes the form when that program exits. Both waits
' happen inside the click handler, so the handler returns only after the processes end.
Imports System.IO

Public Class AdicionarProdutoMySQLForm

    Sub New()

        InitializeComponent()

    End Sub

    Private Sub MySQLInstallerSimpleButton_Click(sender As Object, e As EventArgs) Handles MySQLInstallerSimpleButton.Click

        ' This stops a second run from starting; the button is enabled again only when the
        ' installer is not found or cannot be started.
        MySQLInstallerSimpleButton.Enabled = False

        ' The folder is under the 32-bit Program Files folder and ends with a backslash, so
        ' executable names can be appended directly.
        Dim pasta As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\MySQL\MySQL Installer for Windows\"
        ' The catalog update is optional. Without the console tool, the handler goes straight to
        ' the graphical installer check.
        If File.Exists(pasta & "MySQLInstallerConsole.exe") Then

            MySQLInstallerSimpleButton.Text = "Atualizando catálogo"

            Dim mysqlInstallerConsole As New Process
            mysqlInstallerConsole.StartInfo.FileName = pasta & "MySQLInstallerConsole.exe"
            mysqlInstallerConsole.StartInfo.Arguments = "Community Update -silent"
            mysqlInstallerConsole.StartInfo.CreateNoWindow = True
            mysqlInstallerConsole.StartInfo.UseShellExecute = False
            mysqlInstallerConsole.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' Errors from starting or waiting are ignored, so a failed catalog update still leads
            ' to the graphical installer step.
            Try
                mysqlInstallerConsole.Start()
                mysqlInstallerConsole.WaitForExit()
            Catch ex As Exception
            End Try
            mysqlInstallerConsole.Dispose()

        End If

        ' Only this executable decides between running the installer and showing the not-found
        ' message.
        If File.Exists(pasta & "MySQLInstaller.exe") Then

            MySQLInstallerSimpleButton.Text = "MySQL Installer em execução"

            Try
                Dim mysqlInstaller As Process = Process.Start(pasta & "MySQLInstaller.exe", "Community")
                mysqlInstaller.WaitForExit()
                mysqlInstaller.Dispose()
            Catch ex As Exception
                MsgBox("Não foi possível iniciar o MySQL Installer." & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
                MySQLInstallerSimpleButton.Text = "Iniciar MySQL Installer"
                MySQLInstallerSimpleButton.Enabled = True
                Exit Sub
            End Try

            ' Reached only after the installer process has exited without an exception.
            Me.Close()

        Else
            MsgBox("Não foi possível encontrar o MySQL Installer." & vbNewLine & "Por favor, faça a manutenção manualmente.", MsgBoxStyle.Exclamation, "VALVIVEX Instalador")
            MySQLInstallerSimpleButton.Text = "Iniciar MySQL Installer"
            MySQLInstallerSimpleButton.Enabled = True
        End If

    End Sub

End Class
