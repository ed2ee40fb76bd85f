''' <summary>
''' Checks the main window's first start with an empty common folder: it writes a catalogue file,
''' shows its date, reports once that the catalogue could not be loaded, and lists the one registry
''' product by name.
''' </summary>
Public Class InicioTestes

    <Fact>
    Sub PrimeiroInicioBuscaOCatalogoMostraSuaDataEListaOsInstalados()
        Dim pasta = NovaPastaComum()
        Using registro As New Registro, respostas As New Respostas(DialogResult.Yes)
            registro.Produto("{85E0A69D-A3AC-4E79-853F-E62954F8EE00}", "{8C55B3CF-0CB7-43D2-B5AB-E9BFBAF4892C}", "InstallLocation", "/opt/exemplo")
            Using principal As New MainForm
                principal.Show()
                ' The label turns non-empty only once loading ends, so every assert below waits on
                ' it.
                Esperar(Function() principal.CatalogoLabel.Text <> "")
                Assert.True(File.Exists(pasta & "catalogo.valvivex"))
                Assert.Equal("15/01/2026", principal.CatalogoLabel.Text)
                Assert.StartsWith("Não foi possível carregar o catálogo", respostas.Textos.Single())
                Dim linhas = CType(principal.ProdutosInstaladosGridControl.DataSource, DataTable).Rows
                Assert.Equal("VALVIVEX Exemplo", linhas.Cast(Of DataRow).Single()("Nome"))
            End Using
        End Using
    End Sub
End Class
