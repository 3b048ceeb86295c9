Imports System.Windows.Forms
Imports Xunit

' "EstadoCivil": company 84's marital statuses.
Public Class EstadoCivilTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' Removes all of company 84's marital statuses. It runs before each screen opens and again in
    ''' each Finally, so no test sees rows left by another.
    ''' </summary>
    Private Sub Borrar()
        Assert.True(f.Insertar("DELETE FROM ESTADOCIVIL WHERE CODEMPRESA = 84"))
    End Sub

    ''' <summary>
    ''' Gives each test a fresh screen over an empty table. EmpDescripcion is set here because the
    ''' report test reads it back from the Cabecera table.
    ''' </summary>
    Private Function Abrir() As EstadoCivil
        Borrar()
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Principal.UsuCodigo = 1
        Dim ventana As New EstadoCivil
        ventana.Show()
        Return ventana
    End Function

    ' Nuevo, the code and description typed, Grabar.
    Private Shared Sub Cargar(ByVal ventana As Form, ByVal numero As String, ByVal descripcion As String)
        Pulsar(ventana, "cmdNuevo")
        Escribir(ventana, "TextBox2", numero)
        Escribir(ventana, "TextBox3", descripcion)
        Pulsar(ventana, "cmdGrabar")
    End Sub

    <Fact>
    Public Sub Nuevo_y_Grabar_guardan_el_estado_y_Eliminar_lo_borra()
        Dim ventana = Abrir()
        Try
            Cargar(ventana, "S84", "soltero 84")
            Assert.Equal("Registro guardado correctamente", Aviso(ventana))
            ' The typed description comes back upper-cased. Here "soltero 84" is stored as
            ' "SOLTERO 84", joined after the trimmed code.
            Assert.Equal("S84 SOLTERO 84", f.ExecuteScalar("SELECT RTRIM(NUMCIVIL) + ' ' + DESCIVIL FROM ESTADOCIVIL WHERE CODEMPRESA = 84"))
            ' The screen shows the status saved; Eliminar, confirmed, deletes it.
            Assert.Equal("S84", Caja(ventana, "TextBox2").Text)
            ' Respondiendo is given a yes answer for frmMensaje, and the test expects 1 from it:
            ' the single confirmation raised by Eliminar.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", Aviso(ventana))
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM ESTADOCIVIL WHERE CODEMPRESA = 84"))
        Finally
            ' Close runs only on a form that is not yet disposed.
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_descripcion_no_graba()
        Dim ventana = Abrir()
        Try
            ' A code without a description must be refused: the blank-description notice appears
            ' and no row is written.
            Cargar(ventana, "S84", "")
            Assert.Equal("La Descripción no puede quedar en blanco", Aviso(ventana))
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM ESTADOCIVIL WHERE CODEMPRESA = 84"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Reporte_muestra_los_estados_de_la_empresa()
        Dim ventana = Abrir()
        Try
            Cargar(ventana, "C84", "CASADO 84")
            Pulsar(ventana, "cmdReporte")
            ' Informe returns the report's DataSet. Because Abrir emptied the table and only one
            ' status was saved, its detail table must hold exactly one row.
            Dim ds = Informe()
            Dim fila = Filas(ds).Single()
            Assert.Equal("C84", fila("Campo1"))
            Assert.Equal("CASADO 84", fila("Campo2"))
            ' Campo4 carries the name of user 1, which is "admin" in this database.
            Assert.Equal("admin", fila("Campo4"))
            ' The single Cabecera row carries the company description set in Abrir.
            Assert.Equal("EMPRESA 84", Filas(ds, "Cabecera").Single()("Campo1"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
