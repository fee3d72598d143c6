' Stand-in for the outside servers of Fecha_CI, for tests and tries on this machine:
' - the pharmacy program: its last login in the registry, and its SQL Server, which speaks
'   the TDS that SqlClient uses on 127.0.0.1:14330 and runs each batch in SQLite, on an
'   in-memory database per name given at login ("farmacia" holds datos.sql);
' - the vendor's web server on port 8089 (reached through http_proxy): it serves the
'   serial list, which as a licence server's list never holds a serial, and versiones.ver,
'   and prints the reports of refused pharmacies.
Module Servidores
    Const PuertoSql As Integer = 14330
    Const PuertoWeb As Integer = 8089
    ReadOnly bases As New Dictionary(Of String, SqliteConnection)
    ReadOnly carpeta As String = AppDomain.CurrentDomain.BaseDirectory

    Sub Main()
        Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(carpeta, "datos.sql")), BaseDeDatos("farmacia"))
            cmd.ExecuteNonQuery()
        End Using
        Using clave As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Consoft\Farmatic\Settings\LastLogin")
            clave.SetValue("ServerName", "\\127.0.0.1," & PuertoSql)
            clave.SetValue("DataBaseName", "farmacia")
            clave.SetValue("userName", "farmacia")
            clave.SetValue("PassWord", "farmacia")
            clave.Flush()
        End Using
        Using clave As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Consoft\Farmatic\1.0")
            clave.SetValue("Serial", "FARMACIA-0001")
            clave.Flush()
        End Using

        Dim web As New HttpListener()
        web.Prefixes.Add("http://*:" & PuertoWeb & "/")
        web.Start()
        Dim hilo As New Threading.Thread(Sub() Servir(web)) With {.IsBackground = True}
        hilo.Start()
        Dim sql As New TcpListener(IPAddress.Loopback, PuertoSql)
        sql.Start()
        Console.WriteLine("Servidores listos")
        Do
            Threading.ThreadPool.QueueUserWorkItem(AddressOf Atender, sql.AcceptTcpClient())
        Loop
    End Sub

    Function BaseDeDatos(nombre As String) As SqliteConnection
        SyncLock bases
            If Not bases.ContainsKey(nombre) Then
                bases(nombre) = New SqliteConnection("Data Source=:memory:")
                bases(nombre).Open()
            End If
            Return bases(nombre)
        End SyncLock
    End Function

    Sub Servir(web As HttpListener)
        Do
            Dim c As HttpListenerContext = web.GetContext()
            Dim cuerpo As String = ""
            Select Case c.Request.Url.AbsolutePath
                Case "/nserie.lns"
                Case "/Innova/versiones.ver"
                    cuerpo = File.ReadAllText(Path.Combine(carpeta, "versiones.ver"))
                Case "/index.php"
                    Dim q = c.Request.QueryString
                    Console.WriteLine("Informe: name=" & q("name") & " apl=" & q("apl") & " far=" & q("far") & " loc=" & q("loc"))
                Case Else
                    c.Response.StatusCode = 404
            End Select
            Dim datos As Byte() = Encoding.UTF8.GetBytes(cuerpo)
            c.Response.OutputStream.Write(datos, 0, datos.Length)
            c.Response.Close()
        Loop
    End Sub

    Sub Atender(cliente As Object)
        Dim red As NetworkStream = CType(cliente, TcpClient).GetStream()
        Dim conexion As SqliteConnection = Nothing
        Try
            Do
                Dim tipo As Integer
                Dim cuerpo As Byte() = Leer(red, tipo)
                Dim respuesta As New MemoryStream()
                Dim w As New BinaryWriter(respuesta, Encoding.Unicode)
                Select Case tipo
                    Case &H12 ' PRELOGIN: version 10.0, no encryption
                        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 10, 0, 0, 0, 0, 0, 2})
                    Case &H10 ' LOGIN7: the database named at login
                        conexion = BaseDeDatos(Encoding.Unicode.GetString(cuerpo, BitConverter.ToUInt16(cuerpo, 68), 2 * BitConverter.ToUInt16(cuerpo, 70)))
                        w.Write(New Byte() {&HAD, 20, 0, 1, &H74, 0, 0, 4, 5})
                        w.Write("Stubs".ToCharArray())
                        w.Write(New Byte() {1, 0, 0, 0})
                        Fin(w, 0, 0, 0)
                    Case &H1 ' SQL batch: ALL_HEADERS, then the query
                        Dim inicio As Integer = BitConverter.ToInt32(cuerpo, 0)
                        Ejecutar(conexion, Encoding.Unicode.GetString(cuerpo, inicio, cuerpo.Length - inicio), w)
                End Select
                Dim largo As Integer = respuesta.Length + 8
                red.Write(New Byte() {4, 1, largo \ 256, largo Mod 256, 0, 0, 1, 0}, 0, 8)
                respuesta.WriteTo(red)
            Loop
        Catch ex As IOException
        End Try
    End Sub

    Function Leer(red As Stream, ByRef tipo As Integer) As Byte()
        Dim cuerpo As New MemoryStream()
        Dim cabecera As Byte() = Completo(red, 8)
        tipo = cabecera(0)
        Do
            Dim parte As Byte() = Completo(red, cabecera(2) * 256 + cabecera(3) - 8)
            cuerpo.Write(parte, 0, parte.Length)
            If (cabecera(1) And 1) = 1 Then Return cuerpo.ToArray()
            cabecera = Completo(red, 8)
        Loop
    End Function

    Function Completo(red As Stream, largo As Integer) As Byte()
        Dim datos(largo - 1) As Byte
        Dim leidos As Integer = 0
        While leidos < largo
            Dim n As Integer = red.Read(datos, leidos, largo - leidos)
            If n = 0 Then Throw New EndOfStreamException()
            leidos += n
        End While
        Return datos
    End Function

    Sub Ejecutar(conexion As SqliteConnection, consulta As String, w As BinaryWriter)
        SyncLock conexion
            Try
                Using cmd As New SqliteCommand(consulta, conexion), lector As SqliteDataReader = cmd.ExecuteReader()
                    Dim filas As Long = 0
                    If lector.FieldCount > 0 Then
                        w.Write(CByte(&H81))
                        w.Write(CUShort(lector.FieldCount))
                        For i As Integer = 0 To lector.FieldCount - 1
                            w.Write(0)
                            w.Write(New Byte() {1, 0, &HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34, lector.GetName(i).Length})
                            w.Write(lector.GetName(i).ToCharArray())
                        Next
                        While lector.Read()
                            filas += 1
                            w.Write(CByte(&HD1))
                            For i As Integer = 0 To lector.FieldCount - 1
                                If lector.IsDBNull(i) Then
                                    w.Write(&HFFFFUS)
                                Else
                                    Dim valor As String = Convert.ToString(lector.GetValue(i))
                                    w.Write(CUShort(2 * valor.Length))
                                    w.Write(valor.ToCharArray())
                                End If
                            Next
                        End While
                    End If
                    Fin(w, &H10, &HC1, filas)
                End Using
            Catch ex As SqliteException
                w.Write(CByte(&HAA))
                w.Write(CUShort(14 + 2 * ex.Message.Length))
                w.Write(50000)
                w.Write(New Byte() {1, 16})
                w.Write(CUShort(ex.Message.Length))
                w.Write(ex.Message.ToCharArray())
                w.Write(New Byte() {0, 0, 1, 0, 0, 0})
                Fin(w, 2, 0, 0)
            End Try
        End SyncLock
    End Sub

    Sub Fin(w As BinaryWriter, estado As UShort, orden As UShort, filas As Long)
        w.Write(CByte(&HFD))
        w.Write(estado)
        w.Write(orden)
        w.Write(filas)
    End Sub
End Module
