''' <summary>
''' Stand-in for SQL Server, not the real server. It listens on 127.0.0.1, speaks the part of TDS
''' 7.4 that System.Data.SqlClient uses for a login and plain SQL batches, and runs each batch on a
''' SQLite file through Mono.Data.Sqlite, one connection shared under a lock. Only the four T-SQL
''' forms that SQLite lacks and the library sends are rewritten. No RPC, transactions or TLS.
''' </summary>
Public Class claSqlServer
    Dim lisServidor As TcpListener
    Dim cnnSqlite As SqliteConnection
    Public Sub New(ByVal intPuerto As Integer, ByVal strArchivo As String)
        lisServidor = New TcpListener(IPAddress.Loopback, intPuerto)
        cnnSqlite = New SqliteConnection("Data Source=" & strArchivo)
    End Sub
    ''' <summary>
    ''' The port listened on: the one chosen by the system when the server was created with 0.
    ''' </summary>
    Public ReadOnly Property Puerto As Integer
        Get
            Return CType(lisServidor.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property
    Public Sub Iniciar()
        cnnSqlite.Open()
        lisServidor.Start()
        Dim thrAceptar As New Thread(AddressOf Aceptar)
        thrAceptar.IsBackground = True
        thrAceptar.Start()
    End Sub
    Private Sub Aceptar()
        While True
            Dim thrCliente As New Thread(AddressOf Atender)
            thrCliente.IsBackground = True
            thrCliente.Start(lisServidor.AcceptTcpClient())
        End While
    End Sub
    ''' <summary>
    ''' One thread a connection. The client sends no logout: the loop ends when it closes the socket.
    ''' </summary>
    Private Sub Atender(ByVal objCliente As Object)
        Using cliCliente As TcpClient = CType(objCliente, TcpClient)
            Dim stmRed As NetworkStream = cliCliente.GetStream()
            Dim intTipo As Integer
            Try
                While True
                    Dim bytMensaje() As Byte = Leer_Mensaje(stmRed, intTipo)
                    Select Case intTipo
                        Case &H12
                            ' Pre-login: version 15.0.2000, encryption 0x02 (not supported).
                            Enviar(stmRed, New Byte() {0, 0, &HB, 0, 6, 1, 0, &H11, 0, 1, &HFF, &HF, 0, 7, &HD0, 0, 0, 2})
                        Case &H10
                            Enviar(stmRed, Respuesta_Login())
                        Case &H1
                            Dim intCabeceras As Integer = BitConverter.ToInt32(bytMensaje, 0)
                            Enviar(stmRed, Ejecutar_Lote(Encoding.Unicode.GetString(bytMensaje, intCabeceras, bytMensaje.Length - intCabeceras)))
                        Case &H6
                            Enviar(stmRed, Token_Done(&H20, 0))
                        Case Else
                            Dim stmRespuesta As New MemoryStream
                            Escribir_Error(stmRespuesta, "Only login and SQL batches are served here")
                            Enviar(stmRed, stmRespuesta.ToArray())
                    End Select
                End While
            Catch ex As IOException
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Reads the packets of one message up to the one with the end-of-message bit and returns
    ''' their bodies joined. The reset-connection bit is ignored.
    ''' </summary>
    Private Function Leer_Mensaje(ByVal stmRed As NetworkStream, ByRef intTipo As Integer) As Byte()
        Dim stmMensaje As New MemoryStream
        Dim bytCabecera(7) As Byte
        Do
            Leer_Bytes(stmRed, bytCabecera)
            intTipo = bytCabecera(0)
            Dim bytCuerpo(bytCabecera(2) * 256 + bytCabecera(3) - 9) As Byte
            Leer_Bytes(stmRed, bytCuerpo)
            stmMensaje.Write(bytCuerpo, 0, bytCuerpo.Length)
        Loop Until (bytCabecera(1) And 1) = 1
        Return stmMensaje.ToArray()
    End Function
    Private Sub Leer_Bytes(ByVal stmRed As NetworkStream, ByVal bytDestino() As Byte)
        Dim intLeidos As Integer = 0
        While intLeidos < bytDestino.Length
            Dim intN As Integer = stmRed.Read(bytDestino, intLeidos, bytDestino.Length - intLeidos)
            If intN = 0 Then
                Throw New EndOfStreamException()
            End If
            intLeidos = intLeidos + intN
        End While
    End Sub
    ''' <summary>
    ''' Sends an answer as type 0x04 packets of at most 4096 bytes, the last one with status 0x01.
    ''' </summary>
    Private Sub Enviar(ByVal stmRed As NetworkStream, ByVal bytRespuesta() As Byte)
        Dim intPos As Integer = 0
        Dim intPaquete As Integer = 1
        Do
            Dim intLargo As Integer = Math.Min(4088, bytRespuesta.Length - intPos)
            Dim bytUltimo As Byte = If(intPos + intLargo = bytRespuesta.Length, CByte(1), CByte(0))
            Dim bytPaquete() As Byte = {4, bytUltimo, CByte((intLargo + 8) \ 256), CByte((intLargo + 8) Mod 256), 0, 0, CByte(intPaquete Mod 256), 0}
            ' Header and body go in one write: two small writes meet Nagle and delayed ACK.
            ReDim Preserve bytPaquete(intLargo + 7)
            Array.Copy(bytRespuesta, intPos, bytPaquete, 8, intLargo)
            stmRed.Write(bytPaquete, 0, bytPaquete.Length)
            intPos = intPos + intLargo
            intPaquete = intPaquete + 1
        Loop While intPos < bytRespuesta.Length
    End Sub
    ''' <summary>
    ''' Any user and password: LOGINACK for TDS 7.4, the collation ENVCHANGE, then DONE.
    ''' </summary>
    Private Function Respuesta_Login() As Byte()
        Dim stmRespuesta As New MemoryStream
        Dim wrtRespuesta As New BinaryWriter(stmRespuesta)
        Dim strPrograma As String = "SqlServer"
        wrtRespuesta.Write(CByte(&HAD))
        wrtRespuesta.Write(CUShort(10 + strPrograma.Length * 2))
        wrtRespuesta.Write(New Byte() {1, &H74, 0, 0, 4, CByte(strPrograma.Length)})
        wrtRespuesta.Write(Encoding.Unicode.GetBytes(strPrograma))
        wrtRespuesta.Write(New Byte() {&HF, 0, 7, &HD0})
        wrtRespuesta.Write(New Byte() {&HE3, 8, 0, 7, 5, 9, 4, &HD0, 0, &H34, 0})
        wrtRespuesta.Write(Token_Done(0, 0))
        Return stmRespuesta.ToArray()
    End Function
    Private Function Token_Done(ByVal intEstado As Integer, ByVal lngFilas As Long) As Byte()
        Dim bytDone(12) As Byte
        bytDone(0) = &HFD
        BitConverter.GetBytes(CUShort(intEstado)).CopyTo(bytDone, 1)
        BitConverter.GetBytes(lngFilas).CopyTo(bytDone, 5)
        Return bytDone
    End Function
    ''' <summary>
    ''' An ERROR token of class 16, so that the caller gets a SqlException and the connection stays
    ''' usable, then DONE with the error bit.
    ''' </summary>
    Private Sub Escribir_Error(ByVal stmRespuesta As MemoryStream, ByVal strMensaje As String)
        Dim wrtRespuesta As New BinaryWriter(stmRespuesta)
        Dim strServidor As String = "SqlServer"
        wrtRespuesta.Write(CByte(&HAA))
        wrtRespuesta.Write(CUShort(14 + strMensaje.Length * 2 + strServidor.Length * 2))
        wrtRespuesta.Write(50000)
        wrtRespuesta.Write(New Byte() {1, 16})
        wrtRespuesta.Write(CUShort(strMensaje.Length))
        wrtRespuesta.Write(Encoding.Unicode.GetBytes(strMensaje))
        wrtRespuesta.Write(CByte(strServidor.Length))
        wrtRespuesta.Write(Encoding.Unicode.GetBytes(strServidor))
        wrtRespuesta.Write(CByte(0))
        wrtRespuesta.Write(0)
        wrtRespuesta.Write(Token_Done(2, 0))
    End Sub
    ''' <summary>
    ''' Runs one batch on SQLite. A result comes back with every column as NVARCHAR and NULL as
    ''' NULL. The final DONE carries a count only for INSERT, UPDATE and DELETE, so that DDL gives
    ''' -1 in ExecuteNonQuery as on SQL Server.
    ''' </summary>
    Private Function Ejecutar_Lote(ByVal strSql As String) As Byte()
        Dim stmRespuesta As New MemoryStream
        Dim wrtRespuesta As New BinaryWriter(stmRespuesta)
        Dim strVerbo As String = Regex.Match(strSql, "^\s*(\w*)").Groups(1).Value.ToUpperInvariant()
        SyncLock cnnSqlite
            Try
                Using cmdSqlite As New SqliteCommand(Traducir(strSql), cnnSqlite)
                    Using darSqlite As SqliteDataReader = cmdSqlite.ExecuteReader()
                        If darSqlite.FieldCount > 0 Then
                            Dim lngFilas As Long = 0
                            wrtRespuesta.Write(CByte(&H81))
                            wrtRespuesta.Write(CUShort(darSqlite.FieldCount))
                            For intI As Integer = 0 To darSqlite.FieldCount - 1
                                wrtRespuesta.Write(New Byte() {0, 0, 0, 0, 1, 0, &HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
                                wrtRespuesta.Write(CByte(darSqlite.GetName(intI).Length))
                                wrtRespuesta.Write(Encoding.Unicode.GetBytes(darSqlite.GetName(intI)))
                            Next
                            While darSqlite.Read()
                                wrtRespuesta.Write(CByte(&HD1))
                                For intI As Integer = 0 To darSqlite.FieldCount - 1
                                    If darSqlite.IsDBNull(intI) Then
                                        wrtRespuesta.Write(CUShort(&HFFFF))
                                    Else
                                        Dim bytValor() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(darSqlite.GetValue(intI), Globalization.CultureInfo.InvariantCulture))
                                        wrtRespuesta.Write(CUShort(bytValor.Length))
                                        wrtRespuesta.Write(bytValor)
                                    End If
                                Next
                                lngFilas = lngFilas + 1
                            End While
                            wrtRespuesta.Write(Token_Done(&H11, lngFilas))
                        End If
                        darSqlite.Close()
                        If strVerbo = "INSERT" Or strVerbo = "UPDATE" Or strVerbo = "DELETE" Then
                            wrtRespuesta.Write(Token_Done(&H10, darSqlite.RecordsAffected))
                        Else
                            wrtRespuesta.Write(Token_Done(0, 0))
                        End If
                    End Using
                End Using
            Catch ex As Exception
                stmRespuesta.SetLength(0)
                Escribir_Error(stmRespuesta, ex.Message)
            End Try
        End SyncLock
        Return stmRespuesta.ToArray()
    End Function
    ''' <summary>
    ''' The four T-SQL forms that SQLite lacks. ALTER COLUMN becomes an UPDATE that changes no row,
    ''' so it succeeds when the column exists and fails as SQL Server would when it does not:
    ''' SQLite keeps any value in any column, so the type needs no change.
    ''' </summary>
    Private Function Traducir(ByVal strSql As String) As String
        strSql = Regex.Replace(strSql, "\bSELECT\s+TOP\s+100\s+PERCENT\b", "SELECT", RegexOptions.IgnoreCase)
        strSql = Regex.Replace(strSql, "^\s*ALTER\s+TABLE\s+(\w+)\s+ALTER\s+COLUMN\s+(\w+)\b.*$", "UPDATE $1 SET $2 = $2 WHERE 0", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        strSql = Regex.Replace(strSql, "^\s*TRUNCATE\s+TABLE\s+(\w+)", "DELETE FROM $1", RegexOptions.IgnoreCase)
        Return Regex.Replace(strSql, "\bLEFT\s*\(([^(),]+),([^(),]+)\)", "SUBSTR($1, 1,$2)", RegexOptions.IgnoreCase)
    End Function
End Class
