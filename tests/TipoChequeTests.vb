Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The cheque types screen (TipoCheque) of company 85: Nuevo, Grabar, the browse buttons,
' Modificar, Eliminar and Reporte, as the user presses them.
Public Class TipoChequeTests
    Private ReadOnly f As New Funcion.Funcion

    ' The description and default flag of the company's type, or "" when there is none.
    Private Function Tipo(ByVal numero As String) As String
        ' Description and PRIORIDAD are joined into one string, e.g. "CHEQUE AL DIA 1", so a
        ' single assertion checks both.
        Return f.ExecuteScalar("SELECT RTRIM(DESTIPOCHEQUE) + ' ' + CAST(PRIORIDAD AS VARCHAR) FROM TIPOCHEQUE WHERE CODEMPRESA = 85 AND NUMTIPOCHEQUE = '" & numero & "'")
    End Function

    <Fact>
    Public Sub Graba_recorre_modifica_lista_y_elimina_tipos_de_cheque()
        Empresa85.Sesion()
        ' Borrar clears company 85's rows before the test, and again in Finally, so leftovers from
        ' either side cannot change the counts.
        Empresa85.Borrar()
        Try
            Using ventana As New TipoCheque
                ventana.Show()
                ' TextBox2 holds the code and TextBox3 the description; Si makes TC25 the default
                ' (PRIORIDAD 1).
                Pulsar(ventana, "cmdNuevo")
                Hijo(Of TextBox)(ventana, "TextBox2").Text = "TC25"
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "CHEQUE AL DIA"
                Hijo(Of RadioButton)(ventana, "Si").Checked = True
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("Registro guardado correctamente", Aviso(ventana))
                Pulsar(ventana, "cmdNuevo")
                Hijo(Of TextBox)(ventana, "TextBox2").Text = "TC26"
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "CHEQUE DIFERIDO"
                Hijo(Of RadioButton)(ventana, "No").Checked = True
                Pulsar(ventana, "cmdGrabar")
                ' The screen shows the one just saved.
                Assert.Equal("TC26", Hijo(Of TextBox)(ventana, "TextBox2").Text)

                ' Primero lands on TC25, the first saved, and Siguiente moves to TC26, with each
                ' one's default flag restored on the radio buttons.
                Pulsar(ventana, "cmdPrimero")
                Assert.Equal("TC25", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Assert.Equal("CHEQUE AL DIA", Hijo(Of TextBox)(ventana, "TextBox3").Text)
                Assert.True(Hijo(Of RadioButton)(ventana, "Si").Checked)
                Pulsar(ventana, "cmdSiguiente")
                Assert.Equal("TC26", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Assert.True(Hijo(Of RadioButton)(ventana, "No").Checked)

                ' Modificar edits the record on screen, TC26. Only its description changes, and
                ' TC25 keeps its flag 1.
                Pulsar(ventana, "cmdModificar")
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "CHEQUE A 30 DIAS"
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("Registro Modificado", Aviso(ventana))
                Assert.Equal("CHEQUE AL DIA 1", Tipo("TC25"))
                Assert.Equal("CHEQUE A 30 DIAS 0", Tipo("TC26"))

                ' The report header's Numero1 counts the company's two types. In the detail,
                ' Campo1 is the code, Campo2 the description, Campo4 the user and Campo5 the
                ' default flag as "NO".
                Pulsar(ventana, "cmdReporte")
                Dim ds = InformeMostrado()
                Assert.Equal(2D, CDec(Cabecera(ds)("Numero1")))
                Dim fila = Detalle(ds).Single(Function(r) CStr(r("Campo1")) = "TC26")
                Assert.Equal("CHEQUE A 30 DIAS", fila("Campo2"))
                Assert.Equal("admin", fila("Campo4"))
                Assert.Equal("NO", fila("Campo5"))

                ' Eliminar asks first; No keeps the type, Yes deletes it.
                Confirmar(False, Sub() Pulsar(ventana, "cmdEliminar"))
                ' After answering No, both types are still as they were.
                Assert.Equal("CHEQUE AL DIA 1", Tipo("TC25"))
                Assert.Equal("CHEQUE A 30 DIAS 0", Tipo("TC26"))
                ' Yes deletes the type on screen, TC26, and leaves TC25 and its default flag
                ' alone.
                Confirmar(True, Sub() Pulsar(ventana, "cmdEliminar"))
                Assert.Equal("Registro Eliminado", Aviso(ventana))
                Assert.Equal("", Tipo("TC26"))
                Assert.Equal("CHEQUE AL DIA 1", Tipo("TC25"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_codigo_que_ya_existe_se_borra_al_salir_y_sin_codigo_no_se_graba()
        Empresa85.Sesion()
        Empresa85.Borrar()
        ' TC25 already exists (code 2500) before the screen opens, so entering it again is a
        ' duplicate.
        Empresa85.Ejecutar("INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (2500, 'TC25', 'EXISTENTE', 0, 1, 85)")
        Try
            Using ventana As New TipoCheque
                ventana.Show()
                Pulsar(ventana, "cmdNuevo")
                ' Entering the existing code brings up the Código Existe notice and empties the
                ' box. The later Grabar therefore finds no code and refuses.
                Escribir(ventana, "TextBox2", "TC25")
                Assert.Equal("Código Existe..!!!", Aviso(ventana))
                Assert.Equal("", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "OTRO"
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("El Código no puede quedar en blanco", Aviso(ventana))
                ' Only the row seeded above exists for company 85, so OTRO was never saved.
                Assert.Equal("1", f.CONTADOR("CODTIPOCHEQUE", "TIPOCHEQUE", "CODEMPRESA = 85"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
