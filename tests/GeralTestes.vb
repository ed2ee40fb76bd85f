' Geral's rules: packed GUIDs of the installer's registry keys, readable sizes, file digests.
Public Class GeralTestes
    ''' <summary>
    ''' The three codes differ only in their last digit, so a mix-up between upgrade code and
    ''' product codes shows in the asserts.
    ''' </summary>
    Const UPGRADE = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E10}"
    Const PRODUTO_A = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E11}"
    Const PRODUTO_B = "{5D0C4E71-3A2B-4C8D-9E1F-0A1B2C3D4E12}"
    ''' <summary>
    ''' Registry path under which Windows Installer lists, per packed upgrade code, the packed codes
    ''' of its installed products.
    ''' </summary>
    Const UPGRADE_CODES = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes\"

    <Fact>
    Sub ConverteGuidDeEParaOFormatoDoRegistro()
        ' Packed form: the first three groups are reversed whole (12345678 to 87654321, 9ABC to
        ' CBA9, DEF0 to 0FED), then each of the last eight bytes swaps its nibbles (12 to 21, F0
        ' to 0F).
        Dim guid = System.Guid.Parse("12345678-9ABC-DEF0-1234-56789ABCDEF0")
        Assert.Equal("87654321CBA90FED21436587A9CBED0F", Geral.RegistryHelper.ConvertToRegistryFormat(guid).ToUpper())
        Assert.Equal(guid, Geral.RegistryHelper.ConvertFromRegistryFormat("87654321CBA90FED21436587A9CBED0F"))
        Assert.Equal(guid, Geral.RegistryHelper.ConvertFromRegistryFormat("87654321cba90fed21436587a9cbed0f"))
        ' 31 hex digits, one short, must be refused rather than padded.
        Assert.Throws(Of FormatException)(Function() Geral.RegistryHelper.ConvertFromRegistryFormat("87654321CBA90FED21436587A9CBED0"))
        Assert.Throws(Of FormatException)(Function() Geral.RegistryHelper.ConvertFromRegistryFormat(Nothing))
    End Sub

    <Fact>
    Sub AchaNoRegistroOsProdutosDeUmUpgradeCodeEOUpgradeCodeDeUmProduto()
        ' Starting with Guid.Empty shows that UpgradeCodeInstalado adds to the list it is given
        ' instead of replacing it.
        Dim produtos As New List(Of Guid) From {Guid.Empty}
        Assert.False(Geral.RegistryHelper.UpgradeCodeInstalado(Guid.Parse(UPGRADE), produtos))
        Assert.False(Geral.RegistryHelper.GetUpgradeCode(Guid.Parse(PRODUTO_A)).HasValue)
        Using registro As New Registro
            ' As Windows Installer writes them: upper case.
            registro.Escreve(UPGRADE_CODES & Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(UPGRADE)).ToUpper(),
                             Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(PRODUTO_A)).ToUpper(), "",
                             Geral.RegistryHelper.ConvertToRegistryFormat(Guid.Parse(PRODUTO_B)).ToUpper(), "")
            ' Both packed value names under the upgrade code's key are unpacked back to product
            ' GUIDs.
            Assert.True(Geral.RegistryHelper.UpgradeCodeInstalado(Guid.Parse(UPGRADE), produtos))
            Assert.Equal({Guid.Empty, Guid.Parse(PRODUTO_A), Guid.Parse(PRODUTO_B)}, produtos.OrderBy(Function(g) g.ToString()))
            ' The reverse lookup goes from a product to the upgrade code whose key lists it.
            Assert.Equal(Guid.Parse(UPGRADE), Geral.RegistryHelper.GetUpgradeCode(Guid.Parse(PRODUTO_B)))
        End Using
    End Sub

    <Fact>
    Sub PegaBytesLegivelUsaAUnidadeDoTamanho()
        Assert.Equal("512 B", Geral.PegaBytesLegivel(512))
        ' 1023 stays in bytes; the unit changes only at 1024.
        Assert.Equal("1023 B", Geral.PegaBytesLegivel(1023))
        Assert.Equal("1 KB", Geral.PegaBytesLegivel(1024))
        Assert.Equal("1.5 KB", Geral.PegaBytesLegivel(1536))
        Assert.Equal("1.5 MB", Geral.PegaBytesLegivel(1572864))
        Assert.Equal("2 GB", Geral.PegaBytesLegivel(2L << 30))
        ' 5 << 38 is 5 × 2^38, which is 1.25 × 2^40, so 1.25 TB.
        Assert.Equal("1.25 TB", Geral.PegaBytesLegivel(5L << 38))
        Assert.Equal("1 EB", Geral.PegaBytesLegivel(1L << 60))
        ' Negative sizes keep their sign and scale like positive ones.
        Assert.Equal("-1.5 MB", Geral.PegaBytesLegivel(-1572864))
        Assert.Equal("-512 B", Geral.PegaBytesLegivel(-512))
    End Sub

    <Fact>
    Sub DigestosDeArquivoEmHexadecimalMaiusculo()
        Dim arquivo = Path.GetTempFileName()
        Try
            File.WriteAllText(arquivo, "abc")
            ' The published MD5 and SHA-1 digests of "abc", expected as upper-case hex.
            Assert.Equal("900150983CD24FB0D6963F7D28E17F72", Geral.retornaMD5Arquivo(arquivo))
            Assert.Equal("A9993E364706816ABA3E25717850C26C9CD0D89D", Geral.retornaSHA1Arquivo(arquivo))
        Finally
            File.Delete(arquivo)
        End Try
    End Sub
End Class
