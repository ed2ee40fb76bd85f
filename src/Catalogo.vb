Imports System.Net
Imports System.Net.Cache
Imports System.IO
Imports Ionic.Zip

Module Catalogo
  ''' <summary>
  ''' Built once when the module is first touched. Loads only replace rows, so code elsewhere can
  ''' rely on these tables, columns and relations always existing.
  ''' </summary>
  Public catalogoDataSet As DataSet = RetornaEstruturaProdutosVALVIVEXDataSet()

  Private Function RetornaEstruturaProdutosVALVIVEXDataSet() As DataSet
    Dim catalogoDataSet As New DataSet("ProdutosVALVIVEX")

    catalogoDataSet.Tables.Add(RetornaEstruturaCatalogoProdutos())
    catalogoDataSet.Tables.Add(RetornaEstruturaVersoesProdutos())
    ' The order of Add calls sets the table indexes: InfosCatalogo lands at index 2, which
    ' PrecisaAtualizarCatalogo reads by position.
    catalogoDataSet.Tables.Add(RetornaEstruturaInfosCatalogo())

    catalogoDataSet.Tables.Add(RetornaEstruturaCatalogoRequisitos())
    catalogoDataSet.Tables.Add(RetornaEstruturaVersoesRequisitos())
    catalogoDataSet.Tables.Add(RetornaEstruturaRequisitosProdutos())

    ' Relations.Add with a parent and a child column also creates constraints by default, so each
    ' child row's UpgradeCode must exist in its parent table.
    catalogoDataSet.Relations.Add("VersoesProdutos", catalogoDataSet.Tables("CatalogoProdutos").Columns("UpgradeCode"), catalogoDataSet.Tables("VersoesProdutos").Columns("UpgradeCode"))
    catalogoDataSet.Relations.Add("VersoesRequisitos", catalogoDataSet.Tables("CatalogoRequisitos").Columns("UpgradeCode"), catalogoDataSet.Tables("VersoesRequisitos").Columns("UpgradeCode"))

    ' Every RequisitosProdutos row needs both parents: a CatalogoRequisitos row for the
    ' requirement and a CatalogoProdutos row for the product.
    catalogoDataSet.Relations.Add("Requisitos", catalogoDataSet.Tables("CatalogoRequisitos").Columns("UpgradeCode"), catalogoDataSet.Tables("RequisitosProdutos").Columns("UpgradeCodeRequisito"))
    catalogoDataSet.Relations.Add("Produtos", catalogoDataSet.Tables("CatalogoProdutos").Columns("UpgradeCode"), catalogoDataSet.Tables("RequisitosProdutos").Columns("UpgradeCodeProduto"))

    Return catalogoDataSet
  End Function

  Private Function RetornaEstruturaCatalogoRequisitos() As DataTable
    Dim CatalogoDataTable As New DataTable("CatalogoRequisitos")

    CatalogoDataTable.Columns.Add("UpgradeCode")
    CatalogoDataTable.Columns.Add("Nome")
    CatalogoDataTable.Columns.Add("Informacoes")

    ' The columns are added untyped and then retyped. This works only because the table has no
    ' rows yet.
    CatalogoDataTable.Columns("UpgradeCode").DataType = Type.GetType("System.String")
    CatalogoDataTable.Columns("Nome").DataType = Type.GetType("System.String")
    CatalogoDataTable.Columns("Informacoes").DataType = Type.GetType("System.String")

    CatalogoDataTable.PrimaryKey = {CatalogoDataTable.Columns("UpgradeCode")}

    Return CatalogoDataTable
  End Function

  Private Function RetornaEstruturaVersoesRequisitos() As DataTable
    Dim VersoesRequisitosDataTable As New DataTable("VersoesRequisitos")

    VersoesRequisitosDataTable.Columns.Add("UpgradeCode", Type.GetType("System.String"))
    VersoesRequisitosDataTable.Columns.Add("ProductCode", Type.GetType("System.String"))
    VersoesRequisitosDataTable.Columns.Add("Versao", Type.GetType("System.String"))
    VersoesRequisitosDataTable.Columns.Add("ArquivoInstalador", Type.GetType("System.String"))
    VersoesRequisitosDataTable.Columns.Add("MD5", Type.GetType("System.String"))
    VersoesRequisitosDataTable.Columns.Add("DataHoraPublicacao", Type.GetType("System.DateTime"))
    VersoesRequisitosDataTable.Columns.Add("LinkFTP", Type.GetType("System.String"))

    ' ProductCode is unique across the whole table, not just within one UpgradeCode. The composite
    ' key still forces both columns to be non-null.
    VersoesRequisitosDataTable.Columns("ProductCode").Unique = True

    VersoesRequisitosDataTable.PrimaryKey = {VersoesRequisitosDataTable.Columns("UpgradeCode"), VersoesRequisitosDataTable.Columns("ProductCode")}

    Return VersoesRequisitosDataTable
  End Function

  Private Function RetornaEstruturaRequisitosProdutos() As DataTable
    Dim RequisitosProdutosDataTable As New DataTable("RequisitosProdutos")

    RequisitosProdutosDataTable.Columns.Add("UpgradeCodeRequisito", Type.GetType("System.String"))
    RequisitosProdutosDataTable.Columns.Add("UpgradeCodeProduto", Type.GetType("System.String"))
    RequisitosProdutosDataTable.Columns.Add("ProductCodeVersaoProduto", Type.GetType("System.String"))
    RequisitosProdutosDataTable.Columns.Add("ForcaVersao", Type.GetType("System.Boolean"))

    ' Rows added without a value get False rather than DBNull.
    RequisitosProdutosDataTable.Columns("ForcaVersao").DefaultValue = False

    ' Being in the key makes ProductCodeVersaoProduto non-null. The same requirement and product
    ' pair may repeat only with different version codes.
    RequisitosProdutosDataTable.PrimaryKey = {RequisitosProdutosDataTable.Columns("UpgradeCodeRequisito"), RequisitosProdutosDataTable.Columns("UpgradeCodeProduto"), RequisitosProdutosDataTable.Columns("ProductCodeVersaoProduto")}

    Return RequisitosProdutosDataTable
  End Function

  Private Function RetornaEstruturaCatalogoProdutos() As DataTable
    Dim CatalogoDataTable As New DataTable("CatalogoProdutos")

    CatalogoDataTable.Columns.Add("UpgradeCode", Type.GetType("System.String"))
    CatalogoDataTable.Columns.Add("Nome", Type.GetType("System.String"))
    CatalogoDataTable.Columns.Add("NaoAdicionavel", Type.GetType("System.Boolean"))

    CatalogoDataTable.PrimaryKey = {CatalogoDataTable.Columns("UpgradeCode")}

    Return CatalogoDataTable
  End Function

  Private Function RetornaEstruturaVersoesProdutos() As DataTable
    Dim VersoesProdutosDataTable As New DataTable("VersoesProdutos")

    VersoesProdutosDataTable.Columns.Add("UpgradeCode", Type.GetType("System.String"))
    VersoesProdutosDataTable.Columns.Add("ProductCode", Type.GetType("System.String"))
    VersoesProdutosDataTable.Columns.Add("Versao", Type.GetType("System.String"))
    VersoesProdutosDataTable.Columns.Add("ArquivoInstalador", Type.GetType("System.String"))
    VersoesProdutosDataTable.Columns.Add("MD5", Type.GetType("System.String"))
    VersoesProdutosDataTable.Columns.Add("DataHoraPublicacao", Type.GetType("System.DateTime"))
    VersoesProdutosDataTable.Columns.Add("LinkFTP", Type.GetType("System.String"))

    VersoesProdutosDataTable.Columns("ProductCode").Unique = True

    VersoesProdutosDataTable.PrimaryKey = {VersoesProdutosDataTable.Columns("UpgradeCode"), VersoesProdutosDataTable.Columns("ProductCode")}

    Return VersoesProdutosDataTable
  End Function

  Private Function RetornaEstruturaInfosCatalogo() As DataTable
    Dim InfosCatalogoDataTable As New DataTable("InfosCatalogo")

    ' The table has no key, and only its first row is ever read, as the version of the loaded
    ' catalog.
    InfosCatalogoDataTable.Columns.Add("Versao")
    InfosCatalogoDataTable.Columns("Versao").DataType = Type.GetType("System.DateTime")

    Return InfosCatalogoDataTable
  End Function

  Sub CarregaCatalogo()
    Try
      If File.Exists(Geral.pastaComum + "\catalogo.valvivex") Then
        Using zip As ZipFile = ZipFile.Read(Geral.pastaComum + "\catalogo.valvivex")
          zip.Password = "<SENHA_CATALOGO>"
          ' Only an entry named exactly Catalogo.xml is read. If the archive has no such entry,
          ' the old rows stay and no error is raised.
          For Each e As ZipEntry In zip.Entries
            If e.FileName = "Catalogo.xml" Then
              Using memoryStream As New MemoryStream
                e.Extract(memoryStream)
                ' Extract leaves the stream at its end, so it is rewound before ReadXml.
                memoryStream.Seek(0, SeekOrigin.Begin)

                ' Rows are cleared only after the entry has been extracted, so a failed extraction
                ' keeps the previous data. A failed ReadXml after this point leaves the tables
                ' partly filled or empty.
                catalogoDataSet.Clear()

                ' IgnoreSchema keeps the predefined structure and discards XML data that has no
                ' matching table or column.
                catalogoDataSet.ReadXml(memoryStream, XmlReadMode.IgnoreSchema)
              End Using
            End If
          Next
        End Using
      Else
        Throw New Exception("O arquivo de catálogo não existe.")
      End If
    Catch ex As Exception
      ' Any failure reaches here, including the missing-file exception. Answering No swallows the
      ' error and leaves the DataSet as it is.
      If MsgBox("Não foi possível carregar o catálogo de produtos VALVIVEX." + Environment.NewLine +
                "Deseja tentar obter o catálogo atualizado pela Internet?" + Environment.NewLine + Environment.NewLine +
                "ATENÇÃO: Sem um catálogo válido, não será possível fazer novas instalações pelo VALVIVEX Instalador.", vbQuestion + vbYesNo, "VALVIVEX Instalador") = vbYes Then
        Try
          ' The literal False is passed into the ByRef flag, so its value is discarded.
          ' AtualizaCatalogo also returns False when nothing newer exists, which is reported here
          ' as a failure.
          If AtualizaCatalogo(False) Then
            ' This recursive load prompts again if it fails, so the user can retry until they
            ' answer No.
            CarregaCatalogo()
          Else
            Throw New Exception("O catálogo não pôde ser obtido.")
          End If
        Catch ex1 As Exception
          MsgBox("Não foi possível atualizar o catálogo de produtos VALVIVEX." + Environment.NewLine + Environment.NewLine +
                 "ATENÇÃO: Sem um catálogo válido, não será possível fazer novas instalações pelo VALVIVEX Instalador.", vbCritical, "VALVIVEX Instalador")
          ' Rethrows the update failure to the caller after the message is shown.
          Throw
        End Try
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Returns True only when a new archive has been installed on disk, and it does not reload it, so
  ''' callers must call CarregaCatalogo. JaAtualizado is True only when the server version is not
  ''' newer than the loaded one.
  ''' </summary>
  Function AtualizaCatalogo(ByRef JaAtualizado As Boolean, Optional PerguntaAntes As Boolean = False) As Boolean
    Dim webClient As New WebClient
    Dim VersaoControleCatalogo As DateTime

    ' Bypasses any HTTP cache so the control timestamp and archive are always fresh.
    webClient.CachePolicy = New RequestCachePolicy(RequestCacheLevel.NoCacheNoStore)

    Try
      ' The parse uses the current culture (Nothing provider). A network or format failure returns
      ' False with JaAtualizado False.
      VersaoControleCatalogo = DateTime.ParseExact(webClient.DownloadString("https://atualizacoes.example/Instalador/controle"), "yyyy-MM-dd HH:mm:ss", Nothing)
    Catch ex As Exception
      JaAtualizado = False
      Return False
    End Try

    If PrecisaAtualizarCatalogo(VersaoControleCatalogo) Then
      JaAtualizado = False
      ' Declining returns False with JaAtualizado still False, unlike the already-current case.
      If PerguntaAntes AndAlso MsgBox("Há uma nova atualização para o catálogo de produtos VALVIVEX!" + Environment.NewLine + "Deseja atualizar?", vbQuestion + vbYesNo, "VALVIVEX Instalador") = vbNo Then
        Return False
      End If

      ' Exceptions from here on are not caught and propagate to the caller.
      webClient.DownloadFile("https://atualizacoes.example/Instalador/catalogo.valvivex", Geral.pastaComum + "\catalogo.valvivex.new")

      Using zip As ZipFile = New ZipFile(Geral.pastaComum + "\catalogo.valvivex.new")
        zip.Password = "<SENHA_CATALOGO>"
        ' An archive without entries is rejected before it can replace the current catalog file.
        If zip.Entries.Count = 0 Then
          Throw New Exception("O catálogo baixado está vazio.")
        End If
      End Using

      ' File.Delete does not throw for a missing file. Clearing .old first lets the following Move
      ' succeed, because Move fails if the target exists.
      File.Delete(Geral.pastaComum + "\catalogo.valvivex.old")

      If File.Exists(Geral.pastaComum + "\catalogo.valvivex") Then
        File.Move(Geral.pastaComum + "\catalogo.valvivex", Geral.pastaComum + "\catalogo.valvivex.old")
      End If
      ' If the first move succeeded and this one fails, no catalog.valvivex remains until .old is
      ' restored.
      File.Move(Geral.pastaComum + "\catalogo.valvivex.new", Geral.pastaComum + "\catalogo.valvivex")
    Else
      JaAtualizado = True
      Return False
    End If

    Return True
  End Function

  Private Function PrecisaAtualizarCatalogo(VersaoCatalogo As DateTime) As Boolean
    ' With no InfosCatalogo row, for example when nothing was loaded, an update is always needed.
    If catalogoDataSet.Tables(2).Rows.Count = 0 Then Return True

    ' This compares an Object with a DateTime through late binding. A loaded version earlier than
    ' the server's gives True, and an equal version gives False.
    If catalogoDataSet.Tables(2).Rows(0)("Versao") < VersaoCatalogo Then
      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Applies to rows from VersoesProdutos or VersoesRequisitos, since both have these columns.
  ''' Returns True only when Versao, ArquivoInstalador and MD5 are all non-blank after trimming,
  ''' with nulls mapped to empty through Geral.valorNulo.
  ''' </summary>
  Function versaoInstalavel(versaoInstalavelDataRow As DataRow) As Boolean
    If Geral.valorNulo(versaoInstalavelDataRow("Versao"), "").ToString.Trim.Length = 0 Then
      Return False
    End If
    If Geral.valorNulo(versaoInstalavelDataRow("ArquivoInstalador"), "").ToString.Trim.Length = 0 Then
      Return False
    End If
    If Geral.valorNulo(versaoInstalavelDataRow("MD5"), "").ToString.Trim.Length = 0 Then
      Return False
    End If

    Return True
  End Function
End Module
