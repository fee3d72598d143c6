Imports System.Data.SqlClient


Public Class Form1
    Dim cadenaConexion As String = ""
    Dim serieCliente As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Consoft\Farmatic\1.0", "Serial", Nothing)
    Private Declare Function HideCaret Lib "user32" (ByVal wHandle As Integer) As Integer
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        secuenciador()
    End Sub

    Private Sub secuenciador()
        obtenerDatosConexion()

        comprobarCliente()

        mostrarFecha()

    End Sub

    Private Sub obtenerDatosConexion()
        Dim farmacia As String

        Dim servidor As String
        Dim usr As String
        Dim passwd As String

        servidor = Replace(leerClave("ServerName"), "\\", "")
        farmacia = leerClave("DataBaseName")
        usr = leerClave("userName")
        passwd = leerClave("PassWord")
        cadenaConexion = "Server=" & servidor & ";uid=" & usr & ";pwd=" & passwd & ";database=" & farmacia

        TextBox1.Text = ""

    End Sub

    Function leerClave(ByVal almacenado As String) As String
        Return My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Consoft\Farmatic\Settings\LastLogin\", almacenado, Nothing)
    End Function

    Private Sub comprobarCliente()

        If comprobarSerie() = False Then
            chivato()
            MsgBox("Error 1701" & vbCrLf & vbCrLf & "Contacte con Innova", MsgBoxStyle.Critical)
            Me.Close()
        End If
    End Sub

    Function comprobarSerie()
        Dim linea As String = ""
        Dim ficheroTemporal As String = "C:\temp\nserie.lns"
        Dim valida() As String
        Dim ClaveAValidar As String
        Dim serieDevolver As Boolean = False

        Dim serieLocal As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Consoft\Farmatic\1.0", "Serial", Nothing)

        If System.IO.File.Exists(ficheroTemporal) = True Then
            My.Computer.FileSystem.DeleteFile(ficheroTemporal)
        End If

        If System.IO.File.Exists("c:\temp\versiones.ver") = True Then
            My.Computer.FileSystem.DeleteFile("c:\temp\versiones.ver")
        End If

        My.Computer.Network.DownloadFile("http://www.innova.example/nserie.lns", ficheroTemporal)
        My.Computer.Network.DownloadFile("http://www.innova.example/Innova/versiones.ver", "c:\temp\versiones.ver")


        FileOpen(1, ficheroTemporal, OpenMode.Input)
        While Not (EOF(1))
            linea = LineInput(1)
            If Not Trim(linea) = "" Then
                valida = Split(linea, ";")
                ClaveAValidar = Trim(valida(1))
                If ClaveAValidar = serieLocal Then
                    serieDevolver = True
                    Exit While
                Else

                End If
            End If
        End While
        FileClose(1)

        My.Computer.FileSystem.DeleteFile(ficheroTemporal)

        Return serieDevolver
    End Function

    Private Sub chivato()
        Dim cadena As String
        Dim farmacia As String
        Dim poblacion As String
        Dim conex As New SqlConnection
        Dim aplicacion As String = "Fecha_Conjuntos_Intercambios"

        farmacia = ""
        poblacion = ""
        'BuscarDatos
        Dim consulta As String = "SELECT   valor   FROM         parametro WHERE     (idparametro = 'farmacianombre')"

        Try
            Dim cmd As New SqlCommand(consulta, conex)
            conex.ConnectionString = Me.cadenaConexion
            conex.Open()
            farmacia = CStr(cmd.ExecuteScalar())
            conex.Close()

        Catch ex As Exception
            MessageBox.Show("error 108")
        Finally
            conex.Close()
        End Try

        consulta = "SELECT   valor   FROM         parametro WHERE     (idparametro = 'farmaciapoblacion')"

        Try
            Dim cmd As New SqlCommand(consulta, conex)
            conex.ConnectionString = Me.cadenaConexion
            conex.Open()
            poblacion = CStr(cmd.ExecuteScalar())
            conex.Close()

        Catch ex As Exception
            MessageBox.Show("error 109")
        Finally
            conex.Close()
        End Try

        cadena = "http://www.innova.example/index.php?name=chivato&apl=" & aplicacion & "&far=" & farmacia & "&loc=" & poblacion

        WebBrowser1.Navigate(New Uri(cadena))

    End Sub

    Private Sub mostrarFecha()
        TextBox1.Text = obtenerFecha()

    End Sub

    Private Function obtenerFecha()
        Dim fecha As String = ""
        Dim conex As New SqlConnection

        Dim consulta As String = "SELECT   cadena   FROM varios WHERE (idEntorno = 'ERGAL_CI' and idIdentificador='FECHA_PRECIOMEN' )"

        Try
            Dim cmd As New SqlCommand(consulta, conex)
            conex.ConnectionString = Me.cadenaConexion
            conex.Open()
            fecha = CStr(cmd.ExecuteScalar())
            conex.Close()

        Catch ex As Exception
            MessageBox.Show("error 108")
        Finally
            conex.Close()
        End Try
        If Trim(fecha) = "" Then
            fecha = "Dato no encontrado"
        End If
        Return fecha
    End Function

    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus

        'Quitar el caret del control, TextBox 'ayuda
        HideCaret(TextBox1.Handle.ToInt32)
    End Sub

End Class
