' Job 7, adding MySQL Server: MySQL Installer as its requisite (the manifest from MySQL's server,
' its state from the registry), then MySQL Installer's console update and MySQL Installer.
Public Class AdicionarMySQLTestes
    Inherits TesteQueLimpa

    Const Installer = "{18B94B70-06F1-4AC0-B308-37280DB868C2}", InstallerProduto = "{5D0C3A51-7E2B-4F69-9A1D-2B7C8E4F6A10}"

    <Fact>
    Sub ComOInstallerAtualRodaAAtualizacaoDoConsoleEOInstaller()
        Dim pasta = NovoInicio()
        ' Where the form looks for MySQL Installer (Program Files (x86) is empty under Mono).
        Dim pastaMySQL = (Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\MySQL\MySQL Installer for Windows\").Replace("\"c, "/"c)
        Dim raiz = pastaMySQL.TrimEnd("/"c)
        Do While Not Directory.Exists(Path.GetDirectoryName(raiz))
            raiz = Path.GetDirectoryName(raiz)
        Loop
        Dim existia = Directory.Exists(raiz)
        Dim chamadas = pasta & "chamadas"
        Script(pastaMySQL & "MySQLInstallerConsole.exe", "echo ""console $*"" >> '" & chamadas & "'")
        Script(pastaMySQL & "MySQLInstaller.exe", "echo ""installer $*"" >> '" & chamadas & "'")
        Using registro As New Registro, requisitos As New RequisitosGerenciamentoMySQLForm
            Try
                registro.Produto(Installer, InstallerProduto, "DisplayVersion", "1.6.0.0")
                requisitos.Show()
                Esperar(Function() requisitos.NextSimpleButton.Enabled)
                Dim lista = requisitos.RequisitosGridView
                Assert.Equal("MySQL Installer", lista.GetRowCellValue(0, "Nome"))
                Assert.Equal("1.6.0.0", lista.GetRowCellValue(0, "Versao"))
                Assert.Equal("1.6.0.0", lista.GetRowCellValue(0, "VersaoInstalada"))
                Assert.Same(requisitos.AcoesDesativadoRepositoryItemButtonEdit, EditorDaCelula(lista, 0, requisitos.AcoesGridColumn))
                Using condutor As New Condutor(
                    Sub(f)
                        Dim mysql = TryCast(f, AdicionarProdutoMySQLForm)
                        If mysql IsNot Nothing AndAlso mysql.MySQLInstallerSimpleButton.Enabled Then ClicaDepois(mysql.MySQLInstallerSimpleButton)
                    End Sub)
                    requisitos.NextSimpleButton.PerformClick()
                End Using
                ' MySQLInstallerConsole.exe is found, but Mono cannot start it: with UseShellExecute
                ' False it does not map the form's backslash path. Only MySQL Installer's run is seen.
                Assert.Equal({"installer Community"}, File.ReadAllLines(chamadas))
                Assert.Equal(DialogResult.Cancel, requisitos.DialogResult)
                ' A MySQL Installer that can't be started is reported, and the button is given back.
                File.Delete(pastaMySQL & "MySQLInstaller.exe")
                File.WriteAllText(pastaMySQL & "MySQLInstaller.exe", "")
                Using respostas As New Respostas, mysql As New AdicionarProdutoMySQLForm
                    mysql.Show()
                    mysql.MySQLInstallerSimpleButton.PerformClick()
                    Assert.StartsWith("Não foi possível iniciar o MySQL Installer.", respostas.Textos.Single())
                    Assert.True(mysql.MySQLInstallerSimpleButton.Enabled)
                End Using
            Finally
                If existia Then
                    File.Delete(pastaMySQL & "MySQLInstallerConsole.exe")
                    File.Delete(pastaMySQL & "MySQLInstaller.exe")
                Else
                    Directory.Delete(raiz, True)
                End If
            End Try
        End Using
    End Sub

    <Fact>
    Sub SemOInstallerPedeInstalarEOBaixaDoMySQLDeVersaoAntigaPedeAtualizar()
        Dim pasta = NovoInicio()
        Using registro As New Registro, requisitos As New RequisitosGerenciamentoMySQLForm
            requisitos.Show()
            Dim lista = requisitos.RequisitosGridView
            Esperar(Function() Not IsDBNull(If(lista.GetRowCellValue(0, "StatusAcoes"), DBNull.Value)) AndAlso Not requisitos.RequisitosBackgroundWorker.IsBusy)
            Assert.Equal("Nenhuma", lista.GetRowCellValue(0, "VersaoInstalada"))
            Assert.Same(requisitos.AcoesInstalarRepositoryItemButtonEdit, EditorDaCelula(lista, 0, requisitos.AcoesGridColumn))
            Assert.False(requisitos.NextSimpleButton.Enabled)
            ' Instalar: found by its SHA1 once downloaded from MySQL's server, then installed.
            Assert.True(InstalaPrimeiroRequisito(lista, requisitos.AcoesGridColumn, Sub() registro.Produto(Installer, InstallerProduto, "DisplayVersion", "1.6.0.0")))
            Assert.Equal("2C8506C9AA6DB995F3276596957A83BAA097966F", retornaSHA1Arquivo(pasta & "Downloads/mysql-installer-community-1.6.0.0.msi"))
            Esperar(Function() requisitos.NextSimpleButton.Enabled)
            Assert.Equal("1.6.0.0", lista.GetRowCellValue(0, "VersaoInstalada"))
            ' An older MySQL Installer asks for Atualizar, and does not hold Continuar back.
            registro.Escreve("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & InstallerProduto, "DisplayVersion", "1.5.0.0")
            Using antigo As New RequisitosGerenciamentoMySQLForm
                antigo.Show()
                Esperar(Function() antigo.NextSimpleButton.Enabled)
                Assert.Equal("1.5.0.0", antigo.RequisitosGridView.GetRowCellValue(0, "VersaoInstalada"))
                Assert.Same(antigo.AcoesAtualizarRepositoryItemButtonEdit, EditorDaCelula(antigo.RequisitosGridView, 0, antigo.AcoesGridColumn))
            End Using
        End Using
    End Sub
End Class
