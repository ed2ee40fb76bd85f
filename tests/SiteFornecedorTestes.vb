' Job 10: double-clicking the logo opens the vendor's site in the default browser.
Public Class SiteFornecedorTestes

    ' Mono (6.8 here) shell-executes a URL by first looking for it as a program on PATH: the
    ' name "http://www.fornecedor.example" resolves to <dir>/http:/www.fornecedor.example. Its
    ' xdg-open fallback is never run by this build (the handler is found, then dropped), so the
    ' fake browser is put where Mono looks first.
    <Fact>
    Sub DuploCliqueNoLogoAbreOSiteDoFornecedor()
        Dim pasta = NovaPastaComum()
        Dim saida = pasta & "navegador.txt"
        Script(pasta & "bin/http:/www.fornecedor.example", $"echo ""$0"" > ""{saida}""")
        Using caminho As New NoPath(pasta & "bin"), principal As New MainForm
            Clica(principal.LogoPictureEdit, "OnDoubleClick")
            Esperar(Function() File.Exists(saida) AndAlso File.ReadAllText(saida).Trim() <> "", 10)
        End Using
        Assert.EndsWith("/http://www.fornecedor.example", File.ReadAllText(saida).Trim())
    End Sub
End Class
