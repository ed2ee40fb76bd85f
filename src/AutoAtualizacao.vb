''' <summary>
''' Checks a version file on the download server and, when its version differs from the running
''' assembly's, downloads an update and exits. The result is True only after exiting, and False when
''' the user declines, the name is rejected, the download fails or the version already matches.
''' Connection errors set FalhaConexao and are rethrown.
''' </summary>
Module AutoAtualizacao
    Public Function AtualizaVelriVan(ByRef FalhaConexao As Boolean, ByRef JaAtualizado As Boolean, Optional ByVal PerguntaAntes As Boolean = False) As Boolean
        Dim server As New System.Net.WebClient With {
            .CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
        }
        Dim infoVersao() As String

        Try
            infoVersao = server.DownloadString("https://downloads.example/Instalador/versaoInstalador").Split(CChar(vbLf))
        Catch e As Exception
            FalhaConexao = True
            Throw
        End Try

        ' Any difference triggers an update, not only a newer version.
        If infoVersao(1) <> System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() Then
            JaAtualizado = False
            If PerguntaAntes Then
                If MsgBox("Uma nova versão do VALVIVEX Instalador foi encontrada!" & System.Environment.NewLine & "Deseja atualizar?", vbYesNo + vbQuestion, "VALVIVEX Instalador") = vbNo Then
                    Return False
                End If
            End If

            Dim arquivoAtualizacao As String = System.IO.Path.GetFileName(infoVersao(0))
            ' "..\x.exe" gives "x.exe", which differs from the original, so it is rejected. ".."
            ' trims to empty and is rejected too.
            If String.IsNullOrEmpty(arquivoAtualizacao) OrElse arquivoAtualizacao <> infoVersao(0) OrElse arquivoAtualizacao.Trim("."c).Length = 0 Then
                MsgBox("A atualização não foi efetuada!", vbCritical + vbOKOnly, "VALVIVEX Instalador")
                Return False
            End If

            Using baixando As New BaixandoAutoAtualizacao("https://downloads.example/Instalador/" & arquivoAtualizacao, pastaComum & "\" & arquivoAtualizacao, infoVersao(2))
                baixando.ShowDialog(MainForm)
                If baixando.BaixouComSucesso Then
                    ' After Exit, execution leaves the Using block and returns True.
                    Application.Exit()
                Else
                    MsgBox("A atualização não foi efetuada!", vbCritical + vbOKOnly, "VALVIVEX Instalador")
                    Return False
                End If
            End Using
        Else
            JaAtualizado = True
            Return False
        End If

        Return True
    End Function
End Module
