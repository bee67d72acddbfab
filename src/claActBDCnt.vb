''' <summary>
''' Every method takes its input from fields set just before the call (strVersion, strDatos,
''' strArch, intTip, strCve and the like) and reports through bolError. A caller sets the field,
''' then calls. Two upgrades run at once on one instance would overwrite each other's statements.
''' </summary>
Public Class claActBDCnt
    ''' <summary>
    ''' Shared by most methods. The loaders, Alta_TipSat, Alta_BancosSat and Alta_CodigoAgrupador
    ''' open it once and hand it to Actualiza_datosCnt2 or Actualiza_BDCnt2 for many statements in a
    ''' row. Leer_TablaVersion, Actualiza_BDCnt and Actualiza_datosCnt open and close it around a
    ''' single statement. Each opener assigns ConnectionString from modstrcnnBDCnt just before Open,
    ''' so it does not depend on what an earlier Close or Dispose left behind.
    ''' </summary>
    Dim cnnBDCnt As New SqlClient.SqlConnection
    ''' <summary>
    ''' Second connection, opened only by Leer_TablaVersionOpe and Actualiza_BDOpe using
    ''' modstrcnnBDOpe. Both follow the same open, run, close and dispose pattern as their
    ''' counterparts on cnnBDCnt.
    ''' </summary>
    Dim cnnBDOpe As New SqlClient.SqlConnection
    Dim dapVersion As New SqlClient.SqlDataAdapter
    Dim dasVersion As New DataSet
    ''' <summary>
    ''' Leer_TablaVersion, Actualiza_BDCnt, Actualiza_BDCnt2 and Actualiza_BDOpe each create a new
    ''' command here for their statement and dispose it in their Finally block. Because it is a
    ''' field, each of these methods replaces whatever command the previous one left, and none keeps
    ''' it between calls.
    ''' </summary>
    Dim cmdVersion As New SqlClient.SqlCommand
    ''' <summary>
    ''' Reader over CntVersion or OpeVersion, of which only the first row is consumed. The SELECT
    ''' has no ORDER BY, so with several rows the vector comes from whichever row the server returns
    ''' first.
    ''' </summary>
    Dim darVersion As SqlClient.SqlDataReader
    ''' <summary>
    ''' SQL text for the next Actualiza_BDCnt, Actualiza_BDCnt2 or Actualiza_BDOpe call.
    ''' Leer_TablaVersion and Leer_TablaVersionOpe also write their SELECT into it, so every block
    ''' of Verifica_Version assigns strVersion after reading the version table and not before.
    ''' </summary>
    Dim strVersion As String
    ''' <summary>
    ''' Step flags, one character per upgrade step. Position n holds "1" once step n has written its
    ''' flag back to CntVersion. Verifica_Version edits it in place with the Mid$ statement, and
    ''' Validar_Version counts its ones. Example: "11101111111111" means every step except 4 is
    ''' recorded.
    ''' </summary>
    Dim strVector As String
    Dim strVectorZero As String
    ''' <summary>
    ''' Number of "1" characters that Validar_Version finds. A count of 14 means every step is
    ''' recorded.
    ''' </summary>
    Dim intVer As Integer
    Dim intKont As Integer
    ''' <summary>
    ''' Loop index shared across methods. Alta_CodigoAgrupador runs it from 1 to intMax while
    ''' Asigna_CodigoAgrupador reads it as its case selector. Alta_BancosSat uses it as the array
    ''' index, and Validar_Version reuses it to scan the vector. A new loop over intI placed inside
    ''' one of these loops would move the outer loop's position.
    ''' </summary>
    Dim intI As Integer
    ''' <summary>
    ''' Outcome flag that several helpers overwrite: Actualiza_BDCnt and Actualiza_BDCnt2 per
    ''' statement, Leer_TablaVersion per read, and Validar_Version at the end. At any moment it
    ''' reflects only the latest of these writers. AutVerCnt also sets it to True when
    ''' Verifica_Version throws, because in that case Validar_Version is never reached.
    ''' </summary>
    Dim bolError As Boolean
    ''' <summary>
    ''' Leer_TipPol sets this to True only when it has read a CntTipPol row whose key equals strCve.
    ''' Alta_TipSat tests it before each update.
    ''' </summary>
    Dim bolExisteTipPol As Boolean
    Dim dapTipPol As New SqlClient.SqlDataAdapter
    Dim cmdTipPol As New SqlClient.SqlCommand
    Dim darTipPol As SqlClient.SqlDataReader
    Dim dasTipPol As New DataSet
    Dim strTipPol As String
    ''' <summary>
    ''' SQL text for Actualiza_datosCnt and Actualiza_datosCnt2. The loaders rebuild it for each
    ''' line they read, and Modifica_Resultados copies strVersion into it before each call.
    ''' </summary>
    Dim strDatos As String
    Dim cmdDatos As New SqlClient.SqlCommand
    Dim dapDatos As New SqlClient.SqlDataAdapter
    Dim dapRes As New SqlClient.SqlDataAdapter
    Dim strRes As String
    ''' <summary>
    ''' Key value shared by several writers. Alta_TipSat puts a policy-type key here for Leer_TipPol
    ''' and Grabar_TipSat, Grabar_RazFin and Grabar_CatCon put a three-digit code here, and
    ''' Alta_MetPag, Alta_CatMon and Alta_CatBanSat put each line's key here. Each writer assigns it
    ''' just before use.
    ''' </summary>
    Dim strCve As String
    Dim strDes As String
    Dim strCta01 As String
    Dim strCta02 As String
    Dim strCta03 As String
    Dim strCta04 As String
    Dim strCta05 As String
    Dim strCta06 As String
    Dim strVectorOpe As String
    ''' <summary>
    ''' Output of Asigna_CodigoAgrupador for the current intI: a key, a description and strSta.
    ''' Alta_CodigoAgrupador turns these into one CntCatSat row.
    ''' </summary>
    Dim strCveX As String
    Dim strDesX As String
    Dim strSta As String
    Dim strTip As String
    Dim strTra As String
    Dim strCtaContab As String
    Dim strDescContab As String
    Dim strVecMod As String
    Dim strFec As String
    Dim strPol As String
    Dim strM As String
    ''' <summary>
    ''' Must equal the highest Case in Asigna_CodigoAgrupador. Past it, the previous row's code is
    ''' inserted again and fails silently as a duplicate key.
    ''' </summary>
    Dim intMax As Integer = 280
    ''' <summary>
    ''' Declared with upper bound 92, so indexes 0 to 92 exist. Asignar_Bancos fills 1 to 92, and
    ''' index 0 stays Nothing. The insert loop starts at 1, and PreparaStr would throw on that
    ''' Nothing.
    ''' </summary>
    Dim strCveBS(92) As String
    Dim strDesBS(92) As String
    ''' <summary>
    ''' Must equal the last index filled in Asignar_Bancos and the upper bound of strCveBS and
    ''' strDesBS.
    ''' </summary>
    Dim intMaxBan As Integer = 92
    ''' <summary>
    ''' Connection string for the accounting database, stored by AutVerCnt. Every method that opens
    ''' cnnBDCnt reads it, so AutVerCnt must have stored it before any of them runs.
    ''' </summary>
    Dim modstrcnnBDCnt As String
    ''' <summary>
    ''' Connection string for the second database, stored by AutVerCnt and read only by the two
    ''' methods that open cnnBDOpe.
    ''' </summary>
    Dim modstrcnnBDOpe As String
    Dim strDllMsg As String
    ''' <summary>
    ''' Program Files folder chosen by AutVerCnt. Steps 11 and 14 append the catalog subfolder and
    ''' the file name to it to build strArch.
    ''' </summary>
    Dim strPF As String
    ''' <summary>
    ''' Full path of the file that the next loader opens. Alta_CatSat, Alta_CatMon, Alta_CatBanSat
    ''' and Alta_MetPag read it without checking it, so the caller sets it immediately before each
    ''' loader.
    ''' </summary>
    Dim strArch As String
    Dim strLinea As String
    Dim strDirUti As String = "\Utilerias Vertice\Utilerias de Base de Datos SQL\"
    Dim strRub As String
    Dim strNiv As String
    Dim strCod As String
    Dim strNom As String
    Dim strDir As String
    ''' <summary>
    ''' Line layout selector for Alta_CatSat: 0 for four fields, 1 for three. Step 11 sets 0 and
    ''' step 14 sets 1.
    ''' </summary>
    Dim intTip As Integer
    ''' <summary>
    ''' Entry point. It stores both connection strings, picks the Program Files folder, and runs
    ''' every pending step through Verifica_Version. It returns "False" only when all fourteen step
    ''' flags are recorded. It does not report which statement failed; the flags left in CntVersion
    ''' show which steps are recorded.
    ''' </summary>
    Public Function AutVerCnt(ByVal modstrcnnBDCntIn As String, _
                              ByVal modstrcnnBDOpeIn As String) As String
        ' Both strings go into fields before any database work, because the helpers take their
        ' connection string from these fields and not from parameters.
        modstrcnnBDCnt = modstrcnnBDCntIn
        modstrcnnBDOpe = modstrcnnBDOpeIn
        ' A 64-bit process reads ProgramFiles(x86). A 32-bit process reads ProgramFiles, which
        ' 64-bit Windows already points at the x86 folder for it. The catalog files in steps 11
        ' and 14 are read from a fixed folder under this path.
        strPF = System.Environment.GetEnvironmentVariable("processor_architecture")
        ' The comparison is exact. "AMD64" takes the x86 folder, while "x86", an unset variable
        ' (Nothing compares as an empty string) or any other value falls to ProgramFiles.
        If strPF = "AMD64" Then
            strPF = System.Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = System.Environment.GetEnvironmentVariable("programfiles")
        End If
        ' A step that throws, such as a loader whose file is missing, leaves its flag unset and
        ' ends the upgrade with "True".
        Try
            ' An exception from any step stops all remaining steps at once. Flags already written
            ' to CntVersion stay, so the next call resumes at the first step whose flag is still
            ' unset. Any statements of the interrupted step that had already committed run again
            ' on that call.
            Verifica_Version()
        Catch ex As Exception
            bolError = True
        End Try
        ' The return value is the text of bolError: CStr(False) gives "False" when all 14 flags
        ' are set, and "True" otherwise.
        Return CStr(bolError)
    End Function
    ''' <summary>
    ''' Each numbered block does the same four things. It re-reads CntVersion, tests one character
    ''' of the vector, runs its statements one by one, then sets that character to "1" and writes
    ''' the whole vector back. Each statement runs on its own connection and commits on its own,
    ''' with no transaction around a block. A statement that fails, such as an ADD of a column that
    ''' already exists or a DROP of a view that is absent, is passed over and the block goes on. The
    ''' flag is written afterwards whatever the single statements did, so any statement added to a
    ''' block must tolerate objects that already exist.
    ''' </summary>
    Public Sub Verifica_Version()
        'Version 1
        Leer_TablaVersion()
        ' Only steps 1 and 4 test the result of the read. The other steps go on with strVector as
        ' the previous successful read left it.
        If bolError = False Then
            ' Worked case: a stored vector of "01111111111111" runs only this block. After it
            ' writes "11111111111111", later calls skip it. A vector starting with "1" skips
            ' Modifica_Resultados and the four ALTERs together.
            If Mid$(strVector, 1, 1) <> "1" Then
                ' Runs before the ALTERs of step 1 and through Actualiza_datosCnt, which opens its
                ' own connection, so cnnBDCnt must be closed at this point.
                Modifica_Resultados()
                ' Each of the four ADDs creates a nullable char(3) column, so existing CntPrm rows
                ' get NULL in it. If a column is already present, SQL Server rejects that ADD and
                ' the next ADD still runs.
                strVersion = "ALTER TABLE CntPrm ADD CntPrm_Re1 char(3)"
                Actualiza_BDCnt()
                strVersion = "ALTER TABLE CntPrm ADD CntPrm_Re2 char(3)"
                Actualiza_BDCnt()
                strVersion = "ALTER TABLE CntPrm ADD CntPrm_Re3 char(3)"
                Actualiza_BDCnt()
                strVersion = "ALTER TABLE CntPrm ADD CntPrm_Re4 char(3)"
                Actualiza_BDCnt()
                ' The Mid$ statement overwrites characters in place and never lengthens the
                ' string. The stored vector must therefore already hold at least 14 non-blank
                ' characters, because Leer_TablaVersion trims it and trailing blanks are lost.
                Mid$(strVector, 1, 1) = "1"
                ' The UPDATE has no WHERE clause, so every row of CntVersion gets the vector,
                ' while Leer_TablaVersion reads only the first row.
                strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
                ' If this write fails, the table keeps the old vector. The next block re-reads the
                ' table, and the following call to AutVerCnt runs step 1 again,
                ' Modifica_Resultados included.
                Actualiza_BDCnt()
            End If
        End If
        'Version 2
        Leer_TablaVersion()
        ' Any character other than "1" runs the step, including a position past the end of the
        ' vector, where Mid$ returns "".
        If Mid$(strVector, 2, 1) <> "1" Then
            ' Steps 10 and 11 rebuild vwDiaGrl again with more columns. The definition created
            ' here lasts only until those steps run, and on a fresh database all three run within
            ' the same call.
            strVersion = "DROP VIEW vwDiaGrl"
            Actualiza_BDCnt()
            ' aIni and aFin are constant zeros in every row. aPol joins type and folio, so type
            ' "PD" with folio "0001" gives "PD0001" when neither value carries padding. TOP 100
            ' PERCENT without ORDER BY leaves the row order to the server.
            strVersion = "CREATE VIEW vwDiaGrl AS SELECT TOP 100 PERCENT CntPol.CntPol_Clave AS aCve, CntPol.CntPol_Fec AS aFec, CntPol.CntPol_Tip + CntPol.CntPol_Fol AS aPol, CntCdx.CntCdx_Cta AS aCta, CntCdx.CntCdx_Nom AS aNom, CntCdx.CntCdx_Des AS aDes, 0.00 AS aIni, CntCdx.CntCdx_Deb AS aDeb, CntCdx.CntCdx_Hab AS aHab, 0.00 AS aFin, CntCdx.CntCdx_Ref AS aRef, MONTH(CntPol.CntPol_Fec) AS aMes, CntPol.CntPol_Tip AS aTip FROM   CntPol INNER JOIN CntCdx ON CntPol.CntPol_Clave = CntCdx.CntCdx_Clave "
            Actualiza_BDCnt()
            Mid$(strVector, 2, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 3
        Leer_TablaVersion()
        ' ALTER COLUMN converts existing values in place. A stored value with more than two
        ' decimals is rounded, so 10.125 becomes 10.13. A value that does not fit decimal(18,2)
        ' makes that one ALTER fail while the rest of the step still runs.
        If Mid$(strVector, 3, 1) <> "1" Then

            ' ChpChe, ChpBan and ChpSatBan are reached through the same connection string as the
            ' Cnt tables, so both groups of tables live in the database that modstrcnnBDCnt points
            ' at.
            strVersion = "ALTER TABLE ChpChe ALTER COLUMN ChpChe_Imp decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ALTER COLUMN CntCat_PreMes decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ALTER COLUMN CntCat_PreAnu decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ALTER COLUMN CntCat_Ini decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ALTER COLUMN CntCat_Deb decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ALTER COLUMN CntCat_Hab decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ALTER COLUMN CntCat_Fin decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCdx ALTER COLUMN CntCdx_Deb decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCdx ALTER COLUMN CntCdx_Hab decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntDia ALTER COLUMN CntDia_Ini decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntDia ALTER COLUMN CntDia_Deb decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntDia ALTER COLUMN CntDia_Hab decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntDia ALTER COLUMN CntDia_Fin decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntEfi ALTER COLUMN CntEfi_Tot1 decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntEfi ALTER COLUMN CntEfi_Tot2 decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntGre ALTER COLUMN CntGre_Tot decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntGsf ALTER COLUMN CntGsf_Tot decimal (18,2)"
            Actualiza_BDCnt()
            ' CntPol_Erp is added here and later read by the views rebuilt in steps 10 and 11, so
            ' those views depend on step 3 having run.
            strVersion = "ALTER TABLE CntPol ADD CntPol_Erp char(3)"
            Actualiza_BDCnt()
            ' CntPrm_Tc01 ends with two decimals, whereas CntPol_Tc and CntCdx_Tc, added in step
            ' 11, keep five.
            strVersion = "ALTER TABLE CntPrm ALTER COLUMN CntPrm_Tc01 decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPro ALTER COLUMN CntPro_Deb decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPro ALTER COLUMN CntPro_Hab decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRep ALTER COLUMN CntRep_Tot1 decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRep ALTER COLUMN CntRep_Tot2 decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRes ALTER COLUMN CntRes_Tot1 decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRes ALTER COLUMN CntRes_Tot2 decimal (18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntVta ALTER COLUMN CntVta_Imp decimal (18,2)"
            Actualiza_BDCnt()
            Mid$(strVector, 3, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 4
        Leer_TablaVersion()
        ' If the version read failed, this step is skipped entirely, and the next block reads the
        ' table again.
        If bolError = False Then
            ' Unlike the other steps, this one runs only when character 4 is exactly "0". A blank
            ' or missing character skips the step and never sets its flag, so the count in
            ' Validar_Version stays below 14.
            If Mid$(strVector, 4, 1) = "0" Then
                ' CntDot starts with no rows, so vwDot stays empty until rows are inserted into
                ' CntDot.
                strVersion = "CREATE TABLE CntDot (CntDot_Cta char(19) NOT NULL, CntDot_Tip char(1), CntDot_Act char(1), PRIMARY KEY (CntDot_Cta))"
                Actualiza_BDCnt()
                ' The INNER JOIN hides any CntDot row whose account key is absent from CntCat.
                ' aTipo is the constant '-' for every row.
                strVersion = "CREATE VIEW vwDot AS SELECT CntDot.CntDot_Cta AS aCta, CntCat.CntCat_Nombre AS aNom, CntDot.CntDot_Tip AS aTip, '-' AS aTipo, CntDot.CntDot_Act AS aAct FROM CntDot INNER JOIN CntCat ON CntDot.CntDot_Cta = CntCat.CntCat_Clave"
                Actualiza_BDCnt()
                Mid$(strVector, 4, 1) = "1"
                strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
                Actualiza_BDCnt()
            End If
        End If
        'Version 5
        Leer_TablaVersion()
        ' Step 5 adds four columns to CntPrm and then seeds values into a single row.
        If Mid$(strVector, 5, 1) <> "1" Then
            ' The quoted text values written below are converted by SQL Server to decimal(18,4),
            ' so '16' is stored as 16.0000.
            strVersion = "ALTER TABLE CntPrm ADD CntPrm_Iva0 decimal (18,4)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPrm ADD CntPrm_Iva1 decimal (18,4)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPrm ADD CntPrm_Iva2 decimal (18,4)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPrm ADD CntPrm_Iva3 decimal (18,4)"
            Actualiza_BDCnt()
            ' "0" is not blank, so it is stored as '0', not NULL. Only the CntPrm row with key
            ' '0001' is set. Other rows keep NULL in the four new columns.
            strVersion = "UPDATE CntPrm SET CntPrm_Iva0 = " & PreparaStr("16") & " ,CntPrm_Iva1 = " & PreparaStr("11") & " ,CntPrm_Iva2 = " & PreparaStr("0") & " ,CntPrm_Iva3 = " & PreparaStr("0") & " WHERE CntPrm_Cve = " & PreparaStr("0001")
            Actualiza_BDCnt()
            Mid$(strVector, 5, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 6
        Leer_TablaVersion()
        ' Step 6 adds two columns to CntPro and rebuilds vwPro so they appear in it as aLoc and
        ' aTipAct.
        If Mid$(strVector, 6, 1) <> "1" Then
            strVersion = "ALTER TABLE CntPro ADD CntPro_Loc char(3)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPro ADD CntPro_TipAct char(3)"
            Actualiza_BDCnt()
            ' Each view is dropped before it is recreated. When the view does not exist the DROP
            ' fails, the error is ignored, and the CREATE still runs.
            strVersion = "DROP VIEW vwPro"
            Actualiza_BDCnt()
            ' The INNER JOIN on CntProCat_Pol leaves out CntPro rows whose policy has no CntProCat
            ' entry.
            strVersion = "CREATE VIEW vwPro AS SELECT CntPro.CntPro_Con AS aCon, CntPro.CntPro_Pol AS aPol, CntProCat.CntProCat_Tit AS aTit, CntProCat.CntProCat_Tip AS aTip, CntPro.CntPro_Cta AS aCta, CntPro.CntPro_Nom AS aNom, CntPro.CntPro_Des AS aDes, CntPro.CntPro_Deb AS aDeb, CntPro.CntPro_Hab AS aHab, CntPro.CntPro_Num AS aNum, CntPro.CntPro_CA AS aCA, CntPro.CntPro_Loc AS aLoc, CntPro.CntPro_TipAct AS aTipAct FROM CntPro INNER JOIN CntProCat ON CntPro.CntPro_Pol = CntProCat.CntProCat_Pol"
            Actualiza_BDCnt()
            Mid$(strVector, 6, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 7
        Leer_TablaVersion()
        ' Step 7 creates three tables and two views, and seeds AnfRaf with 17 rows and AnfCta with
        ' 24. If a CREATE TABLE fails because the table already exists, the seeding inserts still
        ' run, and each key already present is rejected one row at a time.
        If Mid$(strVector, 7, 1) <> "1" Then
            ' AnfRaf must exist before Grabar_RazFin inserts into it. The same holds for AnfCta
            ' and Grabar_CatCon below.
            strVersion = "CREATE TABLE AnfRaf (AnfRaf_Cve char(03) NOT NULL, AnfRaf_Des char(100), PRIMARY KEY (AnfRaf_Cve))"
            Actualiza_BDCnt()
            Grabar_RazFin()
            strVersion = "CREATE TABLE AnfCta (AnfCta_Cve char(03) NOT NULL, AnfCta_Des char(100), AnfCta_CtaCnt char(19), AnfCta_CtaDes char(100), PRIMARY KEY (AnfCta_Cve))"
            Actualiza_BDCnt()
            Grabar_CatCon()
            ' AnfSeguridad is created empty. Its key AnfSeguridad_Consecutivo is a plain int with
            ' no identity, so each insert must supply the next number itself.
            strVersion = "CREATE TABLE AnfSeguridad (AnfSeguridad_Consecutivo int NOT NULL, AnfSeguridad_NumeroUsuario char(4), AnfSeguridad_NombreUsuario char(60), AnfSeguridad_Fecha datetime, AnfSeguridad_Hora char(15), AnfSeguridad_Tipo char(1), AnfSeguridad_Actividad char(200), PRIMARY KEY (AnfSeguridad_Consecutivo))"
            Actualiza_BDCnt()
            ' These two views only rename columns with the "a" prefix and apply no filter, so each
            ' returns every row of its table. A CREATE VIEW on a missing table fails and is passed
            ' over like any other statement.
            strVersion = "CREATE VIEW vwRaf AS SELECT AnfRaf_Cve AS aCve, AnfRaf_Des AS aDes FROM AnfRaf"
            Actualiza_BDCnt()
            strVersion = "CREATE VIEW vwAnfCta AS SELECT AnfCta_Cve AS aCve, AnfCta_Des AS aDes, AnfCta_CtaCnt AS aCtaCnt, AnfCta_CtaDes AS aCtaDes FROM AnfCta"
            Actualiza_BDCnt()
            Mid$(strVector, 7, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 8
        Leer_TablaVersion()
        ' Step 8 creates CntLim with no primary key and no rows, plus a view that renames all ten
        ' of its columns.
        If Mid$(strVector, 8, 1) <> "1" Then
            strVersion = "CREATE TABLE CntLim (CntLim_Cta char(8), CntLim_NomCta char(80), CntLim_Mes char(2), CntLim_NomMes char(12), CntLim_SalI decimal (18,2), CntLim_Car decimal (18,2), CntLim_Abo decimal (18,2), CntLim_Sal decimal (18,2), CntLim_CarA decimal (18,2), CntLim_AboA decimal (18,2))"
            Actualiza_BDCnt()
            strVersion = "CREATE VIEW vwLim AS SELECT CntLim_Cta AS aCta, CntLim_NomCta AS aNomCta, CntLim_Mes AS aMes, CntLim_NomMes AS aNomMes, CntLim_SalI AS aSalI, CntLim_Car AS aCar, CntLim_Abo AS aAbo, CntLim_Sal AS aSal, CntLim_CarA AS aCarA, CntLim_AboA AS aAboA FROM CntLim"
            Actualiza_BDCnt()
            Mid$(strVector, 8, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 9
        Leer_TablaVersion()
        ' Step 9 turns the formula columns into text and sets the account columns to char(19). A
        ' stored account longer than 19 characters makes its ALTER fail, and that column stays as
        ' it was while the rest of the step runs.
        If Mid$(strVector, 9, 1) <> "1" Then
            strVersion = "ALTER TABLE CntEfi ALTER COLUMN CntEfi_For1 text"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntEfi ALTER COLUMN CntEfi_For2 text"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRep ALTER COLUMN CntRep_Cta1 char(19)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRep ALTER COLUMN CntRep_For1 text"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRes ALTER COLUMN CntRes_Cta1 char(19)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntRes ALTER COLUMN CntRes_For1 text"
            Actualiza_BDCnt()
            Mid$(strVector, 9, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 10
        Leer_TablaVersion()
        ' Step 10 depends on its order. CntCatSat is created before it is filled, CntTipPol gets
        ' its two columns before Alta_TipSat runs, and ChpSatBan exists before Alta_BancosSat. The
        ' three views rebuilt at its end read columns added earlier in this same step.
        If Mid$(strVector, 10, 1) <> "1" Then
            strVersion = "ALTER TABLE CntCat ADD CntCat_CodAgr char(10)"
            Actualiza_BDCnt()
            ' CntCat_Mon starts as int and is set to 0 here. Step 11 converts it to char(3) and
            ' overwrites it with 'MXN'.
            strVersion = "ALTER TABLE CntCat ADD CntCat_Mon int "
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwCatCta"
            Actualiza_BDCnt()
            ' aRub is the first character of the account key, so key "1101" gives "1". aVec keeps
            ' the first 20 characters of CntCat_Cen. The LEFT OUTER JOINs keep accounts whose type
            ' or nature key has no match, with NULL in the name columns.
            strVersion = "CREATE VIEW vwCatCta AS SELECT CntCat.CntCat_Clave AS aCve, CntCat.CntCat_Nombre AS aNom, CntTip.CntTip_Nombre AS aTip, CntNat.CntNat_Nombre AS aNat, LEFT(CntCat.CntCat_Cen, 20) AS aVec, LEFT(CntCat.CntCat_Clave, 1) AS aRub, CntCat.CntCat_Contra AS aContra, CntCat.CntCat_CodAgr AS aCodAgr, CntCat.CntCat_Mon AS aMon FROM CntCat LEFT OUTER JOIN CntTip ON CntCat.CntCat_Tip = CntTip.CntTip_Clave LEFT OUTER JOIN CntNat ON CntCat.CntCat_Nat = CntNat.CntNat_Clave"
            Actualiza_BDCnt()
            ' PreparaStr turns "0" into the literal '0', which SQL Server converts to the int 0
            ' for every CntCat row.
            strVersion = "UPDATE CntCat SET CntCat_Mon = " & PreparaStr("0")
            Actualiza_BDCnt()
            ' CntCatSat has three columns at this step, which is what Alta_CodigoAgrupador
            ' inserts. The Niv column arrives in step 11.
            strVersion = "CREATE TABLE CntCatSat (CntCatSat_Cve char(10) NOT NULL, CntCatSat_Des char(80), CntCatSat_Sta char(1), PRIMARY KEY (CntCatSat_Cve))"
            Actualiza_BDCnt()
            ' The CREATE TABLE above went through Actualiza_BDCnt, which closes cnnBDCnt, so the
            ' Open inside Alta_CodigoAgrupador finds it closed. The method inserts intMax rows
            ' with keys from "0" to "75.1".
            Alta_CodigoAgrupador()
            strVersion = "CREATE VIEW vwCatSat AS SELECT CntCatSat_Cve AS aCve, CntCatSat_Des AS aDes, CntCatSat_Sta AS aSta FROM CntCatSat"
            Actualiza_BDCnt()
            ' The new columns and vwTipPol must be in place before Alta_TipSat writes
            ' CntTipPol_TipSat and CntTipPol_TraSat.
            strVersion = "ALTER TABLE CntTipPol ADD CntTipPol_TipSat char(1)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntTipPol ADD CntTipPol_TraSat char(1)"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwTipPol"
            Actualiza_BDCnt()
            strVersion = "CREATE VIEW vwTipPol AS SELECT CntTipPol_Clave AS aCve, CntTipPol_Nombre AS aNom, CntTipPol_TipSat AS aTipSat, CntTipPol_TraSat AS aTraSat FROM CntTipPol"
            Actualiza_BDCnt()
            ' Alta_TipSat opens cnnBDCnt itself and closes it at the end, so the next
            ' Actualiza_BDCnt can open it again.
            Alta_TipSat()
            strVersion = "CREATE TABLE ChpSatBan (ChpSatBan_Cve char(3) NOT NULL, ChpSatBan_Nom char(80), PRIMARY KEY (ChpSatBan_Cve))"
            Actualiza_BDCnt()
            ' Inserts the built-in bank list, two values per row, into the two-column ChpSatBan
            ' just created.
            Alta_BancosSat()
            strVersion = "CREATE VIEW vwChpSatBan AS SELECT ChpSatBan_Cve AS aCve, ChpSatBan_Nom AS aNom FROM ChpSatBan"
            Actualiza_BDCnt()
            ' ChpBan_SatCveBan is char(3) like ChpSatBan_Cve, so the LEFT OUTER JOIN in vwBancos
            ' compares equal-width keys.
            strVersion = "ALTER TABLE ChpBan ADD ChpBan_SatCveBan char(3)"
            Actualiza_BDCnt()
            ' vwBancos is dropped and recreated here so it shows ChpBan_SatCveBan and the bank
            ' name from ChpSatBan. Step 11 rebuilds it once more with aNalExt.
            strVersion = "DROP VIEW vwBancos"
            Actualiza_BDCnt()
            ' The LEFT OUTER JOIN keeps banks whose ChpBan_SatCveBan is NULL or has no match in
            ' ChpSatBan.
            strVersion = "CREATE VIEW vwBancos AS SELECT ChpBan.ChpBan_Num AS aNum, ChpBan.ChpBan_Nom AS aNom, ChpBan.ChpBan_Suc AS aSuc, ChpBan.ChpBan_CtaBco AS aCtb, ChpMon.Chp_Des AS aMon, ChpBan.ChpBan_CtaCnt AS aCtc, ChpBan.ChpBan_CtaCom AS aCtd, ChpBan.ChpBan_Fol AS aFol, ChpBan.ChpBan_DigFol AS aDig, ChpBan.ChpBan_Logo AS aLogo, ChpBan.ChpBan_Che AS aChe, ChpBan.ChpBan_MaxMov AS aMaxMov, ChpBan.ChpBan_SatCveBan AS aSatCveBan, ChpSatBan.ChpSatBan_Nom AS aSatNomBan FROM ChpBan INNER JOIN ChpMon ON ChpBan.ChpBan_Mon = ChpMon.Chp_Mon LEFT OUTER JOIN ChpSatBan ON ChpBan.ChpBan_SatCveBan = ChpSatBan.ChpSatBan_Cve"
            Actualiza_BDCnt()
            ' The eight CntPol columns added here start as NULL in existing rows. vwDiagrl and
            ' vwPol below expose them.
            strVersion = "ALTER TABLE CntPol ADD CntPol_BanOri char(3)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_CtaBanOri char(20)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_BanDes char(3)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_CtaBanDes char(20)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_RfcBenef char(13)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_NomBenef char(80)"
            Actualiza_BDCnt()
            ' char(36) is the length of a UUID written in its usual hyphenated form.
            strVersion = "ALTER TABLE CntPol ADD CntPol_Uuid char(36)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_DescPol char(150)"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwDiaGrl"
            Actualiza_BDCnt()
            ' This version joins CntTipPol and CntCat with INNER JOINs, so a line whose policy
            ' type or account has no match drops out of the view. The step 2 definition joined
            ' only CntPol and CntCdx. aMes2 carries the stored CntPol_Mes next to aMes, which is
            ' computed from the date.
            strVersion = "CREATE VIEW vwDiagrl AS SELECT CntPol.CntPol_Clave AS aCve, CntPol.CntPol_Fec AS aFec, CntPol.CntPol_Tip + CntPol.CntPol_Fol AS aPol, CntCdx.CntCdx_Cta AS aCta, CntCdx.CntCdx_Nom AS aNom, CntCdx.CntCdx_Des AS aDes, 0 AS aIni, CntCdx.CntCdx_Deb AS aDeb, CntCdx.CntCdx_Hab AS aHab, 0 AS aFin, CntCdx.CntCdx_Ref AS aRef, MONTH(CntPol.CntPol_Fec) AS aMes, CntPol.CntPol_Tip AS aTip, CntPol.CntPol_Mes AS aMes2, CntPol.CntPol_Fol AS aFol, CntPol.CntPol_Erp AS aErp, CntPol.CntPol_BanOri AS aBanOri, CntPol.CntPol_CtaBanOri AS aCtaBanOri, CntPol.CntPol_BanDes AS aBanDes, CntPol.CntPol_CtaBanDes AS aCtaBanDes, CntPol.CntPol_RfcBenef AS aRfcBenef, CntPol.CntPol_NomBenef AS aNomBenef, CntPol.CntPol_Uuid AS aUuid, CntTipPol.CntTipPol_TipSat AS aTipSat, CntTipPol.CntTipPol_TraSat AS aTraSat, CntPol.CntPol_DescPol AS aDescPol, CntCat.CntCat_Mon AS aMon FROM CntPol INNER JOIN CntCdx ON CntPol.CntPol_Clave = CntCdx.CntCdx_Clave INNER JOIN CntTipPol ON CntPol.CntPol_Tip = CntTipPol.CntTipPol_Clave INNER JOIN CntCat ON CntCdx.CntCdx_Cta = CntCat.CntCat_Clave"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwPol"
            Actualiza_BDCnt()
            ' aDeb and aHab are sums over the policy's lines, so debit lines of 100 and 50 give
            ' aDeb 150. The LEFT OUTER JOIN keeps a policy with no lines, with NULL sums. Every
            ' non-aggregated column is repeated in GROUP BY. A column added to the SELECT must be
            ' added there too, or the CREATE fails and is passed over.
            strVersion = "CREATE VIEW vwPol AS SELECT CntPol.CntPol_Clave AS aCve, CntPol.CntPol_Tip + CntPol.CntPol_Fol AS aPol, CntPol.CntPol_Tip AS aTip, CntPol.CntPol_Fol AS aFol, CntPol.CntPol_Mes AS aMes, CntPol.CntPol_Fec AS aFec, SUM(CntCdx.CntCdx_Deb) AS aDeb, SUM(CntCdx.CntCdx_Hab) AS aHab, CntPol.CntPol_Erp AS aErp, CntPol.CntPol_BanOri AS aBanOri, CntPol.CntPol_CtaBanOri AS aCtaBanOri, CntPol.CntPol_BanDes AS aBanDes, CntPol.CntPol_CtaBanDes AS aCtaBanDes, CntPol.CntPol_RfcBenef AS aRfcBenef, CntPol.CntPol_NomBenef AS aNomBenef, CntPol.CntPol_Uuid AS aUuid, CntTipPol.CntTipPol_TipSat AS aTipSat, CntTipPol.CntTipPol_TraSat AS aTraSat, CntPol.CntPol_DescPol AS aDescPol FROM CntPol INNER JOIN CntTipPol ON CntPol.CntPol_Tip = CntTipPol.CntTipPol_Clave LEFT OUTER JOIN CntCdx ON CntPol.CntPol_Clave = CntCdx.CntCdx_Clave GROUP BY CntPol.CntPol_Tip, CntPol.CntPol_Mes, CntPol.CntPol_Fol, CntPol.CntPol_Clave, CntPol.CntPol_Tip + CntPol.CntPol_Fol, CntPol.CntPol_Fec, CntPol.CntPol_Erp, CntPol.CntPol_BanOri, CntPol.CntPol_CtaBanOri, CntPol.CntPol_BanDes, CntPol.CntPol_CtaBanDes, CntPol.CntPol_RfcBenef, CntPol.CntPol_NomBenef, CntPol.CntPol_Uuid, CntTipPol.CntTipPol_TipSat, CntTipPol.CntTipPol_TraSat, CntPol.CntPol_DescPol "
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwPolCdx"
            Actualiza_BDCnt()
            ' vwPolCdx has one row per line and, unlike vwPol, carries no CntTipPol columns. Step
            ' 11 rebuilds it with line-level Uuid, Rfc and Tc columns.
            strVersion = "CREATE VIEW vwPolCdx AS SELECT CntCdx.CntCdx_Con AS aCon, CntPol.CntPol_Clave AS aCve, CntPol.CntPol_Tip AS aTip, CntPol.CntPol_Fol AS aFol, CntPol.CntPol_Mes AS aMes, CntPol.CntPol_Fec AS aFec, CntCdx.CntCdx_Cta AS aCta, CntCdx.CntCdx_Nom AS aNom, CntCdx.CntCdx_Des AS aDes, CntCdx.CntCdx_Deb AS aDeb, CntCdx.CntCdx_Hab AS aHab, CntCdx.CntCdx_Ref AS aRef, CntPol.CntPol_Erp AS aErp, CntPol.CntPol_Uuid AS aUuid, CntPol.CntPol_DescPol AS aDescPol FROM CntPol INNER JOIN CntCdx ON CntPol.CntPol_Clave = CntCdx.CntCdx_Clave"
            Actualiza_BDCnt()
            Mid$(strVector, 10, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 11
        Leer_TablaVersion()
        ' Step 11 first changes existing columns and data, then loads four catalogs from files,
        ' then adds columns and rebuilds four views. A missing file stops the step inside its
        ' loader, so everything before that loader is repeated on the next run.
        If Mid$(strVector, 11, 1) <> "1" Then
            ' Every account's currency becomes 'MXN', whatever it held before. The '0' values
            ' written in step 10 survive the type change only until this UPDATE.
            strVersion = "ALTER TABLE CntCat ALTER COLUMN CntCat_Mon char(3)"
            Actualiza_BDCnt()
            strVersion = "UPDATE CntCat SET CntCat_Mon = " & PreparaStr("MXN")
            Actualiza_BDCnt()
            ' A blank argument becomes NULL, so this step clears the grouping code of every
            ' account.
            strVersion = "UPDATE CntCat SET CntCat_CodAgr = " & PreparaStr("")
            Actualiza_BDCnt()
            ' The Niv column must exist before Alta_CatSat inserts four values per row.
            strVersion = "ALTER TABLE CntCatSat ADD CntCatSat_Niv char(1)"
            Actualiza_BDCnt()
            ' The view lists its columns by name, so it is rebuilt to expose the new CntCatSat_Niv
            ' as aNiv; the old definition would not show it.
            strVersion = "DROP VIEW vwCatSat"
            Actualiza_BDCnt()
            strVersion = "CREATE VIEW vwCatSat AS SELECT CntCatSat_Cve AS aCve, CntCatSat_Des AS aDes, CntCatSat_Sta AS aSta, CntCatSat_Niv AS aNiv FROM CntCatSat"
            Actualiza_BDCnt()
            ' intTip = 0 selects the four-field layout. The loader truncates CntCatSat first, so
            ' the 280 built-in rows from step 10 are replaced by the file's contents.
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CodigoAgrupadorSat.csv"
            intTip = 0
            ' Under intTip 0, a line "A,2,1.1,CAJA Y EFECTIVO" inserts key '1.1', description
            ' 'CAJA Y EFECTIVO', Sta 'A' and Niv '2'.
            Alta_CatSat()
            ' Each catalog table is created before its loader runs, because the loader truncates
            ' it and then inserts into it.
            strVersion = "CREATE TABLE CntCatMon (CntCatMon_Cve char(3) NOT NULL, CntCatMon_Des char(80), PRIMARY KEY (CntCatMon_Cve))"
            Actualiza_BDCnt()
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CatalogoMonedasSat.csv"
            ' Each line gives a key for the char(3) CntCatMon_Cve and a description. A longer key
            ' makes only that row's insert fail, and the remaining rows still load.
            Alta_CatMon()
            strVersion = "CREATE VIEW vwCatMon AS SELECT CntCatMon_Cve AS aCve, CntCatMon_Des AS aDes FROM CntCatMon"
            Actualiza_BDCnt()
            ' ChpSatBan_Des must exist before Alta_CatBanSat inserts three values per row.
            strVersion = "ALTER TABLE ChpSatBan ADD ChpSatBan_Des char(150)"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwChpSatBan"
            Actualiza_BDCnt()
            strVersion = "CREATE VIEW vwChpSatBan AS SELECT ChpSatBan_Cve AS aCve, ChpSatBan_Nom AS aNom, ChpSatBan_Des AS aDes FROM ChpSatBan"
            Actualiza_BDCnt()
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CatalogoBancosSat.csv"
            ' From here on ChpSatBan has three columns, which matches the three values the file
            ' loader inserts per row.
            Alta_CatBanSat()
            strVersion = "CREATE TABLE CntMetPag (CntMetPag_Cve char(2) NOT NULL, CntMetPag_Des char(80), PRIMARY KEY (CntMetPag_Cve))"
            Actualiza_BDCnt()
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CatalogoMetodosPagoSat.csv"
            ' CntMetPag_Cve is char(2). A key such as "01" fits, while a three-character key is
            ' rejected for that row alone.
            Alta_MetPag()
            strVersion = "CREATE VIEW vwCntMetPag AS SELECT CntMetPag_Cve AS aCve, CntMetPag_Des AS aDes FROM CntMetPag"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE ChpBan ADD ChpBan_NalExt char(1)"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwBancos"
            Actualiza_BDCnt()
            strVersion = "CREATE VIEW vwBancos AS SELECT ChpBan.ChpBan_Num AS aNum, ChpBan.ChpBan_Nom AS aNom, ChpBan.ChpBan_Suc AS aSuc, ChpBan.ChpBan_CtaBco AS aCtb, ChpMon.Chp_Des AS aMon, ChpBan.ChpBan_CtaCnt AS aCtc, ChpBan.ChpBan_CtaCom AS aCtd, ChpBan.ChpBan_Fol AS aFol, ChpBan.ChpBan_DigFol AS aDig, ChpBan.ChpBan_Logo AS aLogo, ChpBan.ChpBan_Che AS aChe, ChpBan.ChpBan_MaxMov AS aMaxMov, ChpBan.ChpBan_SatCveBan AS aSatCveBan, ChpSatBan.ChpSatBan_Nom AS aSatNomBan, ChpBan_NalExt AS aNalExt FROM ChpBan INNER JOIN ChpMon ON ChpBan.ChpBan_Mon = ChpMon.Chp_Mon LEFT OUTER JOIN ChpSatBan ON ChpBan.ChpBan_SatCveBan = ChpSatBan.ChpSatBan_Cve"
            Actualiza_BDCnt()
            ' Every existing bank is marked 'N'. The same goes for every account's CntCat_Uuid
            ' further down.
            strVersion = "UPDATE ChpBan SET ChpBan_NalExt = " & PreparaStr("N")
            Actualiza_BDCnt()
            ' CntPrm_VecMod is fixed at 228 characters, the same length that StrDup produces just
            ' below.
            strVersion = "ALTER TABLE CntPrm ADD CntPrm_VecMod char(228)"
            Actualiza_BDCnt()
            ' PreparaStr trims these 228 spaces to blank and returns NULL, so CntPrm_VecMod ends
            ' up NULL rather than 228 spaces.
            strVecMod = StrDup(228, " ")
            strVersion = "UPDATE CntPrm SET CntPrm_VecMod = " & PreparaStr(strVecMod)
            Actualiza_BDCnt()
            ' CntPol_Tc, and later CntCdx_Tc, are decimal(18,5), giving five decimals. All columns
            ' added in this group start as NULL.
            strVersion = "ALTER TABLE CntPol ADD CntPol_Tc decimal (18,5)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_MetPag char(2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntPol ADD CntPol_NalExt char(1)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCdx ADD CntCdx_Uuid char(36)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCdx ADD CntCdx_Rfc char(20)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCdx ADD CntCdx_Tc decimal(18,5)"
            Actualiza_BDCnt()
            ' Despite its name, CntCat_Uuid is char(1), wide enough only for a single letter such
            ' as the 'N' written next.
            strVersion = "ALTER TABLE CntCat ADD CntCat_Uuid char(1)"
            Actualiza_BDCnt()
            strVersion = "UPDATE CntCat SET CntCat_Uuid = " & PreparaStr("N")
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwCatCta"
            Actualiza_BDCnt()
            ' Final shape of vwCatCta: it adds aUuid to the step 10 version and leaves the joins
            ' and the aRub and aVec expressions unchanged.
            strVersion = "CREATE VIEW vwCatCta AS SELECT CntCat.CntCat_Clave AS aCve, CntCat.CntCat_Nombre AS aNom, CntTip.CntTip_Nombre AS aTip, CntNat.CntNat_Nombre AS aNat, LEFT(CntCat.CntCat_Cen, 20) AS aVec, LEFT(CntCat.CntCat_Clave, 1) AS aRub, CntCat.CntCat_Contra AS aContra, CntCat.CntCat_CodAgr AS aCodAgr, CntCat.CntCat_Mon AS aMon, CntCat.CntCat_Uuid AS aUuid FROM CntCat LEFT OUTER JOIN CntTip ON CntCat.CntCat_Tip = CntTip.CntTip_Clave LEFT OUTER JOIN CntNat ON CntCat.CntCat_Nat = CntNat.CntNat_Clave"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwDiaGrl"
            Actualiza_BDCnt()
            ' Final vwDiaGrl. It keeps the step 10 joins and adds the step 11 columns. aIni and
            ' aFin are the decimal literal 0.00 again, where step 10 used the integer 0.
            strVersion = "CREATE VIEW vwDiaGrl AS SELECT CntPol.CntPol_Clave AS aCve, CntPol.CntPol_Fec AS aFec, CntPol.CntPol_Tip + CntPol.CntPol_Fol AS aPol, CntCdx.CntCdx_Cta AS aCta, CntCdx.CntCdx_Nom AS aNom, CntCdx.CntCdx_Des AS aDes, 0.00 AS aIni, CntCdx.CntCdx_Deb AS aDeb, CntCdx.CntCdx_Hab AS aHab, 0.00 AS aFin, CntCdx.CntCdx_Ref AS aRef, MONTH(CntPol.CntPol_Fec) AS aMes, CntPol.CntPol_Tip AS aTip, CntPol.CntPol_Mes AS aMes2, CntPol.CntPol_Fol AS aFol, CntPol.CntPol_Erp AS aErp, CntPol.CntPol_BanOri AS aBanOri, CntPol.CntPol_CtaBanOri AS aCtaBanOri, CntPol.CntPol_BanDes AS aBanDes, CntPol.CntPol_CtaBanDes AS aCtaBanDes, CntPol.CntPol_RfcBenef AS aRfcBenef, CntPol.CntPol_NomBenef AS aNomBenef, CntPol.CntPol_Uuid AS aUuid, CntTipPol.CntTipPol_TipSat AS aTipSat, CntTipPol.CntTipPol_TraSat AS aTraSat, CntPol.CntPol_DescPol AS aDescPol, CntCat.CntCat_Mon AS aMon, CntPol.CntPol_Tc AS aTc, CntPol.CntPol_MetPag AS aMetPag, CntCat.CntCat_CodAgr AS aCodAgr, CntPol.CntPol_NalExt AS aNalExt, CntCdx.CntCdx_Uuid AS aUuidCdx, CntCat.CntCat_Uuid AS aUuidCat, CntCdx.CntCdx_Rfc AS aRfcCdx, CntCdx.CntCdx_Tc AS aTcCdx FROM CntPol INNER JOIN CntCdx ON CntPol.CntPol_Clave = CntCdx.CntCdx_Clave INNER JOIN CntTipPol ON CntPol.CntPol_Tip = CntTipPol.CntTipPol_Clave INNER JOIN CntCat ON CntCdx.CntCdx_Cta = CntCat.CntCat_Clave"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwPol"
            Actualiza_BDCnt()
            ' Final vwPol. The three new CntPol columns are added both to the SELECT list and to
            ' the GROUP BY, which keeps one row per policy.
            strVersion = "CREATE VIEW vwPol AS SELECT CntPol.CntPol_Clave AS aCve, CntPol.CntPol_Tip + CntPol.CntPol_Fol AS aPol, CntPol.CntPol_Tip AS aTip, CntPol.CntPol_Fol AS aFol, CntPol.CntPol_Mes AS aMes, CntPol.CntPol_Fec AS aFec, SUM(CntCdx.CntCdx_Deb) AS aDeb, SUM(CntCdx.CntCdx_Hab) AS aHab, CntPol.CntPol_Erp AS aErp, CntPol.CntPol_BanOri AS aBanOri, CntPol.CntPol_CtaBanOri AS aCtaBanOri, CntPol.CntPol_BanDes AS aBanDes, CntPol.CntPol_CtaBanDes AS aCtaBanDes, CntPol.CntPol_RfcBenef AS aRfcBenef, CntPol.CntPol_NomBenef AS aNomBenef, CntPol.CntPol_Uuid AS aUuid, CntTipPol.CntTipPol_TipSat AS aTipSat, CntTipPol.CntTipPol_TraSat AS aTraSat, CntPol.CntPol_DescPol AS aDescPol, CntPol.CntPol_Tc AS aTc, CntPol.CntPol_MetPag AS aMetPag, CntPol.CntPol_NalExt AS aNalExt FROM CntPol INNER JOIN CntTipPol ON CntPol.CntPol_Tip = CntTipPol.CntTipPol_Clave LEFT OUTER JOIN CntCdx ON CntPol.CntPol_Clave = CntCdx.CntCdx_Clave GROUP BY CntPol.CntPol_Tip, CntPol.CntPol_Mes, CntPol.CntPol_Fol, CntPol.CntPol_Clave, CntPol.CntPol_Tip + CntPol.CntPol_Fol, CntPol.CntPol_Fec, CntPol.CntPol_Erp, CntPol.CntPol_BanOri, CntPol.CntPol_CtaBanOri, CntPol.CntPol_BanDes, CntPol.CntPol_CtaBanDes, CntPol.CntPol_RfcBenef, CntPol.CntPol_NomBenef, CntPol.CntPol_Uuid, CntTipPol.CntTipPol_TipSat, CntTipPol.CntTipPol_TraSat, CntPol.CntPol_DescPol, CntPol.CntPol_Tc, CntPol.CntPol_MetPag, CntPol.CntPol_NalExt"
            Actualiza_BDCnt()
            strVersion = "DROP VIEW vwPolCdx"
            Actualiza_BDCnt()
            ' The INNER JOIN to CntCat added for aMon means that a line whose account is missing
            ' from CntCat no longer appears in vwPolCdx.
            strVersion = "CREATE VIEW vwPolCdx AS SELECT CntCdx.CntCdx_Con AS aCon, CntPol.CntPol_Clave AS aCve, CntPol.CntPol_Tip AS aTip, CntPol.CntPol_Fol AS aFol, CntPol.CntPol_Mes AS aMes, CntPol.CntPol_Fec AS aFec, CntCdx.CntCdx_Cta AS aCta, CntCdx.CntCdx_Nom AS aNom, CntCdx.CntCdx_Des AS aDes, CntCdx.CntCdx_Deb AS aDeb, CntCdx.CntCdx_Hab AS aHab, CntCdx.CntCdx_Ref AS aRef, CntPol.CntPol_Erp AS aErp, CntPol.CntPol_Uuid AS aUuid, CntPol.CntPol_DescPol AS aDescPol, CntCdx.CntCdx_Uuid AS aUuidCdx, CntCdx.CntCdx_Rfc AS aRfcCdx, CntCdx.CntCdx_Tc AS aTcCdx, CntCat.CntCat_Mon AS aMon FROM CntPol INNER JOIN CntCdx ON CntPol.CntPol_Clave = CntCdx.CntCdx_Clave INNER JOIN CntCat ON CntCdx.CntCdx_Cta = CntCat.CntCat_Clave"
            Actualiza_BDCnt()
            Mid$(strVector, 11, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 12
        Leer_TablaVersion()
        ' Step 12 adds eleven decimal(18,2) columns, CntCat_PreMes02 to CntCat_PreMes12, all NULL
        ' in existing rows. No view is rebuilt to include them.
        If Mid$(strVector, 12, 1) <> "1" Then
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes02 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes03 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes04 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes05 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes06 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes07 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes08 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes09 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes10 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes11 decimal(18,2)"
            Actualiza_BDCnt()
            strVersion = "ALTER TABLE CntCat ADD CntCat_PreMes12 decimal(18,2)"
            Actualiza_BDCnt()
            Mid$(strVector, 12, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Actualizar Tabla de Bancos
        'Version 13
        Leer_TablaVersion()
        ' Step 13 runs only the bank catalog loader. It relies on ChpSatBan_Des from step 11,
        ' because the loader inserts three values per row.
        If Mid$(strVector, 13, 1) <> "1" Then
            ' Reloads the same file as step 11. The truncate discards any change made to ChpSatBan
            ' since then.
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CatalogoBancosSat.csv"
            Alta_CatBanSat()
            Mid$(strVector, 13, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        'Version 14
        Leer_TablaVersion()
        ' Step 14 replaces all four catalogs from the second set of files. Alta_CatSat runs first,
        ' so if its file is missing, none of the four tables is emptied in this step.
        If Mid$(strVector, 14, 1) <> "1" Then
            'Requerimiento del SAT de nuevas cuentas y 
            'actualizacion de descripciones para cuentas ya existentes.
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CodigoAgrupadorSat2.csv"
            ' intTip = 1 selects the layout without the leading column. strRub is blank, so
            ' CntCatSat_Sta is NULL for every row from this file. intTip stays 1 after this.
            intTip = 1
            ' Each loader truncates its table before reading. These second files replace the
            ' earlier catalogs rather than merge with them, and a missing file throws before its
            ' table is emptied.
            Alta_CatSat()
            ' If this bank file is missing, CntCatSat has already been reloaded and stays
            ' reloaded, while CntCatMon and CntMetPag keep their step 11 contents until a later
            ' run.
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CatalogoBancosSat2.csv"
            Alta_CatBanSat()
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CatalogoMonedasSat2.csv"
            Alta_CatMon()
            strArch = strPF & "\Grupo VERTICE\Contabilidad\TxtSat\CatalogoMetodosPagoSat2.csv"
            Alta_MetPag()
            Mid$(strVector, 14, 1) = "1"
            strVersion = "UPDATE CntVersion SET CntVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDCnt()
        End If
        ' This overwrites bolError, so the value returned to the caller reflects only the flag
        ' count, not whether individual statements succeeded.
        Validar_Version()
    End Sub
    ''' <summary>
    ''' Counts the "1" characters in positions 1 to 100. Mid$ past the end returns "", so a shorter
    ''' vector is fine. The count must be exactly 14: "11111111111111" gives 14 and bolError False,
    ''' 13 ones give True, and a stray "1" at position 15 or later gives 15 and also True. A new
    ''' step needs this 14 raised to match.
    ''' </summary>
    Private Sub Validar_Version()
        ' The count restarts at zero on each call, so it reflects only the vector as last read or
        ' edited.
        intVer = 0
        For intI = 1 To 100
            If Mid$(strVector, intI, 1) = "1" Then
                intVer = intVer + 1
            End If
        Next
        If intVer <> 14 Then
            bolError = True
        Else
            bolError = False
        End If
    End Sub
    ''' <summary>
    ''' Borra_MetPag empties CntMetPag on its own connection before this method opens cnnBDCnt.
    ''' FileOpen runs first and outside the Try, so a missing file throws to the caller before the
    ''' table is emptied, and the step's flag is not written. Each line is "key,description". Text
    ''' after a second comma is dropped.
    ''' </summary>
    Private Sub Alta_MetPag()
        ' File number 1 is shared by all four loaders. Each closes it in Finally before the next
        ' opens it, so loaders must not be nested.
        FileOpen(1, strArch, OpenMode.Input)
        Borra_MetPag()
        Try
            ' Borra_MetPag has just closed cnnBDCnt through Actualiza_datosCnt, so this Open finds
            ' it closed.
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            ' EOF is tested before each LineInput, so an empty file inserts nothing and leaves the
            ' table empty.
            While EOF(1) = False
                strLinea = LineInput(1)
                ' The line is split on commas only, so a quoted description that contains a comma
                ' is cut at that comma and keeps its quote characters. No Trim happens here, but
                ' PreparaStr trims both values, so " 01 , X " still stores '01' and 'X'.
                Dim strCampos() As String = Split(strLinea, ",")
                strCve = strCampos(0)
                ' A line without a comma makes strCampos(1) throw. The outer Catch then ends the
                ' load at that line, and the rows inserted before it stay.
                strDes = strCampos(1)
                strDatos = "INSERT INTO CntMetPag VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strDes) & ")"
                ' Actualiza_datosCnt2 runs on the connection opened above and swallows errors row
                ' by row. A duplicate key skips that row and the loop goes on.
                Actualiza_datosCnt2()
            End While
            cmdDatos.Dispose()
        Catch ex As Exception
        Finally
            ' Finally closes the file and the connection even when a line throws, so the next
            ' loader can reuse file number 1.
            FileClose(1)
            cnnBDCnt.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as Alta_MetPag, for CntCatMon: open the file, truncate, read "key,description"
    ''' lines and insert each on one open connection. Unlike Alta_MetPag, it trims both fields and
    ''' cuts the description to the 80 characters of CntCatMon_Des.
    ''' </summary>
    Private Sub Alta_CatMon()
        FileOpen(1, strArch, OpenMode.Input)
        Borra_CatMon()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            While EOF(1) = False
                strLinea = LineInput(1)
                Dim strCampos() As String = Split(strLinea, ",")
                strCve = strCampos(0).Trim
                strDes = strCampos(1).Trim
                ' A 95-character description keeps its first 80 characters. The key is not cut, so
                ' a key longer than three characters makes that row's insert fail and the loop
                ' continues.
                If Len(strDes) > 80 Then
                    strDes = Mid(strDes, 1, 80)
                End If
                strDatos = "INSERT INTO CntCatMon VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strDes) & ")"
                Actualiza_datosCnt2()
            End While
            cmdDatos.Dispose()
        Catch ex As Exception
        Finally
            FileClose(1)
            cnnBDCnt.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the grouping-code catalog after truncating CntCatSat. With intTip 0 each line is
    ''' "rubric,level,code,description". With intTip 1 it is "level,code,description".
    ''' </summary>
    Private Sub Alta_CatSat()
        FileOpen(1, strArch, OpenMode.Input)
        ' Borra_CatSat opens and closes cnnBDCnt itself to run its TRUNCATE, so it must run before
        ' the Open below.
        Borra_CatSat()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            While EOF(1) = False
                strLinea = LineInput(1)
                Dim strCampos() As String = Split(strLinea, ",")
                ' intTip is class state set by the caller. Any value other than 0 or 1 leaves the
                ' previous line's values in place and inserts them again, which then fails as a
                ' duplicate key.
                Select Case intTip
                    Case 0
                        strRub = strCampos(0).Trim
                        strNiv = strCampos(1).Trim
                        strCod = strCampos(2).Trim
                        strDes = strCampos(3).Trim
                    Case 1
                        strRub = ""
                        ' Example under intTip 1: the line "2,1.1,CAJA Y EFECTIVO" gives Niv '2',
                        ' key '1.1' and description 'CAJA Y EFECTIVO'.
                        strNiv = strCampos(0).Trim
                        strCod = strCampos(1).Trim
                        strDes = strCampos(2).Trim
                End Select
                ' CntCatSat_Des is char(80). A 95-character description keeps its first 80
                ' characters.
                If Len(strDes) > 80 Then
                    strDes = Mid(strDes, 1, 80)
                End If
                ' CntCatSat columns run Cve, Des, Sta, Niv, so strRub lands in CntCatSat_Sta. Four
                ' values need the Niv column added in step 11.
                strDatos = "INSERT INTO CntCatSat VALUES (" & PreparaStr(strCod) & "," & PreparaStr(strDes) & "," & PreparaStr(strRub) & "," & PreparaStr(strNiv) & ")"
                ' Insert failures leave no trace. A key repeated in the file keeps its first
                ' occurrence, and a key longer than the ten characters of CntCatSat_Cve is
                ' rejected.
                Actualiza_datosCnt2()
            End While
            cmdDatos.Dispose()
        Catch ex As Exception
        Finally
            FileClose(1)
            cnnBDCnt.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Empties CntCatSat with a TRUNCATE run through Actualiza_datosCnt, which opens and closes
    ''' cnnBDCnt itself, so callers invoke it while the connection is closed. TRUNCATE removes all
    ''' rows at once, so a later failure while reading the file leaves the table empty or partly
    ''' filled.
    ''' </summary>
    Private Sub Borra_CatSat()
        Try
            strDatos = "TRUNCATE TABLE CntCatSat "
            dapDatos.DeleteCommand = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            Actualiza_datosCnt()
        Catch ex As Exception
        Finally
            ' The TRUNCATE runs through Actualiza_datosCnt, which swallows errors. If the table is
            ' absent, the loader still goes on to open the file.
            dapDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same as Borra_CatSat, for CntCatMon.
    ''' </summary>
    Private Sub Borra_CatMon()
        Try
            strDatos = "TRUNCATE TABLE CntCatMon "
            dapDatos.DeleteCommand = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            Actualiza_datosCnt()
        Catch ex As Exception
        Finally
            dapDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same as Borra_CatSat, for CntMetPag.
    ''' </summary>
    Private Sub Borra_MetPag()
        Try
            strDatos = "TRUNCATE TABLE CntMetPag "
            dapDatos.DeleteCommand = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            Actualiza_datosCnt()
        Catch ex As Exception
        Finally
            dapDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Each field is read in its own Try, so a short line falls back to defaults instead of ending
    ''' the load. A blank line gives key "000" and NULL name and description, and a second blank
    ''' line then fails silently as a duplicate "000".
    ''' </summary>
    Private Sub Alta_CatBanSat()
        FileOpen(1, strArch, OpenMode.Input)
        Borra_CatBanSat()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            While EOF(1) = False
                strLinea = LineInput(1)
                ' Example: "2,NAME,LONG NAME" inserts ('002','NAME','LONG NAME'). A line holding
                ' only "2,NAME" falls back to a blank description for the missing third field,
                ' which PreparaStr stores as NULL.
                Dim strCampos() As String = Split(strLinea, ",")
                Try
                    strCve = strCampos(0).Trim
                Catch ex As Exception
                    strCve = "000"
                End Try
                ' Left-pads the key to 3 characters: "2" becomes "002" and "12" becomes "012". A
                ' key longer than 3 gives StrDup a negative count. That throws, and the outer
                ' Catch ends the load at that line.
                strCve = StrDup(3 - Len(strCve), "0") & strCve
                Try
                    strNom = strCampos(1).Trim
                Catch ex As Exception
                    strNom = ""
                End Try
                ' Name and description are cut to the char(80) of ChpSatBan_Nom and the char(150)
                ' of ChpSatBan_Des.
                If Len(strNom) > 80 Then
                    strNom = Mid(strNom, 1, 80)
                End If
                Try
                    strDes = strCampos(2).Trim
                Catch ex As Exception
                    strDes = ""
                End Try
                If Len(strDes) > 150 Then
                    strDes = Mid(strDes, 1, 150)
                End If
                ' Three values per row need ChpSatBan_Des, which step 11 adds. Against the
                ' two-column table of step 10, every insert from this loader would fail.
                strDatos = "INSERT INTO ChpSatBan VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strNom) & "," & PreparaStr(strDes) & ")"
                Actualiza_datosCnt2()
            End While
            cmdDatos.Dispose()
        Catch ex As Exception
        Finally
            FileClose(1)
            cnnBDCnt.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Same as Borra_CatSat, for ChpSatBan. Bank rows loaded by step 10 or by an earlier file are
    ''' removed with it.
    ''' </summary>
    Private Sub Borra_CatBanSat()
        Try
            strDatos = "TRUNCATE TABLE ChpSatBan "
            dapDatos.DeleteCommand = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            Actualiza_datosCnt()
        Catch ex As Exception
        Finally
            dapDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same loop as Alta_CodigoAgrupador, holding cnnBDCnt open across all intMax inserts.
    ''' Its three values per row match CntCatSat only before step 11 adds CntCatSat_Niv.
    ''' </summary>
    Private Sub Alta_CodigoAgrupador2()
        cnnBDCnt.ConnectionString = modstrcnnBDCnt
        cnnBDCnt.Open()
        For intI = 1 To intMax
            Asigna_CodigoAgrupador()
            strDatos = "INSERT INTO CntCatSat VALUES (" & PreparaStr(strCveX) & "," & PreparaStr(strDesX) & "," & PreparaStr(strSta) & ")"
            Actualiza_datosCnt2()
        Next
        cnnBDCnt.Close()
        cmdDatos.Dispose()
    End Sub
    ''' <summary>
    ''' Reads column 0 of the first row as a string. A NULL or non-character value throws and sets
    ''' bolError. With no rows, bolError is True and strVector keeps its previous value.
    ''' </summary>
    Private Sub Leer_TablaVersion()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            ' Because of SELECT *, the vector's position depends on column order:
            ' CntVersion_Vector must be the first column for GetString(0) to read it.
            strVersion = "SELECT * FROM CntVersion"
            cmdVersion = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
            darVersion = cmdVersion.ExecuteReader
            If darVersion.HasRows Then
                If darVersion.Read = True Then
                    bolError = False
                    ' Trim drops leading blanks as well as trailing ones, so a stored " 1111"
                    ' would shift every flag one place to the left.
                    strVector = darVersion.GetString(0).Trim
                End If
            Else
                bolError = True
            End If
        Catch ex As Exception
            bolError = True
        Finally
            cmdVersion.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Twin of Leer_TablaVersion for OpeVersion on cnnBDOpe. It writes strVectorOpe and the same
    ''' bolError, so a call to it between a read of CntVersion and a test of bolError would change
    ''' the result of that test.
    ''' </summary>
    Private Sub Leer_TablaVersionOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strVersion = "SELECT * FROM OpeVersion"
            cmdVersion = New SqlClient.SqlCommand(strVersion, cnnBDOpe)
            darVersion = cmdVersion.ExecuteReader
            If darVersion.HasRows Then
                If darVersion.Read = True Then
                    bolError = False
                    strVectorOpe = darVersion.GetString(0).Trim
                End If
            Else
                bolError = True
            End If
        Catch ex As Exception
            bolError = True
        Finally
            cmdVersion.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The order matters. RESULTADO is renamed to GASTOS before the new RESULTADO row is inserted,
    ''' so that UPDATE cannot catch the new row. The routine cannot be repeated: a second run would
    ''' turn the inserted RESULTADO row into GASTOS. Only flag 1 keeps it from running twice.
    ''' </summary>
    Private Sub Modifica_Resultados()
        ' All three statements run through Actualiza_datosCnt, each on a fresh open of cnnBDCnt.
        ' Worked case: rows EGRESOS and RESULTADO become COSTO and GASTOS, and then a new
        ' RESULTADO row with '0' is added.
        strVersion = "UPDATE CntGre SET CntGre_Rub = " & PreparaStr("COSTO") & " WHERE CntGre_Rub = " & PreparaStr("EGRESOS")
        dapVersion.UpdateCommand = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
        strDatos = strVersion
        Actualiza_datosCnt()
        strVersion = "UPDATE CntGre SET CntGre_Rub = " & PreparaStr("GASTOS") & " WHERE CntGre_Rub = " & PreparaStr("RESULTADO")
        dapVersion.UpdateCommand = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
        strDatos = strVersion
        Actualiza_datosCnt()
        ' "0" is not blank, so PreparaStr stores '0' rather than NULL.
        strVersion = "INSERT INTO CntGre VALUES (" & PreparaStr("RESULTADO") & "," & PreparaStr("0") & ")"
        dapVersion.InsertCommand = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
        strDatos = strVersion
        Actualiza_datosCnt()
    End Sub
    ''' <summary>
    ''' Fills the arrays, then inserts indexes 1 to intMaxBan, with element 0 never used. Two values
    ''' per row match ChpSatBan's two columns at this step. Alta_Registro beeps once per row, 92
    ''' times in all. Step 11 truncates and reloads ChpSatBan from a file, replacing these rows.
    ''' </summary>
    Private Sub Alta_BancosSat()
        cnnBDCnt.ConnectionString = modstrcnnBDCnt
        cnnBDCnt.Open()
        ' Asignar_Bancos fills the arrays again on each call, so the inserted rows match its
        ' current contents.
        Asignar_Bancos()
        For intI = 1 To intMaxBan
            ' Index 1 gives an INSERT whose first value is '002' and whose second is the quoted
            ' name. A name containing a single quote has it doubled by PreparaStr.
            strDatos = "INSERT INTO ChpSatBan VALUES (" & PreparaStr(strCveBS(intI)) & "," & PreparaStr(strDesBS(intI)) & ")"
            Alta_Registro()
        Next
        cnnBDCnt.Close()
        cmdDatos.Dispose()
    End Sub
    ''' <summary>
    ''' Relies on cnnBDCnt already being open, as Alta_BancosSat leaves it.
    ''' </summary>
    Private Sub Alta_Registro()
        Try
            dapDatos.InsertCommand = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            Actualiza_datosCnt2()
        Catch ex As Exception
        Finally
            dapDatos.Dispose()
            ' Beep is in Finally, so it sounds for a failed insert as well as for a successful
            ' one.
            Beep()
        End Try
    End Sub
    ''' <summary>
    ''' Opens and closes its own connection, so call it only while cnnBDCnt is closed. Open on an
    ''' already open connection throws, the error is swallowed, and the statement silently does not
    ''' run. It never sets bolError.
    ''' </summary>
    Private Sub Actualiza_datosCnt()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            ' The row count from ExecuteNonQuery is discarded. An UPDATE that matches no rows
            ' looks the same to the caller as one that changed many.
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
        Finally
            cmdDatos.Dispose()
            cnnBDCnt.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The caller must have opened cnnBDCnt. Failures are swallowed and leave no trace the caller
    ''' can test.
    ''' </summary>
    Private Sub Actualiza_datosCnt2()
        Try
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            ' Unlike Actualiza_BDCnt2, this method does not record errors in bolError, so a loader
            ' cannot tell how many of its rows were inserted.
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens one connection per statement. bolError holds only this statement's outcome until the
    ''' next call overwrites it.
    ''' </summary>
    Private Sub Actualiza_BDCnt()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            cmdVersion = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
            dapVersion.InsertCommand = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
            cmdVersion.ExecuteNonQuery()
            ' bolError becomes False on success even if an earlier statement failed.
            ' Verifica_Version does not test it between statements.
            bolError = False
        Catch ex As Exception
            bolError = True
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs on cnnBDCnt as the caller left it. Alta_TipSat opens the connection before this is
    ''' reached through Grabar_TipSat.
    ''' </summary>
    Private Sub Actualiza_BDCnt2()
        Try
            cmdVersion = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
            dapVersion.InsertCommand = New SqlClient.SqlCommand(strVersion, cnnBDCnt)
            cmdVersion.ExecuteNonQuery()
            ' Same outcome rule as Actualiza_BDCnt. Alta_TipSat ignores it and tests only
            ' bolExisteTipPol.
            bolError = False
        Catch ex As Exception
            bolError = True
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of Actualiza_BDCnt for cnnBDOpe and modstrcnnBDOpe: one open, one statement from
    ''' strVersion, bolError for its outcome, then close and dispose.
    ''' </summary>
    Private Sub Actualiza_BDOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdVersion = New SqlClient.SqlCommand(strVersion, cnnBDOpe)
            dapVersion.InsertCommand = New SqlClient.SqlCommand(strVersion, cnnBDOpe)
            cmdVersion.ExecuteNonQuery()
            bolError = False
        Catch ex As Exception
            bolError = True
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the connection that Leer_TipPol and Grabar_TipSat share. Only policy types that
    ''' already exist in CntTipPol get the new codes. Absent keys are skipped without an error.
    ''' </summary>
    Private Sub Alta_TipSat()
        cnnBDCnt.ConnectionString = modstrcnnBDCnt
        cnnBDCnt.Open()
        ' Every block has the same shape: three assignments, a lookup, and an update when the key
        ' exists. strTip and strTra are single characters that fit the char(1) columns added in
        ' step 10. Fifteen keys are processed, from PA to PD.
        strCve = "PA"       '"Póliza de Ajuste"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        ' Leer_TipPol resets bolExisteTipPol to False before each lookup, so an absent key does
        ' not inherit the True of the key checked before it.
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "PV"       '"Póliza de Venta"
        strTip = "1"        '"Egreso"
        strTra = "2"        '"Pago"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "CH"       '"Cheque"
        strTip = "2"        '"Ingreso"
        strTra = "0"        '"Cobro"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "CV"       '"Comprobante de Venta"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "PT"       '"Póliza Total"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "SA"       '"Salarios"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "EN"       '"Entrada"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "DV"       '"Devolución de Venta"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "NC"       '"Nota de Crédito"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "PC"       '"Planeación de Cobros"
        strTip = "3"        '"Diario"
        strTra = "2"        '"Pago"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "PF"       '"Planeación de Facturas"
        strTip = "3"        '"Diario"
        strTra = "2"        '"Pago"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "PI"       '"Planeacion de Ingresos"
        strTip = "1"        '"Egreso"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "DP"       '"Devolución Proveedor"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "PN"       '"Polizas de Nómina"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If
        strCve = "PD"       '"Poliza Diario"
        strTip = "3"        '"Diario"
        strTra = "3"        '"No Aplica"
        Leer_TipPol()
        If bolExisteTipPol = True Then
            Grabar_TipSat()
        End If

        ' Closed once, after all fifteen lookups and updates have shared the one open connection.
        cnnBDCnt.Close()
        cnnBDCnt.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the UPDATE from strTip, strTra and strCve as Alta_TipSat left them. PreparaStr quotes
    ''' each value, so "3" becomes '3'. It runs on the already open cnnBDCnt through
    ''' Actualiza_BDCnt2.
    ''' </summary>
    Private Sub Grabar_TipSat()
        strVersion = "UPDATE CntTipPol SET CntTipPol_TipSat = " & PreparaStr(strTip) & " ,CntTipPol_TraSat = " & PreparaStr(strTra) & " WHERE CntTipPol_Clave = " & PreparaStr(strCve)
        Actualiza_BDCnt2()
    End Sub
    ''' <summary>
    ''' The reader is closed in Finally before Grabar_TipSat sends its UPDATE on the same
    ''' connection. Unless the connection string enables multiple active result sets, a
    ''' SqlConnection refuses a second command while a reader is open.
    ''' </summary>
    Private Sub Leer_TipPol()
        Try
            bolExisteTipPol = False
            ' The key enters the SQL text through PreparaStr, which doubles any single quote, so a
            ' key containing a quote stays one literal.
            strTipPol = "SELECT * FROM CntTipPol WHERE CntTipPol_Clave = " & PreparaStr(strCve)
            cmdTipPol = New SqlClient.SqlCommand(strTipPol, cnnBDCnt)
            dapTipPol.SelectCommand = New SqlClient.SqlCommand(strTipPol, cnnBDCnt)
            darTipPol = cmdTipPol.ExecuteReader
            If darTipPol.HasRows Then
                If darTipPol.Read = True Then
                    bolExisteTipPol = True
                End If
            End If
        Catch ex As Exception
        Finally
            cmdTipPol.Dispose()
            dapTipPol.Dispose()
            darTipPol.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Seventeen rows with keys "001" to "017", each written through Grabar_Razon. The keys fit
    ''' AnfRaf_Cve char(03), and the descriptions stay well under char(100).
    ''' </summary>
    Private Sub Grabar_RazFin()
        strCve = "001"
        strDes = "RAZON CIRCULANTE"
        Grabar_Razon()
        strCve = "002"
        strDes = "RAZON DE ACIDO O DE PAGO INMEDIATO"
        Grabar_Razon()
        strCve = "003"
        strDes = "CUENTAS POR COBRAR A VENTAS"
        Grabar_Razon()
        strCve = "004"
        strDes = "ROTACION DE CUENTAS POR COBRAR"
        Grabar_Razon()
        strCve = "005"
        strDes = "ROTACION DE INVENTARIOS"
        Grabar_Razon()
        strCve = "006"
        strDes = "CUENTAS POR COBRAR A CAPITAL DE TRABAJO"
        Grabar_Razon()
        strCve = "007"
        strDes = "INVENTARIOS A CAPITAL DE TRABAJO"
        Grabar_Razon()
        strCve = "008"
        strDes = "PASIVO TOTAL A CAPITAL CONTABLE"
        Grabar_Razon()
        strCve = "009"
        strDes = "PASIVO CIRCULANTE A CAPITAL CONTABLE"
        Grabar_Razon()
        strCve = "010"
        strDes = "PASIVO A LARGO PLAZO A CAPITAL CONTABLE"
        Grabar_Razon()
        strCve = "011"
        strDes = "CAPITAL CONTABLE A ACTIVOS TOTALES"
        Grabar_Razon()
        strCve = "012"
        strDes = "ACTIVOS TOTALES A CAPITAL CONTABLE"
        Grabar_Razon()
        strCve = "013"
        strDes = "ACTIVOS CIRCULANTES A CAPITAL CONTABLE"
        Grabar_Razon()
        strCve = "014"
        strDes = "ACTIVOS FIJOS NETOS A CAPITAL CONTABLE"
        Grabar_Razon()
        strCve = "015"
        strDes = "PASIVOS A LARGO PLAZA A CAPITAL DE TRABAJO"
        Grabar_Razon()
        strCve = "016"
        strDes = "CAPITAL DE TRABAJO A CAPITAL CONTABLE"
        Grabar_Razon()
        strCve = "017"
        strDes = "ACTIVOS TOTALES A PASIVOS TOTALES"
        Grabar_Razon()
    End Sub
    ''' <summary>
    ''' Both account fields are blank, so PreparaStr stores NULL in AnfCta_CtaCnt and AnfCta_CtaDes
    ''' for every concept row.
    ''' </summary>
    Private Sub Grabar_CatCon()
        strCtaContab = ""
        strDescContab = ""

        ' Twenty-four concept rows with keys "001" to "024", each passed to Grabar_Concepto with
        ' the blank account fields set above.
        strCve = "001"
        strDes = "ACTIVOS TOTALES"
        Grabar_Concepto()
        strCve = "002"
        strDes = "ACTIVOS CIRCULANTES"
        Grabar_Concepto()
        strCve = "003"
        strDes = "CAJA"
        Grabar_Concepto()
        strCve = "004"
        strDes = "BANCOS"
        Grabar_Concepto()
        strCve = "005"
        strDes = "INVERSIONES TEMPORALES DE INMEDIATA REALIZACION"
        Grabar_Concepto()
        strCve = "006"
        strDes = "CUENTAS POR COBRAR"
        Grabar_Concepto()
        strCve = "007"
        strDes = "INVENTARIOS"
        Grabar_Concepto()
        strCve = "008"
        strDes = "DEUDORES DIVERSOS"
        Grabar_Concepto()
        strCve = "009"
        strDes = "ACTIVOS FIJOS"
        Grabar_Concepto()
        strCve = "010"
        strDes = "PASIVOS TOTALES"
        Grabar_Concepto()
        strCve = "011"
        strDes = "PASIVOS CIRCULANTES"
        Grabar_Concepto()
        strCve = "012"
        strDes = "CUENTAS POR PAGAR"
        Grabar_Concepto()
        strCve = "013"
        strDes = "DOCUMENTOS POR PAGAR"
        Grabar_Concepto()
        strCve = "014"
        strDes = "ACREEDORES DIVERSOS"
        Grabar_Concepto()
        strCve = "015"
        strDes = "CAPITAL TOTAL"
        Grabar_Concepto()
        strCve = "016"
        strDes = "CAPITAL CONTABLE"
        Grabar_Concepto()
        strCve = "017"
        strDes = "RESERVA LEGAL"
        Grabar_Concepto()
        strCve = "018"
        strDes = "RESULTADO DE EJERCICIOS ANTERIORES"
        Grabar_Concepto()
        strCve = "019"
        strDes = "RESULTADO DEL EJERCICIO"
        Grabar_Concepto()
        strCve = "020"
        strDes = "VENTAS"
        Grabar_Concepto()
        strCve = "021"
        strDes = "COSTO DE VENTAS"
        Grabar_Concepto()
        strCve = "022"
        strDes = "GASTOS"
        Grabar_Concepto()
        strCve = "023"
        strDes = "PRESTAMOS HIPOTECARIOS"
        Grabar_Concepto()
        strCve = "024"
        strDes = "BONOS U OBLIGACIONES POR PAGAR"
        Grabar_Concepto()
    End Sub
    ''' <summary>
    ''' One connection per row. On a rerun each duplicate key fails silently on its own row.
    ''' </summary>
    Private Sub Grabar_Razon()
        strVersion = "INSERT INTO AnfRaf VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strDes) & ")"
        Actualiza_BDCnt()
    End Sub
    ''' <summary>
    ''' Four values in AnfCta column order: key, description, account key and account description.
    ''' Each passes through PreparaStr, and Actualiza_BDCnt runs the insert on a fresh connection.
    ''' </summary>
    Private Sub Grabar_Concepto()
        strVersion = "INSERT INTO AnfCta VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strDes) & "," & PreparaStr(strCtaContab) & "," & PreparaStr(strDescContab) & ")"
        Actualiza_BDCnt()
    End Sub
    ''' <summary>
    ''' intI is a class field read by Asigna_CodigoAgrupador, so the loop variable is also its
    ''' input. Three values per row match CntCatSat as created in step 10. Step 11 truncates these
    ''' rows and replaces them with the file catalog.
    ''' </summary>
    Private Sub Alta_CodigoAgrupador()
        cnnBDCnt.ConnectionString = modstrcnnBDCnt
        cnnBDCnt.Open()
        ' intI runs from 1 to 280. Each pass fills strCveX, strDesX and strSta and inserts them at
        ' once, before the next pass overwrites them.
        For intI = 1 To intMax
            Asigna_CodigoAgrupador()
            strDatos = "INSERT INTO CntCatSat VALUES (" & PreparaStr(strCveX) & "," & PreparaStr(strDesX) & "," & PreparaStr(strSta) & ")"
            Actualiza_datosCnt2()
        Next
        cnnBDCnt.Close()
        cmdDatos.Dispose()
    End Sub
    ''' <summary>
    ''' strSta is "3" unless a case sets it. Whole-number groups mostly set "2", and section
    ''' headings set "0" or "1". Codes are strings: under plain string ordering "18.9" falls after
    ''' "18.1" and before "19", while "65.10" falls before "65.2".
    ''' </summary>
    Private Sub Asigna_CodigoAgrupador()
        strSta = "3"
        ' Worked case: intI 62 gives key "18.9", description "ACTIVOS NO CIRCULANTES" and strSta
        ' "1". intI 4 gives "1.1" with the default "3".
        Select Case intI
            ' Case 1 is the top heading of the asset section, with strSta "0".
            Case 1
                strCveX = "0"
                strDesX = "ACTIVO "
                strSta = "0"
            Case 2
                strCveX = "0.0"
                strDesX = "ACTIVOS CIRCULANTES"
                strSta = "1"
            Case 3
                strCveX = "1"
                strDesX = "CAJA"
                strSta = "2"
            Case 4
                strCveX = "1.1"
                strDesX = "CAJA Y EFECTIVO"
            Case 5
                strCveX = "2"
                strDesX = "BANCOS"
                strSta = "2"
            Case 6
                strCveX = "2.1"
                strDesX = "BANCOS NACIONALES"
            Case 7
                strCveX = "2.2"
                strDesX = "BANCOS EXTRANJEROS"
            Case 8
                strCveX = "3"
                strDesX = "INVERSIONES"
                strSta = "2"
            Case 9
                strCveX = "3.1"
                strDesX = "INVERSIONES EN VALORES"
            Case 10
                strCveX = "3.2"
                strDesX = "INVERSIONES TEMPORALES"
            Case 11
                strCveX = "4"
                strDesX = "CLIENTES"
                strSta = "2"
            Case 12
                strCveX = "4.1"
                strDesX = "CLIENTES NACIONALES"
            Case 13
                strCveX = "4.2"
                strDesX = "CLIENTES EXTRANJEROS"
            Case 14
                strCveX = "4.3"
                strDesX = "PARTES RELACIONADAS"
            Case 15
                strCveX = "5"
                strDesX = "CUENTAS POR COBRAR"
                strSta = "2"
            Case 16
                strCveX = "5.1"
                strDesX = "DOCUMENTOS POR COBRAR CORTO PLAZO"
            Case 17
                strCveX = "5.2"
                strDesX = "PARTES RELACIONADAS"
            Case 18
                strCveX = "5.3"
                strDesX = "INTERESES POR COBRAR"
            Case 19
                strCveX = "6"
                strDesX = "TITULOS DE CREDITO"
                strSta = "2"
            Case 20
                strCveX = "6.1"
                strDesX = "TITULOS DE CREDITO"
            Case 21
                strCveX = "7"
                strDesX = "CREDITOS OTORGADOS"
                strSta = "2"
            Case 22
                strCveX = "7.1"
                strDesX = "CREDITOS OTORGADOS"
            Case 23
                strCveX = "8"
                strDesX = "DEUDORES DIVERSOS"
                strSta = "2"
            Case 24
                strCveX = "8.1"
                strDesX = "FUNCIONARIOS Y EMPLEADOS"
            Case 25
                strCveX = "8.2"
                strDesX = "SOCIOS Y ACCIONISTAS"
            Case 26
                strCveX = "8.3"
                strDesX = "PARTES RELACIONADAS"
            Case 27
                strCveX = "8.4"
                strDesX = "OTROS DEUDORES DIVERSOS"
            Case 28
                strCveX = "9"
                strDesX = "ESTIMACION DE CUENTAS INCOBRABLES"
                strSta = "2"
            Case 29
                strCveX = "9.1"
                strDesX = "ESTIMACION DE CUENTAS INCOBRABLES"
            Case 30
                strCveX = "10"
                strDesX = "PAGOS ANTICIPADOS"
                strSta = "2"
            Case 31
                strCveX = "10.1"
                strDesX = "SEGUROS Y FIANZAS PAGADAS POR ANTICIPADO"
            Case 32
                strCveX = "10.2"
                strDesX = "RENTAS PAGADAS POR ANTICIPADO"
            Case 33
                strCveX = "10.3"
                strDesX = "INTERESES PAGADOS POR ANTICIPADO"
            Case 34
                strCveX = "10.4"
                strDesX = "OTROS PAGOS ANTICIPADOS"
            Case 35
                strCveX = "11"
                strDesX = "IMPUESTOS A FAVOR"
                strSta = "2"
            Case 36
                strCveX = "11.1"
                strDesX = "IVA A FAVOR"
            Case 37
                strCveX = "11.2"
                strDesX = "ISR A FAVOR"
            Case 38
                strCveX = "11.3"
                strDesX = "IETU A FAVOR"
            Case 39
                strCveX = "11.4"
                strDesX = "IDE A FAVOR"
            Case 40
                strCveX = "11.5"
                strDesX = "IA A FAVOR"
            Case 41
                strCveX = "11.6"
                strDesX = "OTROS IMPUESTOS A FAVOR"
            Case 42
                strCveX = "12"
                strDesX = "PAGOS PROVISIONALES"
                strSta = "2"
            Case 43
                strCveX = "12.1"
                strDesX = "PAGOS PROVISIONALES DE ISR"
            Case 44
                strCveX = "13"
                strDesX = "INVENTARIOS"
                strSta = "2"
            Case 45
                strCveX = "13.1"
                strDesX = "INVENTARIOS"
            Case 46
                strCveX = "14"
                strDesX = "OBRAS EN PROCESO"
                strSta = "2"
            Case 47
                strCveX = "14.1"
                strDesX = "OBRAS EN PROCESO"
            Case 48
                strCveX = "15"
                strDesX = "IMPUESTOS ACREDITABLES PAGADOS"
                strSta = "2"
            Case 49
                strCveX = "15.1"
                strDesX = "IVA ACREDITABLE PAGADO"
            Case 50
                strCveX = "15.2"
                strDesX = "IVA ACREDITABLE DE IMPORTACION PAGADO"
            Case 51
                strCveX = "15.3"
                strDesX = "IEPS ACREDITABLE PAGADO"
            Case 52
                strCveX = "15.4"
                strDesX = "IEPS PAGADO EN IMPORTACION"
            Case 53
                strCveX = "16"
                strDesX = "IMPUESTOS ACREDITABLES POR PAGAR"
                strSta = "2"
            Case 54
                strCveX = "16.1"
                strDesX = "IVA PENDIENTE DE PAGO"
            Case 55
                strCveX = "16.2"
                strDesX = "IVA DE IMPORTACION PENDIENTE DE PAGO"
            Case 56
                strCveX = "16.3"
                strDesX = "IEPS PENDIENTE DE PAGO"
            Case 57
                strCveX = "16.4"
                strDesX = "IEPS PENDIENTE DE PAGO EN IMPORTACION"
            Case 58
                strCveX = "17"
                strDesX = "ANTICIPO A PROVEEDORES"
                strSta = "2"
            Case 59
                strCveX = "17.1"
                strDesX = "ANTICIPO A PROVEEDORES"
            Case 60
                strCveX = "18"
                strDesX = "OTROS ACTIVOS CIRCULANTES"
                strSta = "2"
            Case 61
                strCveX = "18.1"
                strDesX = "OTROS ACTIVOS CIRCULANTES"
            Case 62
                strCveX = "18.9"
                strDesX = "ACTIVOS NO CIRCULANTES"
                strSta = "1"
            Case 63
                strCveX = "19"
                strDesX = "TERRENOS"
                strSta = "2"
            Case 64
                strCveX = "19.1"
                strDesX = "TERRENOS"
            Case 65
                strCveX = "20"
                strDesX = "EDIFICIOS"
                strSta = "2"
            Case 66
                strCveX = "20.1"
                strDesX = "EDIFICIOS"
            Case 67
                strCveX = "21"
                strDesX = "MAQUINARIA Y EQUIPO"
                strSta = "2"
            Case 68
                strCveX = "21.1"
                strDesX = "MAQUINARIA Y EQUIPO"
            Case 69
                strCveX = "22"
                strDesX = "EQUIPO DE TRANSPORTE"
                strSta = "2"
            Case 70
                strCveX = "22.1"
                strDesX = "EQUIPO DE TRANSPORTE"
            Case 71
                strCveX = "23"
                strDesX = "MOBILIARIO Y EQUIPO DE OFICINA"
                strSta = "2"
            Case 72
                strCveX = "23.1"
                strDesX = "MOBILIARIO Y EQUIPO DE OFICINA"
            Case 73
                strCveX = "24"
                strDesX = "EQUIPO DE COMPUTO"
                strSta = "2"
            Case 74
                strCveX = "24.1"
                strDesX = "EQUIPO DE COMPUTO"
            Case 75
                strCveX = "25"
                strDesX = "DEPRECIACION ACUMULADA"
                strSta = "2"
            Case 76
                strCveX = "25.1"
                strDesX = "DEPRECIACION ACUMULADA DE EDIFICIOS"
            Case 77
                strCveX = "25.2"
                strDesX = "DEPRECIACION ACUMULADA DE MAQUINARIA Y EQUIPO"
            Case 78
                strCveX = "25.3"
                strDesX = "DEPRECIACION ACUMULADA DE EUIPO DE TRANSPORTE"
            Case 79
                strCveX = "25.4"
                strDesX = "DEPRECIAICON ACUMULADA DE MOBILIARIO Y EQUIPO"
            Case 80
                strCveX = "25.5"
                strDesX = "DEPRECIACION ACUMULADA DE EQUIPO DE COMPUTO"
            Case 81
                strCveX = "25.6"
                strDesX = "DEPRECIACION ACUMULADA DE OTROS ACTIVOS"
            Case 82
                strCveX = "26"
                strDesX = "ADAPTACIONES Y MEJORAS"
                strSta = "2"
            Case 83
                strCveX = "26.1"
                strDesX = "ADAPTACIONES Y MEJORAS"
            Case 84
                strCveX = "27"
                strDesX = "GASTOS PRE OPERATIVOS"
                strSta = "2"
            Case 85
                strCveX = "27.1"
                strDesX = "GASTOS PRE OPERATIVOS"
            Case 86
                strCveX = "28"
                strDesX = "GASTOS DE INSTALACION"
                strSta = "2"
            Case 87
                strCveX = "28.1"
                strDesX = "GASTOS DE INSTALACION"
            Case 88
                strCveX = "29"
                strDesX = "GASTOS DE ORGANIZACION"
                strSta = "2"
            Case 89
                strCveX = "29.1"
                strDesX = "GASTOS DE ORGANIZACION"
            Case 90
                strCveX = "30"
                strDesX = "INVESTIGACION Y DESARROLLO DE MERCADO"
                strSta = "2"
            Case 91
                strCveX = "30.1"
                strDesX = "INVESTIGACION Y DESARROLLO DE MERCADO"
            Case 92
                strCveX = "31"
                strDesX = "MARCAS Y PATENTES"
                strSta = "2"
            Case 93
                strCveX = "31.1"
                strDesX = "MARCAS Y PATENTES"
            Case 94
                strCveX = "32"
                strDesX = "DEPOSITOS EN GARANTIA"
                strSta = "2"
            Case 95
                strCveX = "32.1"
                strDesX = "DEPOSITOS EN GARANTIA"
            Case 96
                strCveX = "33"
                strDesX = "CREDITO MERCANTIL"
                strSta = "2"
            Case 97
                strCveX = "33.1"
                strDesX = "CREDITO MERCANTIL"
            Case 98
                strCveX = "34"
                strDesX = "IMPUESTOS DIFERIDOS"
                strSta = "2"
            Case 99
                strCveX = "34.1"
                strDesX = "IMPUESTOS DIFERIDOS"
            Case 100
                strCveX = "35"
                strDesX = "CUENTAS POR COBRAR A LARGO PLAZO"
                strSta = "2"
            Case 101
                strCveX = "35.1"
                strDesX = "CUENTAS POR COBRAR A LARGO PLAZO"
            Case 102
                strCveX = "36"
                strDesX = "OTROS ACTIVOS NO CIRCULANTES"
                strSta = "2"
            Case 103
                strCveX = "36.1"
                strDesX = "OTROS ACTIVOS NO CIRCULANTES"
            ' Case 104 begins the liability section with "36.8" and strSta "0", followed by "36.9"
            ' with "1". Both keys sort before group 37 in string order.
            Case 104
                strCveX = "36.8"
                strDesX = "PASIVO"
                strSta = "0"
            Case 105
                strCveX = "36.9"
                strDesX = "PASIVOS CIRCULANTES"
                strSta = "1"
            Case 106
                strCveX = "37"
                strDesX = "PROVEEDORES"
                strSta = "2"
            Case 107
                strCveX = "37.1"
                strDesX = "PROVEEDORES NACIONALES"
            Case 108
                strCveX = "37.2"
                strDesX = "PROVEEDORES EXTRANJEROS"
            Case 109
                strCveX = "37.3"
                strDesX = "PARTES RELACIONADAS"
            Case 110
                strCveX = "38"
                strDesX = "CUENTAS POR PAGAR A CORTO PLAZO"
                strSta = "2"
            Case 111
                strCveX = "38.1"
                strDesX = "DOCUMENTOS POR PAGAR"
            Case 112
                strCveX = "38.2"
                strDesX = "DOCUMENTOS POR PAGAR BANCARIOS"
            Case 113
                strCveX = "38.3"
                strDesX = "DIVIDENDOS POR PAGAR"
            Case 114
                strCveX = "38.4"
                strDesX = "PARTES RELACIONADAS"
            Case 115
                strCveX = "38.5"
                strDesX = "INTERESES POR PAGAR"
            Case 116
                strCveX = "39"
                strDesX = "ACREEDORES DIVERSOS"
                strSta = "2"
            Case 117
                strCveX = "39.1"
                strDesX = "SOCIOS, ACCIONISTAS O REPRESENTANTE LEGAL"
            Case 118
                strCveX = "39.2"
                strDesX = "PARTES RELACIONADAS"
            Case 119
                strCveX = "39.3"
                strDesX = "OTROS ACREEDORES DIVERSOS"
            Case 120
                strCveX = "40"
                strDesX = "ANTICIPO DE CLIENTES"
                strSta = "2"
            Case 121
                strCveX = "40.1"
                strDesX = "ANTICIPO DE CLIENTES"
            Case 122
                strCveX = "41"
                strDesX = "IMPUESTOS TRASLADADOS"
                strSta = "2"
            Case 123
                strCveX = "41.1"
                strDesX = "IVA TRASLADADO"
            Case 124
                strCveX = "41.2"
                strDesX = "IEPS TRASLADADO"
            Case 125
                strCveX = "42"
                strDesX = "IMPUESTOS TRASLADADOS COBRADOS"
                strSta = "2"
            Case 126
                strCveX = "42.1"
                strDesX = "IVA TRASLADADO COBRADO"
            Case 127
                strCveX = "42.2"
                strDesX = "IEPS TRASLADADO COBRADO"
            Case 128
                strCveX = "43"
                strDesX = "IMPUESTOS TRASLADADOS NO COBRADOS"
                strSta = "2"
            Case 129
                strCveX = "43.1"
                strDesX = "IVA TRASLADADO NO COBRADO"
            Case 130
                strCveX = "43.2"
                strDesX = "IEPS TRASLADADO NO COBRADO"
            Case 131
                strCveX = "44"
                strDesX = "IMPUESTOS Y DERECHOS POR PAGAR"
                strSta = "2"
            Case 132
                strCveX = "44.1"
                strDesX = "IVA POR PAGAR"
            Case 133
                strCveX = "44.2"
                strDesX = "IEPS POR PAGAR"
            Case 134
                strCveX = "44.3"
                strDesX = "ISR POR PAGAR"
            Case 135
                strCveX = "44.4"
                strDesX = "PTU POR PAGAR"
            Case 136
                strCveX = "44.5"
                strDesX = "IETU POR PAGAR"
            Case 137
                strCveX = "44.6"
                strDesX = "IMPUESTOS ESTATALES Y MUNICIPALES POR PAGAR"
            Case 138
                strCveX = "44.7"
                strDesX = "OTROS IMPUESTOS POR PAGAR"
            Case 139
                strCveX = "44.8"
                strDesX = "DERECHOS POR PAGAR"
            Case 140
                strCveX = "45"
                strDesX = "IMPUESTOS RETENIDOS"
                strSta = "2"
            Case 141
                strCveX = "45.1"
                strDesX = "RETENCIONES SALARIOS Y ASIMILADOS"
            Case 142
                strCveX = "45.2"
                strDesX = "RETENCIONES IVA"
            Case 143
                strCveX = "45.3"
                strDesX = "RETENCIONES ARRENDAMIENTO ISR"
            Case 144
                strCveX = "45.4"
                strDesX = "RETENCIONES SERVICIOS PROFESIONALES ISR"
            Case 145
                strCveX = "45.5"
                strDesX = "RETENCIONES DIVIDENDOS"
            Case 146
                strCveX = "45.6"
                strDesX = "OTRAS RETENCIONES"
            Case 147
                strCveX = "46"
                strDesX = "PAGOS POR TERCEROS"
                strSta = "2"
            Case 148
                strCveX = "46.1"
                strDesX = "PAGOS POR TERCEROS"
            Case 149
                strCveX = "47"
                strDesX = "OTROS PASIVOS CIRCULANTES"
                strSta = "2"
            Case 150
                strCveX = "47.1"
                strDesX = "OTROS PASIVOS CIRCULANTES"
            Case 151
                strCveX = "47.9"
                strDesX = "PASIVOS NO CIRCULANTES"
                strSta = "0"
            Case 152
                strCveX = "48"
                strDesX = "ACREEDORES A LARGO PLAZO"
                strSta = "2"
            Case 153
                strCveX = "48.1"
                strDesX = "SOCIOS, ACCIONISTAS O REPRESENTANTE LEGAL"
            Case 154
                strCveX = "48.2"
                strDesX = "PARTES RELACIONADAS"
            Case 155
                strCveX = "48.3"
                strDesX = "OTROS ACREEDORES A LARGO PLAZO"
            Case 156
                strCveX = "49"
                strDesX = "CUENTAS POR PAGAR A LARGO PLAZO"
                strSta = "2"
            Case 157
                strCveX = "49.1"
                strDesX = "DOCUMENTOS POR PAGAR A LARGO PLAZO"
            Case 158
                strCveX = "49.2"
                strDesX = "DOCUMENTOS POR PAGAR BANCARIOS A LARGO PLAZO"
            Case 159
                strCveX = "49.3"
                strDesX = "PARTES RELACIONADAS"
            Case 160
                strCveX = "49.4"
                strDesX = "HIPOTECAS PO PAGAR"
            Case 161
                strCveX = "49.5"
                strDesX = "INTERESES POR PAGAR A LARGO PLAZO"
            Case 162
                strCveX = "50"
                strDesX = "COBROS ANTICIPADOS"
                strSta = "2"
            Case 163
                strCveX = "50.1"
                strDesX = "RENTAS COBRADAS POR ANTICIPADO"
            Case 164
                strCveX = "50.2"
                strDesX = "INTERESES COBRADOS POR ANTICIPADO"
            Case 165
                strCveX = "50.3"
                strDesX = "FACTORAJE FINANCIERO"
            Case 166
                strCveX = "50.4"
                strDesX = "OTROS COBROS POR ANTICIPADO"
            Case 167
                strCveX = "51"
                strDesX = "OTROS PASIVOS A LARGO PLAZO"
                strSta = "2"
            Case 168
                strCveX = "51.1"
                strDesX = "OTROS PASIVOS A LARGO PLAZO"
            ' Case 169 opens the capital section as "51.9" with strSta "0".
            Case 169
                strCveX = "51.9"
                strDesX = "CAPITAL"
                strSta = "0"
            Case 170
                strCveX = "52"
                strDesX = "CAPITAL SOCIAL"
                strSta = "2"
            Case 171
                strCveX = "52.1"
                strDesX = "CAPITAL FIJO"
            Case 172
                strCveX = "52.2"
                strDesX = "CAPITAL VARIABLE"
            Case 173
                strCveX = "52.3"
                strDesX = "APORTACIONES PARA FUTUROS AUMENTOS DE CAPITAL"
            Case 174
                strCveX = "53"
                strDesX = "RESERVA LEGAL"
                strSta = "2"
            Case 175
                strCveX = "53.1"
                strDesX = "RESERVA LEGAL"
            Case 176
                strCveX = "54"
                strDesX = "RESULTADO DEL EJERCICIO"
                strSta = "2"
            Case 177
                strCveX = "54.1"
                strDesX = "UTILIDAD DEL EJERCICIO"
            Case 178
                strCveX = "54.2"
                strDesX = "PERDIDA DEL EJERCICIO"
            Case 179
                strCveX = "55"
                strDesX = "RESULTADO DE EJERCICIOS ANTERIORES"
                strSta = "2"
            Case 180
                strCveX = "55.1"
                strDesX = "UTILIDAD DE EJERCICIOS ANTERIORES"
            Case 181
                strCveX = "55.2"
                strDesX = "PERDIDA DE EJERCICIOS ANTERIORES"
            Case 182
                strCveX = "56"
                strDesX = "OTRAS CUENTAS DE CAPITAL"
                strSta = "2"
            Case 183
                strCveX = "56.1"
                strDesX = "OTRAS CUENTAS DE CAPITAL"
            Case 184
                strCveX = "56.9"
                strDesX = "INGRESOS"
                strSta = "0"
            Case 185
                strCveX = "57"
                strDesX = "VENTAS"
                strSta = "2"
            Case 186
                strCveX = "57.1"
                strDesX = "VENTAS GRAVADAS A TASA GENERAL CONTADO"
            Case 187
                strCveX = "57.2"
                strDesX = "VENTAS GRAVADAS A TASA GENERAL CREDITO"
            Case 188
                strCveX = "57.3"
                strDesX = "VENTAS GRAVADAS AL 0% CONTADO"
            Case 189
                strCveX = "57.4"
                strDesX = "VENTAS GRAVADAS AL 0% CREDITO"
            Case 190
                strCveX = "57.5"
                strDesX = "VENTAS EXENTAS CONTADO"
            Case 191
                strCveX = "57.6"
                strDesX = "VENTAS EXENTAS CREDITO"
            Case 192
                strCveX = "58"
                strDesX = "DEVOLUCIONES, DESCUENTOS Y REBAJAS SOBRE VENTAS"
            Case 193
                strCveX = "58.1"
                strDesX = "DEVOLUCIONES, DESCUNTOS Y REBAJAS SOBRE VENTAS A TASA GENERAL"
            Case 194
                strCveX = "58.2"
                strDesX = "DEVOLUCIONES, DESCUENTOS Y REBAJAS SOBRE VENTAS AL 0%"
            Case 195
                strCveX = "58.3"
                strDesX = "DEVOLUCIONES, DESCUENTOS Y REBAJAS SOBRE VENTAS EXENTAS"
            Case 196
                strCveX = "59"
                strDesX = "PRODUCTOS FINANCIEROS"
                strSta = "2"
            Case 197
                strCveX = "59.1"
                strDesX = "PRODUCTOS FINANCIEROS"
            Case 198
                strCveX = "60"
                strDesX = "OTROS INGRESOS"
                strSta = "2"
            Case 199
                strCveX = "60.1"
                strDesX = "OTROS INGRESOS"
            Case 200
                strCveX = "60.9"
                strDesX = "COSTOS"
                strSta = "0"
            Case 201
                strCveX = "61"
                strDesX = "COSTO DE VENTAS"
                strSta = "2"
            Case 202
                strCveX = "61.1"
                strDesX = "COSTO DE VENTAS"
            Case 203
                strCveX = "62"
                strDesX = "COMPRAS"
                strSta = "2"
            Case 204
                strCveX = "62.1"
                strDesX = "COMPRAS NACIONALES"
            Case 205
                strCveX = "62.2"
                strDesX = "COMPRAS AL EXTRANJERO"
            Case 206
                strCveX = "63"
                strDesX = "DEVOLUCIONES, DESCUENTOS Y REBAJAS SOBRE COMPRAS"
                strSta = "2"
            Case 207
                strCveX = "63.1"
                strDesX = "DEVOLUCIONES, DESCUENTOS Y REBAJAS SOBRE COMPRAS"
            Case 208
                strCveX = "64"
                strDesX = "OTRAS CUENTAS DE COSTOS"
                strSta = "2"
            Case 209
                strCveX = "64.1"
                strDesX = "OTRAS CUENTAS DE COSTOS"
            Case 210
                strCveX = "64.9"
                strDesX = "GASTOS"
                strSta = "0"
            Case 211
                strCveX = "65"
                strDesX = "GASTOS GENERALES"
                strSta = "2"
            Case 212
                strCveX = "65.1"
                strDesX = "GASTOS GENERALES"
            Case 213
                strCveX = "65.2"
                strDesX = "COMBUSTIBLES Y LUBRICANTES"
            Case 214
                strCveX = "65.3"
                strDesX = "CORREOS"
            Case 215
                strCveX = "65.4"
                strDesX = "INTERNET"
            Case 216
                strCveX = "65.5"
                strDesX = "VIATICOS Y GASTOS DE VIAJE"
            Case 217
                strCveX = "65.6"
                strDesX = "GASTOS DE REPRESENTACION"
            Case 218
                strCveX = "65.7"
                strDesX = "TELEFONO"
            Case 219
                strCveX = "65.8"
                strDesX = "AGUA"
            Case 220
                strCveX = "65.9"
                strDesX = "ELECTRICIDAD"
            Case 221
                strCveX = "65.10"
                strDesX = "VIGILANCIA Y LIMPIEZA"
            Case 222
                strCveX = "65.11"
                strDesX = "MATERIALES DE OFICINA"
            Case 223
                strCveX = "65.12"
                strDesX = "GASTOS LEGALES"
            Case 224
                strCveX = "65.13"
                strDesX = "MANTENIMIENTO Y CONSERVACION"
            Case 225
                strCveX = "65.14"
                strDesX = "SEGUROS Y FIANZAS"
            Case 226
                strCveX = "65.15"
                strDesX = "GASTOS NO DEDUCIBLES"
            Case 227
                strCveX = "65.16"
                strDesX = "OTROS IMPUESTOS Y DERECHOS"
            Case 228
                strCveX = "65.17"
                strDesX = "RECARGOS FISCALES"
            Case 229
                strCveX = "65.18"
                strDesX = "CUENTAS Y SUSCRIPCIONES"
            Case 230
                strCveX = "65.19"
                strDesX = "PROPAGANDA Y PUBLICIDAD"
            Case 231
                strCveX = "65.20"
                strDesX = "FOTOCOPIADO"
            Case 232
                strCveX = "65.21"
                strDesX = "DONATIVOS"
            Case 233
                strCveX = "65.22"
                strDesX = "ASISTENCIA TECNICA"
            Case 234
                strCveX = "65.23"
                strDesX = "FLETES"
            Case 235
                strCveX = "65.24"
                strDesX = "IMPUESTO DE IMPORTACION"
            Case 236
                strCveX = "65.25"
                strDesX = "IMPUESTO DE EXPORTACION"
            Case 237
                strCveX = "65.26"
                strDesX = "REGALIAS SIN RETENCION"
            Case 238
                strCveX = "65.27"
                strDesX = "REGALIAS SUJETAS AL 5%"
            Case 239
                strCveX = "65.28"
                strDesX = "REGALIAS SUJETAS AL 10%"
            Case 240
                strCveX = "65.29"
                strDesX = "REGALIAS SUJETAS AL 25%"
            Case 241
                strCveX = "65.30"
                strDesX = "REGALIAS SUJETAS AL 30%"
            Case 242
                strCveX = "65.31"
                strDesX = "COMISIONES SOBRE VENTAS"
            Case 243
                strCveX = "65.32"
                strDesX = "PATENTES Y MARCAS"
            Case 244
                strCveX = "65.33"
                strDesX = "MATERIAS PRIMAS DE PRODUCCION"
            Case 245
                strCveX = "65.34"
                strDesX = "MATERIALES AUXILIARES DE PRODUCCION"
            Case 246
                strCveX = "65.35"
                strDesX = "COMISIONES BANCARIAS"
            Case 247
                strCveX = "66"
                strDesX = "GASTOS DE VENTAS"
                strSta = "2"
            Case 248
                strCveX = "66.1"
                strDesX = "GASTOS DE VENTAS"
            Case 249
                strCveX = "67"
                strDesX = "GASTOS DE ADMINISTRACION"
                strSta = "2"
            Case 250
                strCveX = "67.1"
                strDesX = "GASTOS DE ADMINISTRACION"
            Case 251
                strCveX = "68"
                strDesX = "GASTOS FINANCIEROS"
                strSta = "2"
            Case 252
                strCveX = "68.1"
                strDesX = "GASTOS FINANCIEROS"
            Case 253
                strCveX = "69"
                strDesX = "OTROS GASTOS"
                strSta = "2"
            Case 254
                strCveX = "69.1"
                strDesX = "PERDIDA EN VENTA DE TERRENOS"
            Case 255
                strCveX = "69.2"
                strDesX = "PERDIDA EN VENTA DE EDIFICIOS Y CONSTRUCCIONES"
            Case 256
                strCveX = "69.3"
                strDesX = "PERDIDA EN VENTA DE MAQUINARIA"
            Case 257
                strCveX = "69.4"
                strDesX = "PERDIDA EN VENTA DE EQUIPO DE TRANSPORTE"
            Case 258
                strCveX = "69.5"
                strDesX = "PERDIDA EN VENTA DE MOBILIARIO Y EQUIPO"
            Case 259
                strCveX = "69.6"
                strDesX = "PERDIDA EN VENTA DE EQUIPO DE COMPUTO"
            Case 260
                strCveX = "69.7"
                strDesX = "PERDIDA EN ENAJENACION DE ACCIONES"
            Case 261
                strCveX = "69.8"
                strDesX = "PERDIDA POR DETERIORO DE ACTIVOS"
            Case 262
                strCveX = "69.9"
                strDesX = "OTROS"
            Case 263
                strCveX = "70"
                strDesX = "PARTICIPACION DE LOS TRABAJADORES EN LAS UTILIDADES"
                strSta = "2"
            Case 264
                strCveX = "70.1"
                strDesX = "PARTICIPACION DE LOS TRABAJADORES EN LAS UTILIDADES"
            Case 265
                strCveX = "71"
                strDesX = "GASTOS NO DEDUCIBLES"
                strSta = "2"
            Case 266
                strCveX = "71.1"
                strDesX = "GASTOS NO DEDUCIBLES"
            Case 267
                strCveX = "72"
                strDesX = "DEPRECIACION CONTABLE"
                strSta = "2"
            Case 268
                strCveX = "72.1"
                strDesX = "DEPRECIACION CONTABLE DE EDIFICIOS"
            Case 269
                strCveX = "72.2"
                strDesX = "DEPRECIACION CONTABLE DE MAQUINARIA Y EQUIPO"
            Case 270
                strCveX = "72.3"
                strDesX = "DEPRECIACION CONTABLE DE EQUIPO DE TRANSPORTE"
            Case 271
                strCveX = "72.4"
                strDesX = "DEPRECIACION CONTABLE DE MOBILIARIO Y EQUIPO"
            Case 272
                strCveX = "72.5"
                strDesX = "DEPRECIACION CONTABLE DE EQUIPO DE COMPUTO"
            Case 273
                strCveX = "72.6"
                strDesX = "DEPRECIACION CONTABLE DE OTROS EQUIPOS"
            Case 274
                strCveX = "73"
                strDesX = "AMORTIZACION CONTABLE"
                strSta = "2"
            Case 275
                strCveX = "73.1"
                strDesX = "AMORTIZACION CONTABLE"
            Case 276
                strCveX = "73.9"
                strDesX = "CUENTAS DE ORDEN"
                strSta = "0"
            Case 277
                strCveX = "74"
                strDesX = "CUCA"
                strSta = "2"
            Case 278
                strCveX = "74.1"
                strDesX = "CUCA"
            Case 279
                strCveX = "75"
                strDesX = "CUFIN"
                strSta = "2"
            ' Case 280 is the last case. intMax equals 280, so the loop in Alta_CodigoAgrupador
            ' ends here.
            Case 280
                strCveX = "75.1"
                strDesX = "CUFIN"
        End Select
    End Sub
    ''' <summary>
    ''' Builds a SQL literal for string concatenation. A blank or all-space argument becomes the
    ''' unquoted word NULL. Anything else is trimmed and has each single quote doubled, so " a'b "
    ''' becomes 'a''b'. An argument of Nothing throws on .Trim.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        ' Quotes are doubled before trimming, and the order does not change the result, since
        ' trimming only drops outer spaces. Example: "O'NEIL " gives 'O''NEIL'.
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function
    ''' <summary>
    ''' Indexes 1 to 92 must stay contiguous and end at intMaxBan. Adding a bank means raising both
    ''' array bounds and intMaxBan together. Keys need not be in order, since each row is a separate
    ''' insert.
    ''' </summary>
    Private Sub Asignar_Bancos()
        ' Each index holds a pair, a three-digit key in strCveBS and a name in strDesBS. Keys are
        ' text, so leading zeros such as those in "002" are kept.
        strCveBS(1) = "002"
        strDesBS(1) = "BANAMEX"
        strCveBS(2) = "006"
        strDesBS(2) = "BANCOMEXT"
        strCveBS(3) = "009"
        strDesBS(3) = "BANOBRAS"
        strCveBS(4) = "012"
        strDesBS(4) = "BBVA BANCOMER"
        strCveBS(5) = "014"
        strDesBS(5) = "SANTANDER"
        strCveBS(6) = "019"
        strDesBS(6) = "BANJERCITO"
        strCveBS(7) = "021"
        strDesBS(7) = "HSBC"
        strCveBS(8) = "030"
        strDesBS(8) = "BAJIO"
        strCveBS(9) = "032"
        strDesBS(9) = "IXE"
        strCveBS(10) = "036"
        strDesBS(10) = "INBURSA"
        strCveBS(11) = "037"
        strDesBS(11) = "INTERACCIONES"
        strCveBS(12) = "042"
        strDesBS(12) = "MIFEL"
        strCveBS(13) = "044"
        strDesBS(13) = "SCOTIABANK"
        strCveBS(14) = "058"
        strDesBS(14) = "BANREGIO"
        strCveBS(15) = "059"
        strDesBS(15) = "INVEX"
        strCveBS(16) = "060"
        strDesBS(16) = "BANSI"
        strCveBS(17) = "062"
        strDesBS(17) = "AFIRME"
        strCveBS(18) = "072"
        strDesBS(18) = "BANORTE"
        strCveBS(19) = "102"
        strDesBS(19) = "THE ROYAL BANK"
        strCveBS(20) = "103"
        strDesBS(20) = "AMERICAN EXPRESS"
        strCveBS(21) = "106"
        strDesBS(21) = "BAMSA"
        strCveBS(22) = "108"
        strDesBS(22) = "TOKYO"
        strCveBS(23) = "110"
        strDesBS(23) = "JP MORGAN"
        strCveBS(24) = "112"
        strDesBS(24) = "BMONEX"
        strCveBS(25) = "113"
        strDesBS(25) = "VE PR MAS"
        strCveBS(26) = "116"
        strDesBS(26) = "ING"
        strCveBS(27) = "124"
        strDesBS(27) = "DEUTSCHE"
        strCveBS(28) = "126"
        strDesBS(28) = "CREDIT SUISSE"
        strCveBS(29) = "127"
        strDesBS(29) = "AZTECA"
        strCveBS(30) = "128"
        strDesBS(30) = "AUTOFIN"
        strCveBS(31) = "129"
        strDesBS(31) = "BARCLAYS"
        strCveBS(32) = "130"
        strDesBS(32) = "COMPARTAMOS"
        strCveBS(33) = "131"
        strDesBS(33) = "BANCO FAMSA"
        strCveBS(34) = "132"
        strDesBS(34) = "BMULTIVA"
        strCveBS(35) = "133"
        strDesBS(35) = "ACTINVER"
        strCveBS(36) = "134"
        strDesBS(36) = "WAL-MART"
        strCveBS(37) = "135"
        strDesBS(37) = "NAFIN"
        strCveBS(38) = "136"
        strDesBS(38) = "INTERBANCO"
        strCveBS(39) = "137"
        strDesBS(39) = "BANCOPPEL"
        strCveBS(40) = "138"
        strDesBS(40) = "ABC CAPITAL"
        strCveBS(41) = "139"
        strDesBS(41) = "UBS BANK"
        strCveBS(42) = "140"
        strDesBS(42) = "CONSUBANCO"
        strCveBS(43) = "141"
        strDesBS(43) = "VOLKSWAGEN"
        strCveBS(44) = "143"
        strDesBS(44) = "CIBANCO"
        strCveBS(45) = "145"
        strDesBS(45) = "BBASE"
        strCveBS(46) = "166"
        strDesBS(46) = "BANSEFI"
        strCveBS(47) = "168"
        strDesBS(47) = "HIPOTECARIA FEDERAL"
        strCveBS(48) = "600"
        strDesBS(48) = "MONEXCB"
        strCveBS(49) = "601"
        strDesBS(49) = "GBM"
        strCveBS(50) = "602"
        strDesBS(50) = "MASARI"
        strCveBS(51) = "605"
        strDesBS(51) = "VALUE"
        strCveBS(52) = "606"
        strDesBS(52) = "ESTRUCTURADORES"
        strCveBS(53) = "607"
        strDesBS(53) = "TIBER"
        strCveBS(54) = "608"
        strDesBS(54) = "VECTOR"
        strCveBS(55) = "610"
        strDesBS(55) = "B&B"
        strCveBS(56) = "614"
        strDesBS(56) = "ACCIVAL"
        strCveBS(57) = "615"
        strDesBS(57) = "MERRIL LYNCH"
        strCveBS(58) = "616"
        strDesBS(58) = "FINAMEX"
        strCveBS(59) = "617"
        strDesBS(59) = "VALMEX"
        strCveBS(60) = "618"
        strDesBS(60) = "UNICA"
        strCveBS(61) = "619"
        strDesBS(61) = "MAPFRE"
        strCveBS(62) = "620"
        strDesBS(62) = "PROFUTURO"
        strCveBS(63) = "621"
        strDesBS(63) = "CB ACTINVER"
        strCveBS(64) = "622"
        strDesBS(64) = "OACTIN"
        strCveBS(65) = "623"
        strDesBS(65) = "SKANDIA"
        strCveBS(66) = "626"
        strDesBS(66) = "CBDEUTSCHE"
        strCveBS(67) = "627"
        strDesBS(67) = "ZURICH"
        strCveBS(68) = "628"
        strDesBS(68) = "ZURICHVI"
        strCveBS(69) = "629"
        strDesBS(69) = "SU CASITA"
        strCveBS(70) = "630"
        strDesBS(70) = "CB INTERCAM"
        strCveBS(71) = "631"
        strDesBS(71) = "CI BOLSA"
        strCveBS(72) = "632"
        strDesBS(72) = "BULLTICK CB"
        strCveBS(73) = "633"
        strDesBS(73) = "STERLING"
        strCveBS(74) = "634"
        strDesBS(74) = "FINCOMUN"
        strCveBS(75) = "636"
        strDesBS(75) = "HDI SEGUROS"
        strCveBS(76) = "637"
        strDesBS(76) = "ORDER"
        strCveBS(77) = "638"
        strDesBS(77) = "AKALA"
        strCveBS(78) = "640"
        strDesBS(78) = "CB JPMORGAN"
        strCveBS(79) = "642"
        strDesBS(79) = "REFORMA"
        strCveBS(80) = "646"
        strDesBS(80) = "STP"
        strCveBS(81) = "647"
        strDesBS(81) = "TELECOMM"
        strCveBS(82) = "648"
        strDesBS(82) = "EVERCORE"
        strCveBS(83) = "649"
        strDesBS(83) = "SKANDIA"
        strCveBS(84) = "651"
        strDesBS(84) = "SEGMTY"
        strCveBS(85) = "652"
        strDesBS(85) = "ASEA"
        strCveBS(86) = "653"
        strDesBS(86) = "KUSPIT"
        strCveBS(87) = "655"
        strDesBS(87) = "SOFIEXPRESS"
        strCveBS(88) = "656"
        strDesBS(88) = "UNAGRA"
        strCveBS(89) = "659"
        strDesBS(89) = "OPCIONES EMPRESARIALES DEL NOROESTE"
        strCveBS(90) = "901"
        strDesBS(90) = "CLS"
        strCveBS(91) = "902"
        strDesBS(91) = "INDEVAL"
        ' Index 92 holds key "670", lower than the "901" and "902" before it. Insert order does
        ' not matter, because ChpSatBan is keyed on the value and not on position.
        strCveBS(92) = "670"
        strDesBS(92) = "LIBERTAD"
    End Sub
    ''' <summary>
    ''' Builds the folder path from the first two characters of the current directory, the drive
    ''' letter and colon, so "D:\Work" gives a path on D:. Each level is created only if missing,
    ''' and CreateDirectory also creates any parent folder that does not exist.
    ''' </summary>
    Private Sub Verifica_TxtSat()
        strDir = Mid(CurDir(), 1, 2) & "\Grupo VERTICE\Contabilidad"
        If IO.Directory.Exists(strDir) = False Then
            IO.Directory.CreateDirectory(strDir)
        End If
        strDir = Mid(CurDir(), 1, 2) & "\Grupo VERTICE\Contabilidad\TxtSat"
        If IO.Directory.Exists(strDir) = False Then
            IO.Directory.CreateDirectory(strDir)
        End If
    End Sub
End Class
