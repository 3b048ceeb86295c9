Imports System.Windows.Forms
Imports Xunit

' The look-up list the forms open with "*" to choose a code, on the real tables.
Public Class BuscarProductoTests
    Private ReadOnly f As New Funcion.Funcion

    ' Runs the dialog as the forms do; inside it, elegir plays the user and then presses Aceptar.
    Private Shared Function Mostrar(ByVal buscar As BuscarProducto, ByVal elegir As Action(Of DataGridView, TextBox)) As DialogResult
        ' Controls.Find with True also searches nested containers, so the grid and the filter box
        ' are found by name wherever the designer placed them.
        AddHandler buscar.Shown, Sub()
                                     elegir(CType(buscar.Controls.Find("dgBuscar", True)(0), DataGridView), CType(buscar.Controls.Find("txtBuscar", True)(0), TextBox))
                                     buscar.AcceptButton.PerformClick()
                                     ' Still open: the test fails instead of waiting.
                                     If buscar.DialogResult = DialogResult.None Then buscar.Close()
                                 End Sub
        ' The result is OK only if pressing Aceptar itself closed the dialog with OK. A fallback
        ' Close leaves another result, which the callers' assertions reject.
        Return buscar.ShowDialog()
    End Function

    <Fact>
    Public Sub Devuelve_el_codigo_de_la_fila_elegida_entre_las_de_la_tabla_y_la_condicion_que_pone_el_que_llama()
        ' Three banks of company 96. 1601 is cut out by the caller's clause. Of the other two,
        ' only 1603's description contains OTRO, so typing the filter should leave it as the
        ' chosen row.
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1601, 'B1601', 'OTRO BANCO', 96) " & _
                               "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1602, 'B1602', 'BANCO DOS', 96) " & _
                               "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1603, 'B1603', 'OTRO BANCO TRES', 96)"))
        Try
            ' As ActualizaCheDif.Buscar_Cuenta sets them before ShowDialog.
            Principal.EmpCodigo = 96
            ' These shared values name the table and its code, number and description columns that
            ' the dialog lists. They must be set before the BuscarProducto is created.
            Principal.CodigoBus = "CODBANCO"
            Principal.NumCodigoBus = "NUMBANCO"
            Principal.DescripcionBus = "DESBANCO"
            Principal.NombretablaBus = "BANCO"
            Using buscar As New BuscarProducto
                ' The clause ends right after "CODEMPRESA =" with the company left to follow. The
                ' count of two below shows the list ended up holding only 1602 and 1603.
                buscar.sentencia_where = " CODBANCO > 1601 and CODEMPRESA = "
                Dim filas As Integer
                Assert.Equal(DialogResult.OK, Mostrar(buscar, Sub(grilla, texto)
                                                                    ' The count is read before typing, so the 2 reflects
                                                                    ' the table and the where clause alone. Typing
                                                                    ' "otro" in lower case then has to match the
                                                                    ' upper-case descriptions for 1603 to be returned.
                                                                    filas = grilla.Rows.Count
                                                                    texto.Text = "otro"
                                                                End Sub))
                Assert.Equal(2, filas)
                Assert.Equal("1603", buscar.ResultadoBusqueda.CodBuscar)
            End Using
        Finally
            f.Insertar("DELETE FROM BANCO WHERE CODEMPRESA = 96")
        End Try
    End Sub

    <Fact>
    Public Sub Con_las_filas_de_Cargar_Datos_devuelve_la_fila_elegida()
        ' As ConciCreditos.Buscar_Moneda: the rows of Funcion.Buscar, the currencies of company 1.
        Using buscar As New BuscarProducto
            ' The rows come from Funcion.Buscar instead of from the shared table settings. Picking
            ' Rows(1) and expecting code "2" depends on company 1's currencies already being in
            ' the database in that order.
            buscar.Cargar_Datos(f.Buscar("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", 1, 0))
            Assert.Equal(DialogResult.OK, Mostrar(buscar, Sub(grilla, texto) grilla.CurrentCell = grilla.Rows(1).Cells("NumCodigo")))
            Assert.Equal("2", buscar.ResultadoBusqueda.CodBuscar)
        End Using
    End Sub
End Class
