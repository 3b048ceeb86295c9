Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The account types screen (TipoCuenta) of company 85: Nuevo, Grabar, the browse buttons,
' Modificar, Eliminar and Reporte, as the user presses them.
Public Class TipoCuentaTests
    Private ReadOnly f As New Funcion.Funcion

    ' The description and default flag of the company's type, or "" when there is none.
    Private Function Tipo(ByVal numero As String) As String
        ' Joins description and PRIORIDAD, e.g. "AHORRO A PLAZO 0", so one comparison covers the
        ' text and the default flag.
        Return f.ExecuteScalar("SELECT RTRIM(DESTIPOCUENTA) + ' ' + CAST(PRIORIDAD AS VARCHAR) FROM TIPOCUENTA WHERE CODEMPRESA = 85 AND NUMTIPOCUENTA = '" & numero & "'")
    End Function

    <Fact>
    Public Sub Graba_recorre_modifica_lista_y_elimina_tipos_de_cuenta()
        Empresa85.Sesion()
        ' Clearing company 85 before the test and again in Finally keeps rows from other runs out
        ' of the report count and the browse order.
        Empresa85.Borrar()
        Try
            Using ventana As New TipoCuenta
                ventana.Show()
                ' CC25 is saved with Si checked, so it becomes the company's default (PRIORIDAD
                ' 1). CA26 is saved with No.
                Pulsar(ventana, "cmdNuevo")
                Hijo(Of TextBox)(ventana, "TextBox2").Text = "CC25"
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "CUENTA CORRIENTE"
                Hijo(Of RadioButton)(ventana, "Si").Checked = True
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("Registro guardado correctamente", Aviso(ventana))
                Pulsar(ventana, "cmdNuevo")
                Hijo(Of TextBox)(ventana, "TextBox2").Text = "CA26"
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "CAJA DE AHORRO"
                Hijo(Of RadioButton)(ventana, "No").Checked = True
                Pulsar(ventana, "cmdGrabar")
                ' The screen shows the one just saved.
                Assert.Equal("CA26", Hijo(Of TextBox)(ventana, "TextBox2").Text)

                ' cmdPrimero shows CC25, the first saved, and cmdSiguiente moves to CA26, each
                ' with its own flag on the radio buttons.
                Pulsar(ventana, "cmdPrimero")
                Assert.Equal("CC25", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Assert.Equal("CUENTA CORRIENTE", Hijo(Of TextBox)(ventana, "TextBox3").Text)
                Assert.True(Hijo(Of RadioButton)(ventana, "Si").Checked)
                Pulsar(ventana, "cmdSiguiente")
                Assert.Equal("CA26", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Assert.True(Hijo(Of RadioButton)(ventana, "No").Checked)

                ' Modificar works on the record on screen, CA26. Its description changes while
                ' CC25's default flag stays 1.
                Pulsar(ventana, "cmdModificar")
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "AHORRO A PLAZO"
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("Registro Modificado", Aviso(ventana))
                Assert.Equal("CUENTA CORRIENTE 1", Tipo("CC25"))
                Assert.Equal("AHORRO A PLAZO 0", Tipo("CA26"))

                ' Numero1 in the report header is the number of types, 2. The CA26 detail row
                ' gives the description in Campo2, the user in Campo4 and "NO" for its flag in
                ' Campo5.
                Pulsar(ventana, "cmdReporte")
                Dim ds = InformeMostrado()
                Assert.Equal(2D, CDec(Cabecera(ds)("Numero1")))
                Dim fila = Detalle(ds).Single(Function(r) CStr(r("Campo1")) = "CA26")
                Assert.Equal("AHORRO A PLAZO", fila("Campo2"))
                Assert.Equal("admin", fila("Campo4"))
                Assert.Equal("NO", fila("Campo5"))

                ' Eliminar asks first; No keeps the type, Yes deletes it.
                Confirmar(False, Sub() Pulsar(ventana, "cmdEliminar"))
                ' Answering No to the confirmation leaves both types unchanged.
                Assert.Equal("CUENTA CORRIENTE 1", Tipo("CC25"))
                Assert.Equal("AHORRO A PLAZO 0", Tipo("CA26"))
                ' Answering Yes deletes CA26, the type on screen, and CC25 stays.
                Confirmar(True, Sub() Pulsar(ventana, "cmdEliminar"))
                Assert.Equal("Registro Eliminado", Aviso(ventana))
                Assert.Equal("", Tipo("CA26"))
                Assert.Equal("CUENTA CORRIENTE 1", Tipo("CC25"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_codigo_que_ya_existe_se_borra_al_salir_y_sin_codigo_no_se_graba()
        Empresa85.Sesion()
        Empresa85.Borrar()
        ' CC25 is inserted directly with code 2500, so the screen will meet it as an existing
        ' code.
        Empresa85.Ejecutar("INSERT INTO TIPOCUENTA (CODTIPOCUENTA, NUMTIPOCUENTA, DESTIPOCUENTA, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (2500, 'CC25', 'EXISTENTE', 0, 1, 85)")
        Try
            Using ventana As New TipoCuenta
                ventana.Show()
                Pulsar(ventana, "cmdNuevo")
                ' The screen answers the repeated code with the Código Existe notice and clears
                ' TextBox2. Grabar then refuses the blank code.
                Escribir(ventana, "TextBox2", "CC25")
                Assert.Equal("Código Existe..!!!", Aviso(ventana))
                Assert.Equal("", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "OTRO"
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("El Código no puede quedar en blanco", Aviso(ventana))
                ' The seeded CC25 is still the company's only account type, so nothing was saved.
                Assert.Equal("1", f.CONTADOR("CODTIPOCUENTA", "TIPOCUENTA", "CODEMPRESA = 85"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
