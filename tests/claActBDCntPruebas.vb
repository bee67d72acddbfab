''' <summary>
''' Runs the library as the example does: the SQL Server stand-in in this process on a free
''' loopback port, over a new SQLite file made from BDCnt.sql. Seeds and checks go straight to the
''' SQLite file, with values as parameters. One class, so the tests that set programfiles run one
''' at a time.
''' </summary>
Public Class claActBDCntPruebas
    ''' <summary>
    ''' Holds BDCnt.sql, which builds the schema, and the ProgramFiles tree with the catalog files
    ''' that Archivo reads and the upgrade loads.
    ''' </summary>
    Dim strBase As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Each instance gets its own directory and SQLite file, and xUnit makes a new instance for
    ''' every test, so tests never share a database.
    ''' </summary>
    Dim strDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The file does not exist until the first Ejecutar in New opens it; SQLite creates it then.
    ''' </summary>
    Dim strBD As String = Path.Combine(strDir, "BDCnt.db")
    Dim strCnn As String
    ''' <summary>
    ''' Kept in alphabetical order, because the check on views compares it with a query ordered by
    ''' name.
    ''' </summary>
    Dim strVistas() As String = {"vwAnfCta", "vwBancos", "vwCatCta", "vwCatMon", "vwCatSat", "vwChpSatBan", "vwCntMetPag", "vwDiaGrl", "vwDot", "vwLim", "vwPol", "vwPolCdx", "vwPro", "vwRaf", "vwTipPol"}
    Public Sub New()
        Directory.CreateDirectory(strDir)
        Ejecutar(File.ReadAllText(Path.Combine(strBase, "BDCnt.sql")))
        ' Port 0 lets the system choose a free port. Puerto is read only after Iniciar, since the
        ' port is assigned when listening starts.
        Dim objServidor As New claSqlServer(0, strBD)
        objServidor.Iniciar()
        ' SqlClient's "host,port" form reaches the listener; the server takes any user and
        ' password.
        strCnn = "Data Source=127.0.0.1," & objServidor.Puerto & ";User ID=sa;Password=sa"
        ' This is a process-wide setting that later tests overwrite, which is why these tests must
        ' not run in parallel.
        Environment.SetEnvironmentVariable("programfiles", Path.Combine(strBase, "ProgramFiles"))
    End Sub
    ''' <summary>
    ''' Runs the statements and returns the first column of every row as text, Nothing for NULL.
    ''' </summary>
    Private Function Ejecutar(ByVal strSql As String, ByVal ParamArray objValores() As Object) As String()
        ' A new SQLite connection on each call. Seeds are committed before the server's own
        ' connection reads the file, and checks see what the server wrote.
        Dim lstFilas As New List(Of String)
        Using cnnPrueba As New SqliteConnection("Data Source=" & strBD)
            cnnPrueba.Open()
            Using cmdPrueba As New SqliteCommand(strSql, cnnPrueba)
                For intI As Integer = 0 To objValores.Length - 1
                    ' Values bind in order: the first is @p0, the second @p1, and so on.
                    cmdPrueba.Parameters.AddWithValue("@p" & intI, objValores(intI))
                Next
                Using darPrueba As SqliteDataReader = cmdPrueba.ExecuteReader()
                    While darPrueba.Read()
                        ' The invariant culture keeps numbers as "16" or "280" in any locale.
                        lstFilas.Add(If(darPrueba.IsDBNull(0), Nothing, Convert.ToString(darPrueba.GetValue(0), Globalization.CultureInfo.InvariantCulture)))
                    End While
                End Using
            End Using
        End Using
        Return lstFilas.ToArray()
    End Function
    Private Function Archivo(ByVal strNombre As String) As String()
        Return File.ReadAllLines(Path.Combine(strBase, "ProgramFiles", "Grupo VERTICE", "Contabilidad", "TxtSat", strNombre))
    End Function
    Private Sub Verificar_Catalogos(ByVal strBancos As String)
        ' Each row is joined with commas and matched line by line with the CSV, in rowid order, so
        ' the loaded values must equal the file's fields and keep the file's order.
        Assert.Equal(Archivo("CodigoAgrupadorSat2.csv"), Ejecutar("SELECT CntCatSat_Niv || ',' || CntCatSat_Cve || ',' || CntCatSat_Des FROM CntCatSat ORDER BY rowid"))
        Assert.Equal(Archivo(strBancos), Ejecutar("SELECT ChpSatBan_Cve || ',' || ChpSatBan_Nom || ',' || ChpSatBan_Des FROM ChpSatBan ORDER BY rowid"))
        Assert.Equal(Archivo("CatalogoMonedasSat2.csv"), Ejecutar("SELECT CntCatMon_Cve || ',' || CntCatMon_Des FROM CntCatMon ORDER BY rowid"))
        Assert.Equal(Archivo("CatalogoMetodosPagoSat2.csv"), Ejecutar("SELECT CntMetPag_Cve || ',' || CntMetPag_Des FROM CntMetPag ORDER BY rowid"))
    End Sub
    <Fact>
    Public Sub AutVerCnt_ActualizaUnaBaseEnVersionCero()
        Ejecutar("INSERT INTO CntPrm (CntPrm_Cve) VALUES (@p0), (@p1)", "0001", "0002")
        Ejecutar("INSERT INTO CntGre VALUES (@p0, 10), (@p1, 20)", "EGRESOS", "RESULTADO")
        Ejecutar("INSERT INTO CntTipPol VALUES (@p0, @p1), (@p2, @p3)", "PA", "AJUSTE", "CH", "CHEQUE")
        Ejecutar("INSERT INTO CntCat (CntCat_Clave, CntCat_Nombre) VALUES (@p0, @p1)", "1101", "CAJA")

        Assert.Equal("False", New claActBDCnt().AutVerCnt(strCnn, strCnn))

        ' The vector has one character per step, 14 in all, and a finished step shows "1".
        Assert.Equal({"11111111111111"}, Ejecutar("SELECT CntVersion_Vector FROM CntVersion"))
        Assert.Equal({"COSTO 10", "GASTOS 20", "RESULTADO 0"}, Ejecutar("SELECT CntGre_Rub || ' ' || CntGre_Tot FROM CntGre ORDER BY rowid"))
        Assert.Equal({"16", Nothing}, Ejecutar("SELECT CntPrm_Iva0 FROM CntPrm ORDER BY CntPrm_Cve"))
        Assert.Equal({"CH 2 0", "PA 3 3"}, Ejecutar("SELECT CntTipPol_Clave || ' ' || CntTipPol_TipSat || ' ' || CntTipPol_TraSat FROM CntTipPol ORDER BY 1"))
        ' Concatenating with '' turns the value into text before it is compared.
        Assert.Equal({"MXN"}, Ejecutar("SELECT CntCat_Mon || '' FROM CntCat"))
        Assert.Equal({"17"}, Ejecutar("SELECT COUNT(*) FROM AnfRaf"))
        Assert.Equal({"24"}, Ejecutar("SELECT COUNT(*) FROM AnfCta"))
        Verificar_Catalogos("CatalogoBancosSat2.csv")
        Assert.Equal(strVistas, Ejecutar("SELECT name FROM sqlite_master WHERE type = @p0 ORDER BY name", "view"))
    End Sub
    <Fact>
    Public Sub AutVerCnt_DeNuevoNoRepiteNingunPaso_VerificaVersionRepiteElPasoSinBandera()
        Ejecutar("INSERT INTO CntGre VALUES (@p0, 10), (@p1, 20)", "EGRESOS", "RESULTADO")
        Assert.Equal("False", New claActBDCnt().AutVerCnt(strCnn, strCnn))
        Dim objActBDCnt As New claActBDCnt()

        ' The same object is reused below, so Verifica_Version runs after a completed AutVerCnt.
        Assert.Equal("False", objActBDCnt.AutVerCnt(strCnn, strCnn))
        Assert.Equal({"COSTO", "GASTOS", "RESULTADO"}, Ejecutar("SELECT CntGre_Rub FROM CntGre ORDER BY rowid"))

        ' Only the thirteenth character is set back to "0". Verifica_Version must rerun just that
        ' step, and the later check finds the banks loaded from CatalogoBancosSat.csv rather than
        ' the "2" file.
        Ejecutar("UPDATE CntVersion SET CntVersion_Vector = @p0", "11111111111101")
        objActBDCnt.Verifica_Version()
        Assert.Equal({"11111111111111"}, Ejecutar("SELECT CntVersion_Vector FROM CntVersion"))
        Verificar_Catalogos("CatalogoBancosSat.csv")
        Assert.Equal({"COSTO", "GASTOS", "RESULTADO"}, Ejecutar("SELECT CntGre_Rub FROM CntGre ORDER BY rowid"))
    End Sub
    <Fact>
    Public Sub AutVerCnt_PasoCuatroSoloConCero()
        ' The fourth character is "2", not "0". The run sets every other step to "1", leaves the
        ' "2" in place, and CntDot is never created.
        Ejecutar("UPDATE CntVersion SET CntVersion_Vector = @p0", "00020000000000")

        Assert.Equal("True", New claActBDCnt().AutVerCnt(strCnn, strCnn))

        Assert.Equal({"11121111111111"}, Ejecutar("SELECT CntVersion_Vector FROM CntVersion"))
        Assert.Empty(Ejecutar("SELECT name FROM sqlite_master WHERE name = @p0", "CntDot"))
    End Sub
    <Fact>
    Public Sub Cargadores_RellenanLaClaveCortanLaDescripcionYGuardanNull()
        Dim strSat As String = Path.Combine(strDir, "Grupo VERTICE", "Contabilidad", "TxtSat")
        Directory.CreateDirectory(strSat)
        Dim strLarga As String = New String("X"c, 200)
        For Each strSufijo As String In {"", "2"}
            ' Traced through the check below: "2" is padded to "002", the empty name in "12,," is
            ' stored as NULL, each description is cut to 150 characters, and "1234,BANCO" adds no
            ' row.
            File.WriteAllLines(Path.Combine(strSat, "CatalogoBancosSat" & strSufijo & ".csv"), {"2,BANAMEX," & strLarga, "12,," & strLarga, "1234,BANCO"})
            ' The empty line adds no row, and the description is cut to 80 characters.
            File.WriteAllLines(Path.Combine(strSat, "CatalogoMonedasSat" & strSufijo & ".csv"), {"USD," & strLarga, ""})
            File.WriteAllLines(Path.Combine(strSat, "CatalogoMetodosPagoSat" & strSufijo & ".csv"), {"01,", "02"})
        Next
        File.WriteAllLines(Path.Combine(strSat, "CodigoAgrupadorSat.csv"), {"A,1,1," & strLarga, ""})
        ' The file ends up with a single row whose description is cut to 80 characters.
        File.WriteAllLines(Path.Combine(strSat, "CodigoAgrupadorSat2.csv"), {"1,1," & strLarga})
        Environment.SetEnvironmentVariable("programfiles", strDir)

        Assert.Equal("False", New claActBDCnt().AutVerCnt(strCnn, strCnn))

        Assert.Equal({"002 BANAMEX 150", "012  150"}, Ejecutar("SELECT ChpSatBan_Cve || ' ' || IFNULL(ChpSatBan_Nom, '') || ' ' || LENGTH(ChpSatBan_Des) FROM ChpSatBan ORDER BY 1"))
        Assert.Equal({"80"}, Ejecutar("SELECT LENGTH(CntCatMon_Des) FROM CntCatMon"))
        Assert.Equal({"80"}, Ejecutar("SELECT LENGTH(CntCatSat_Des) FROM CntCatSat"))
        Assert.Equal({Nothing}, Ejecutar("SELECT CntMetPag_Des FROM CntMetPag WHERE CntMetPag_Cve = @p0", "01"))
    End Sub
    <Fact>
    Public Sub AutVerCnt_SinArchivoDeCatalogoFallaEnElPasoOnce()
        ' No TxtSat files exist under strDir. The catalog step fails, and flags 11 to 14 stay at
        ' "0" while the first ten are set.
        Environment.SetEnvironmentVariable("programfiles", strDir)

        Assert.Equal("True", New claActBDCnt().AutVerCnt(strCnn, strCnn))

        Assert.Equal({"11111111110000"}, Ejecutar("SELECT CntVersion_Vector FROM CntVersion"))
        Assert.Equal({"280"}, Ejecutar("SELECT COUNT(*) FROM CntCatSat"))
    End Sub
End Class
