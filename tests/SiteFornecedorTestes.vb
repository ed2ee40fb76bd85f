' Job 10: double-clicking the logo opens the vendor's site in the default browser.
Imports System.Reflection

Public Class SiteFornecedorTestes

    ' Mono (6.8 here) shell-executes a URL by first looking for it as a program on PATH: the
    ' name "http://www.fornecedor.example" resolves to <dir>/http:/www.fornecedor.example. Its
    ' xdg-open fallback is never run by this build (the handler is found, then dropped), so the
    ' fake browser is put where Mono looks first.
    <Fact>
    Sub DuploCliqueNoLogoAbreOSiteDoFornecedor()
        Dim pasta = NovaPastaComum()
        Dim saida = pasta & "navegador.txt"
        Directory.CreateDirectory(pasta & "bin/http:")
        File.WriteAllText(pasta & "bin/http:/www.fornecedor.example", $"#!/bin/sh{vbLf}echo ""$0"" > ""{saida}""{vbLf}")
        Process.Start("chmod", $"+x ""{pasta}bin/http:/www.fornecedor.example""").WaitForExit()
        Dim caminho = Environment.GetEnvironmentVariable("PATH")
        Try
            Environment.SetEnvironmentVariable("PATH", pasta & "bin:" & caminho)
            Using principal As New MainForm
                GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(principal.LogoPictureEdit, {EventArgs.Empty})
                Esperar(Function() File.Exists(saida) AndAlso File.ReadAllText(saida).Trim() <> "", 10)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", caminho)
        End Try
        Assert.EndsWith("/http://www.fornecedor.example", File.ReadAllText(saida).Trim())
    End Sub
End Class
