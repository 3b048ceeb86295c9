Imports System.Windows.Forms
Imports Xunit

' "Listado de Cheques Emitidos por Proveedor" (ChequesEmitidosXProveedor) on company 86: the
' cheques issued in March 2026 that paid the orders of supplier P2601, not those of P2602.
Public Class ChequesEmitidosXProveedorTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Limpiar()
        ' The links are deleted first, then orders, cheques, suppliers, accounts, bank,
        ' configuration and currency. The result is asserted.
        Assert.True(f.Insertar("DELETE FROM ORDENPAGOCHEQUE WHERE CODEMPRESA = 86 DELETE FROM ORDENPAGO WHERE CODEMPRESA = 86 DELETE FROM DEBITOS WHERE CODEMPRESA = 86 " &
                               "DELETE FROM PROVEEDOR WHERE CODEMPRESA = 86 DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 86 DELETE FROM BANCO WHERE CODEMPRESA = 86 " &
                               "DELETE FROM CONFIGURACION WHERE CODEMPRESA = 86 DELETE FROM MONEDA WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Muestra_los_cheques_del_proveedor_en_las_fechas()
        Limpiar()
        Principal.EmpCodigo = 86
        Principal.EmpDescripcion = "EMPRESA 86"
        Dim ventana As New ChequesEmitidosXProveedor
        Try
            ' Each supplier is paid by one cheque through an order and its link row, and both
            ' cheques fall inside the range. So only the supplier can keep 2602 out of the report.
            Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, PRIORIDAD, DECIMALES) VALUES (2601, 86, 'M26', 'GUARANIES 86', 1, 0) " &
                "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (86, 2601, 2601) " &
                "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2601, 'B2601', 'BANCO 2601', 86) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2601', 'CUENTA 2601', 2601, 2601, 86) " &
                "INSERT INTO PROVEEDOR (CODPROVEEDOR, NUMPROVEEDOR, NOMBRE, APELLIDO, CODEMPRESA) VALUES (2601, 'P2601', 'PROVEEDORA', 'S.A.', 86) " &
                "INSERT INTO PROVEEDOR (CODPROVEEDOR, NUMPROVEEDOR, NOMBRE, APELLIDO, CODEMPRESA) VALUES (2602, 'P2602', 'OTRO', 'PROVEEDOR', 86) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, DEBITADO, ANULADO) " &
                "VALUES (2601, 86, 2601, 'CTA2601', 2601, '05/03/2026', '05/03/2026', 100000, 1, 'PROVEEDORA S.A.', 0, 0) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, DEBITADO, ANULADO) " &
                "VALUES (2602, 86, 2601, 'CTA2601', 2602, '06/03/2026', '06/03/2026', 200000, 1, 'OTRO PROVEEDOR', 0, 0) " &
                "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CONCEPTO) VALUES (2601, 86, 2601, 'ALQUILER') " &
                "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CONCEPTO) VALUES (2602, 86, 2602, 'LUZ') " &
                "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (2601, 2601, 86) " &
                "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (2602, 2602, 86)"))
            ventana.Show()
            ' P2601 is typed in both supplier boxes. The single detail row below shows that
            ' P2602's cheque was left out.
            Escribir(ventana, "TextBox1", "P2601", "TextBox2")
            Escribir(ventana, "TextBox2", "P2601", "Fecha1")
            ' The label joins NOMBRE and APELLIDO with a space, so PROVEEDORA and S.A. become
            ' "PROVEEDORA S.A.".
            Assert.Equal("PROVEEDORA S.A.", Control(ventana, "Label30").Text)
            Escribir(ventana, "Fecha1", "01/03/2026", "Fecha2")
            Escribir(ventana, "Fecha2", "31/03/2026", "cmdActualiza")
            Pulsar(ventana, "cmdActualiza")
            ' Single requires exactly one detail row.
            Dim fila = Informe("Detalle").Rows.Cast(Of DataRow)().Single()
            ' The row holds the cheque number, the beneficiary, the bank description and the
            ' amount.
            Assert.Equal("2601 PROVEEDORA S.A. BANCO 2601 100000", fila("Campo2") & " " & fila("Campo7") & " " & fila("Campo3") & " " & CDec(fila("Numero5")))
            ' The header carries the supplier code that was typed.
            Assert.Equal("P2601", Informe("Cabecera").Rows(0)("Campo2"))
        Finally
            ' Report windows and the form are closed before the rows are deleted, even when an
            ' assertion fails.
            CerrarInformes()
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
