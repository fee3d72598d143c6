' Form1's jobs against the stand-ins of stubs/, which the README's test command starts.
' Every test starts behind the licence check: Form1's own methods on a Form1 that is not shown.
Public Class Form1Tests
    Const LastLogin As String = "HKEY_CURRENT_USER\Software\Consoft\Farmatic\Settings\LastLogin"

    Private Shared Function Llamar(f As Form1, metodo As String, ParamArray argumentos() As Object) As Object
        Return GetType(Form1).GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, argumentos)
    End Function

    Private Shared Function Conexion(f As Form1) As String
        Return GetType(Form1).GetField("cadenaConexion", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact>
    Public Sub LaConexionSaleDelUltimoAcceso()
        Using f As New Form1()
            Llamar(f, "obtenerDatosConexion")
            Assert.Equal("Server=127.0.0.1,14330;uid=farmacia;pwd=farmacia;database=farmacia", Conexion(f))
        End Using
    End Sub

    <Fact>
    Public Sub LaSerieNoEstaEnLaListaDelProveedor()
        Using f As New Form1()
            Assert.False(f.comprobarSerie())
            Assert.True(File.Exists("c:\temp\versiones.ver"))
            Assert.False(File.Exists("C:\temp\nserie.lns"))
        End Using
    End Sub

    <Fact>
    Public Sub ElInformeLeeNombreYPoblacion()
        ' A failed query shows the modal "error 108"/"error 109": the test command's time limit fails it.
        Using f As New Form1()
            Llamar(f, "obtenerDatosConexion")
            Llamar(f, "chivato")
        End Using
    End Sub

    <Fact>
    Public Sub MuestraLaFechaDeLosConjuntos()
        Using f As New Form1()
            Llamar(f, "obtenerDatosConexion")
            Llamar(f, "mostrarFecha")
            Assert.Equal("01/12/2026", f.Controls("TextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub SinFechaMuestraDatoNoEncontrado()
        Dim anterior As Object = Registry.GetValue(LastLogin, "DataBaseName", Nothing)
        Registry.SetValue(LastLogin, "DataBaseName", "sinfecha")
        Try
            Using f As New Form1()
                Llamar(f, "obtenerDatosConexion")
                Using c As New SqlConnection(Conexion(f)), cmd As New SqlCommand("CREATE TABLE IF NOT EXISTS varios (idEntorno, idIdentificador, cadena)", c)
                    c.Open()
                    cmd.ExecuteNonQuery()
                End Using
                Llamar(f, "mostrarFecha")
                Assert.Equal("Dato no encontrado", f.Controls("TextBox1").Text)
            End Using
        Finally
            Registry.SetValue(LastLogin, "DataBaseName", anterior)
        End Try
    End Sub

    <Fact>
    Public Sub LaCajaDeFechaTomaElFocoSinCaret()
        Using f As New Form1()
            Llamar(f, "TextBox1_GotFocus", f, EventArgs.Empty)
        End Using
    End Sub
End Class
