Imports System.Windows.Forms
Imports Xunit

' The grid search that MdBuscador.Buscar_Tabla opens (the "*" of most code boxes), on the real
' tables through Funcion.CargarBuscadorGrilla.
Public Class BuscadoresGrillaTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Devuelve_codigo_numero_descripcion_y_columna_extra_de_la_fila_elegida()
        ' Bank 1611 in company 96 with two accounts, only one of which matches the search words.
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1611, 'B1611', 'BANCO ONCE', 96) " & _
                               "INSERT INTO CUENTABANCARIA (CODBANCO, NUMCUENTA, DESCRIPCION, CODEMPRESA) VALUES (1611, 'C-1611', 'CUENTA CORRIENTE', 96) " & _
                               "INSERT INTO CUENTABANCARIA (CODBANCO, NUMCUENTA, DESCRIPCION, CODEMPRESA) VALUES (1611, 'C-1612', 'CAJA DE AHORRO', 96)"))
        Try
            ' As CuentaBancaria.Buscar calls Buscar_Tabla, which sets these and shows the dialog.
            Principal.EmpCodigo = 96
            ' Code, number, description and tables refer to the aliases of the join between
            ' accounts and banks.
            Principal.CodigoBus = "C.CODBANCO"
            Principal.NumCodigoBus = "C.NUMCUENTA"
            Principal.DescripcionBus = "C.DESCRIPCION"
            Principal.NombretablaBus = "CUENTABANCARIA C, BANCO B"
            Using buscador As New BuscadoresGrilla
                buscador.Titulo_Buscador = "Buscar Cuenta"
                ' The condition ends at "C.CODEMPRESA = ", left open for the company code.
                buscador.sentencia_where = " C.CODBANCO = B.CODBANCO AND C.CODEMPRESA = "
                ' opCampo1 adds the bank's description as an extra column, which comes back as
                ' Campo1.
                buscador.opCampo1 = "B.DESBANCO"
                buscador.opCampo1Text = "Banco"
                ' The lowercase "ahorro" still finds "CAJA DE AHORRO", so only C-1612 is picked.
                buscador.PrimerasPalabras = "ahorro"
                AddHandler buscador.Shown, Sub()
                                               ' The chosen row is accepted at once; closing the
                                               ' form otherwise keeps ShowDialog from blocking.
                                               buscador.AcceptButton.PerformClick()
                                               If buscador.DialogResult = DialogResult.None Then buscador.Close()
                                           End Sub
                Assert.Equal(DialogResult.OK, buscador.ShowDialog())
                With buscador.ResultadoBusqueda
                    Assert.Equal("1611", .CodigoBuscar)
                    Assert.Equal("C-1612", .NumeroBuscar)
                    Assert.Equal("CAJA DE AHORRO", .DescripcionBuscar)
                    Assert.Equal("BANCO ONCE", .Campo1)
                End With
            End Using
        Finally
            ' Cleanup is not wrapped in an Assert, so a failing cleanup cannot hide an earlier
            ' failure.
            f.Insertar("DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 96 DELETE FROM BANCO WHERE CODEMPRESA = 96")
        End Try
    End Sub
End Class
