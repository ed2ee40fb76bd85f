' Job 4 (product details) and the list of installed products read from the registry.

Public Class ProdutosInstaladosTestes

    ''' <summary>
    ''' Upgrade code shared by the catalogued 0.9.0 version and by the product outside the
    ''' catalogue, so both rows are classified against one product.
    ''' </summary>
    Const ESQUEMAS = "{63B65DD8-2893-4ECA-B40A-49FB9B41248A}"
    ' Made up: an older Esquemas XSD (0.9.0) and a "MySQL Server T1" in the test's catalogue, an
    ' Esquemas XSD outside the catalogue, SOFTWARE\VALVIVEX entries.
    Const ESQUEMAS_0_9_0 = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E01}"
    ''' <summary>
    ''' Product code that the catalogue written by AbreMainForm does not list.
    ''' </summary>
    Const ESQUEMAS_FORA = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E02}"
    Const MYSQL = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E06}"
    Const MYSQL_8_0_1 = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E03}"
    ''' <summary>
    ''' Product code written only under a SOFTWARE\VALVIVEX key, with no Uninstall entry.
    ''' </summary>
    Const AVULSO = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E04}"

    ''' <summary>The main window, loaded over the test's catalogue.</summary>
    Private Function AbreMainForm() As MainForm
        ' A fresh common folder makes the catalogue written next the one the form loads.
        NovaPastaComum()
        ' Catalogue dated 2026-01-15 with three entries: a 0.9.0 version under ESQUEMAS, a name
        ' for MYSQL, and MYSQL's only version 8.0.1.
        GravaCatalogo("2026-01-15T12:00:00",
            $"<VersoesProdutos><UpgradeCode>{ESQUEMAS}</UpgradeCode><ProductCode>{ESQUEMAS_0_9_0}</ProductCode><Versao>0.9.0</Versao><DataHoraPublicacao>2025-06-01T08:00:00</DataHoraPublicacao></VersoesProdutos>" &
            $"<CatalogoProdutos><UpgradeCode>{MYSQL}</UpgradeCode><Nome>MySQL Server T1</Nome></CatalogoProdutos>" &
            $"<VersoesProdutos><UpgradeCode>{MYSQL}</UpgradeCode><ProductCode>{MYSQL_8_0_1}</ProductCode><Versao>8.0.1</Versao><DataHoraPublicacao>2025-06-01T08:00:00</DataHoraPublicacao></VersoesProdutos>")
        ' The caller owns the returned form and disposes of it with Using.
        Dim principal As New MainForm
        principal.Show()
        Esperar(Function() principal.CatalogoLabel.Text <> "")
        Return principal
    End Function

    Private Function Linha(principal As MainForm, productCode As String) As DataRow
        ' Rows.Find looks the row up by product code through the table's primary key and gives
        ' Nothing when no row has it.
        Return CType(principal.ProdutosInstaladosGridControl.DataSource, DataTable).Rows.Find(productCode)
    End Function

    <Fact>
    Sub SelecionarProdutoMostraSeusDetalhesEHabilitaOsBotoes()
        Using registro As New Registro
            ' InstallDate is stored as yyyyMMdd, so 20260110 is shown below as 10/01/2026.
            registro.Produto(ESQUEMAS, ESQUEMAS_0_9_0, "InstallLocation", "/opt/esquemas", "InstallDate", "20260110", "UninstallString", "MsiExec.exe /X" & ESQUEMAS_0_9_0)
            ' No Uninstall key: nothing to show.
            registro.Escreve("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes\" & Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(ESQUEMAS)), Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(ESQUEMAS_FORA)), "")
            registro.Produto(MYSQL, MYSQL_8_0_1, "InstallLocation", "/opt/mysql", "InstallDate", "20250102", "UninstallString", "/opt/mysql/remove x")
            Using principal = AbreMainForm()
                FocaProdutoInstalado(principal, ESQUEMAS_FORA)
                Assert.True(principal.InfosNaoEncontradasPanel.Visible)

                ' Switching from the detail-less row to a full one must hide the not-found panel
                ' again.
                FocaProdutoInstalado(principal, ESQUEMAS_0_9_0)
                Assert.False(principal.InfosNaoEncontradasPanel.Visible)
                Assert.Equal("/opt/esquemas", principal.DirInstalacaoLabel.Text)
                Assert.Equal("10/01/2026", principal.DataInstalacaoLabel.Text)
                Assert.True(principal.RemoverProdutoSimpleButton.Enabled)
                ' The Remover button carries the uninstall string in its Tag, which the remove
                ' handler later runs.
                Assert.Equal("MsiExec.exe /X" & ESQUEMAS_0_9_0, principal.RemoverProdutoSimpleButton.Tag)
                Assert.True(principal.AtualizarProdutoSimpleButton.Enabled)
                ' Atualizar is on because a newer version is known for this upgrade code;
                ' Modificar stays off here but turns on for the MYSQL row below.
                Assert.False(principal.ModificarSimpleButton.Enabled)
                ' A row with no details keeps no button of the row before it.
                FocaProdutoInstalado(principal, ESQUEMAS_FORA)
                ' Both buttons go off and the Tag is cleared, so a later click cannot run the
                ' earlier row's uninstaller.
                Assert.Equal({False, False, Nothing}, {principal.RemoverProdutoSimpleButton.Enabled, principal.AtualizarProdutoSimpleButton.Enabled, principal.RemoverProdutoSimpleButton.Tag})

                FocaProdutoInstalado(principal, MYSQL_8_0_1)
                Assert.Equal("/opt/mysql", principal.DirInstalacaoLabel.Text)
                ' 20250102 traces to 02/01/2025.
                Assert.Equal("02/01/2025", principal.DataInstalacaoLabel.Text)
                Assert.True(principal.ModificarSimpleButton.Enabled)
                ' Atualizar stays off because 8.0.1 is the catalogue's only version for MYSQL.
                Assert.False(principal.AtualizarProdutoSimpleButton.Enabled)
                FocaProdutoInstalado(principal, ESQUEMAS_FORA)
                Assert.Equal({False, False}, {principal.RemoverProdutoSimpleButton.Enabled, principal.ModificarSimpleButton.Enabled})
            End Using
        End Using
    End Sub

    <Fact>
    Sub CarregaProdutosInstaladosClassificaOsProdutosDoRegistro()
        Using registro As New Registro
            ' The row's Versao is expected as 8.0.1 from the catalogue, not this DisplayVersion of
            ' 9.9.9.
            registro.Produto(MYSQL, MYSQL_8_0_1, "DisplayVersion", "9.9.9")
            ' No DisplayVersion is written, so 0.9.0 can only come from the catalogue.
            registro.Produto(ESQUEMAS, ESQUEMAS_0_9_0)
            ' With no catalogue entry for this code, DisplayVersion 0.5.0 is what the row shows.
            registro.Produto(ESQUEMAS, ESQUEMAS_FORA, "DisplayVersion", "0.5.0")
            registro.Produto("{7482C3AD-DFE0-4283-8D5A-D3699E80F8ED}", "{AC8F59C6-2C33-436E-84E0-67239EF7E9BA}")
            ' Only a key name and its values: the row's name is taken from the key name and its
            ' version from Version.
            registro.Escreve("SOFTWARE\VALVIVEX\velrivan avulso t1", "ProductCode", AVULSO, "Version", "2.3.4")
            Using principal = AbreMainForm()
                Dim atual = Linha(principal, MYSQL_8_0_1)
                ' Atualizavel goes through Geral.valorNulo with False given as the fallback.
                Assert.Equal({"MySQL Server T1", "8.0.1", "X86", True, False}, {atual("Nome"), atual("Versao"), atual("Arquitetura"), atual("Catalogado"), Geral.valorNulo(atual("Atualizavel"), False)})
                Dim antigo = Linha(principal, ESQUEMAS_0_9_0)
                Assert.Equal({"0.9.0", True, True}, {antigo("Versao"), antigo("Catalogado"), antigo("Atualizavel")})
                Dim fora = Linha(principal, ESQUEMAS_FORA)
                ' An uncatalogued row keeps Catalogado and Atualizavel as DBNull rather than
                ' False.
                Assert.Equal({"VALVIVEX Esquemas XSD", "0.5.0", DBNull.Value, DBNull.Value}, {fora("Nome"), fora("Versao"), fora("Catalogado"), fora("Atualizavel")})
                Assert.NotNull(fora("ImagemStatus"))
                ' retornaVersao depends on the row's Arquitetura: X64 gives the stored version,
                ' ARM gives "?????".
                fora("Arquitetura") = "X64"
                Assert.Equal("0.5.0", principal.retornaVersao(fora, Nothing))
                fora("Arquitetura") = "ARM"
                Assert.Equal("?????", principal.retornaVersao(fora, Nothing))
                Dim entrada = Linha(principal, AVULSO)
                ' Architecture is X86 for this entry, as for the MYSQL row.
                Assert.Equal({"velrivan avulso t1", "2.3.4", "X86"}, {entrada("Nome"), entrada("Versao"), entrada("Arquitetura")})

                ' The tool's catalogue row is left out. (Its SOFTWARE\VALVIVEX\VALVIVEX Instalador entry
                ' cannot be checked here: Mono's registry gives key names back in lower case.)
                Assert.Null(Linha(principal, "{AC8F59C6-2C33-436E-84E0-67239EF7E9BA}"))
            End Using
        End Using
    End Sub
End Class
