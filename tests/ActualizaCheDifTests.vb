Imports System.Windows.Forms
Imports Xunit

' The post-dated cheques due in a range (SentActualizaCheDif), as ActualizaCheDif's Procesar
' asks for them, on an account of its own (bank 1351); and the screen (Utilidades › Actualización
' Cheques Diferidos) that lists them (Mostrar) and sets them back to not debited (Procesar), on
' company 79 (banks 3001 and 3002).
Public Class ActualizaCheDifTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' Clears every row the first test creates under code 1351; it runs both before and after the
    ''' test, so rows left by an interrupted run cannot change the results.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM DEBITOS WHERE CODBANCO = 1351 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 1351 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 1351 " & _
            "DELETE FROM TIPODEBITO WHERE CODTIPODEBITO = 1351 " & _
            "DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 1351"))
    End Sub

    <Fact>
    Public Sub Diferidos_debitados_y_no_anulados_que_vencen_en_el_rango()
        Limpiar()
        Try
            ' Bank, debit type and cheque type all use code 1351, the same codes that each
            ' debitos.Insertar call below passes.
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1351, 'B1351', 'BANCO 1351', 1) " & _
                "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1351, 1, 1, '1351-01', 'CUENTA 1351') " & _
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (1351, 1, 'CHEQUE 1351', 'D1351', 1) " & _
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, CODEMPRESA, DESTIPOCHEQUE, NUMTIPOCHEQUE) VALUES (1351, 1, 'DIFERIDO 1351', 'C1351')"))
            Dim debitos As New SentDebitos.SentDebitos
            ' Cheques 701 and 702 fall in January; 703 in March; 704 is annulled; 705 was not
            ' post-dated (DEBITADO 0).
            For Each c In {"701 10/01/2027 1", "702 31/01/2027 1", "703 10/03/2027 1", "704 15/01/2027 1", "705 15/01/2027 0"}.Select(Function(s) s.Split(" "c))
                ' Each entry is split into cheque number, due date and DEBITADO flag; every other
                ' argument is fixed, so the cheques differ only in these three.
                Assert.True(debitos.Insertar(1351, "1351-01", c(0), 1351, "15/12/2026", "1000", "", "", "", "", "", "PROVEEDOR", "1", "1", 1, 1, 1351, c(1), CInt(c(2)), New DataTable, "1", 1, 0))
            Next
            ' Annulment is set by an update after the insert, so cheque 704 matches 701 and 702
            ' (January, debited) in everything except ANULADO.
            Assert.True(f.Insertar("UPDATE DEBITOS SET ANULADO = 1 WHERE CODBANCO = 1351 AND NUMBOLETA = 704"))
            ' CODDEBITO is assigned on insert, so the expected codes are looked up by cheque
            ' number rather than written into the test.
            Dim codigo = Function(numero As String) f.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODBANCO = 1351 AND NUMBOLETA = " & numero)

            Dim actualiza As New SentActualizaCheDif.ActualizaCheDif
            ' Asks for January 2027 on bank 1351 and its account, reads table "Table" of the
            ' result and keeps only the debit codes.
            Dim enero = actualiza.Actualiza(1351, "1351-01", "01/01/2027", "31/01/2027", 1, 1).Tables("Table").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CODDEBITO"))).ToList()
            ' The codes are sorted numerically before comparing because the row order is not what
            ' is tested; 703 (March), 704 (annulled) and 705 (not post-dated) must not appear.
            Assert.Equal({codigo("701"), codigo("702")}, enero.OrderBy(Function(c) CLng(c)))
            ' The bank code comes back as the text "1351".
            Assert.Equal("1351", actualiza.Actualiza(1351, "1351-01", "01/01/2027", "31/01/2027", 1, 1).Tables("Table").Rows(0)("CODBANCO"))
            ' Bank 999: every bank and account of the company.
            Dim todos = actualiza.Actualiza("999", "", "01/01/2027", "31/01/2027", 1, 1).Tables("Table").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CODDEBITO"))).ToList()
            ' The shared database may hold other rows of company 1, so with 999 the test checks
            ' only that 701 is included and 703 is not.
            Assert.Contains(codigo("701"), todos)
            ' 703 falls due in March, outside the range, whichever bank is asked for.
            Assert.DoesNotContain(codigo("703"), todos)
            ' None of these calls may raise a message.
            Assert.Empty(Mensajes)
        Finally
            ' Cleanup runs even when an assertion fails.
            Limpiar()
        End Try
    End Sub

    ' Runs prueba on the screen, open on company 79: banks 3001 and 3002, each with an account;
    ' cheques 3001 and 3002 of account 3001-01 fall due in January, 3003 in March, and 3004 of
    ' 3002-01 in January. The company is cleared afterwards.
    Private Sub EnLaPantalla(ByVal prueba As Action(Of ActualizaCheDif))
        ' A single batch deletes company 79's rows, from DEBITOS down to BANCO, and the
        ' MODULOUSUARIO rows of companies 78 and 79 that the Mostrar test adds; it runs before and
        ' after each screen test.
        Dim borrar = "DELETE FROM DEBITOS WHERE CODEMPRESA = 79 DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 79 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 79 " &
                     "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 79 DELETE FROM BANCO WHERE CODEMPRESA = 79 DELETE FROM MODULOUSUARIO WHERE CODEMPRESA IN (78, 79)"
        Assert.True(f.Insertar(borrar))
        ' The company and user are set in Principal before the form is created.
        Principal.EmpCodigo = 79
        Principal.UsuCodigo = 1
        Dim ventana As New ActualizaCheDif
        Try
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (3001, '3001', 'BANCO 3001', 79) " &
                "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (3002, '3002', 'BANCO 3002', 79) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('3001-01', 'CUENTA 3001', 3001, 1, 79) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('3002-01', 'CUENTA 3002', 3002, 1, 79) " &
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (3001, 'CH', 'CHEQUE', 1, 79) " &
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (3001, 'DIF', 'DIFERIDO', 79)"))
            ' Each entry gives the cheque, used as both CODDEBITO and NUMBOLETA, its due date and
            ' its bank; the account is the bank code with "-01" appended.
            For Each c In {"3001 10/01/2027 3001", "3002 31/01/2027 3001", "3003 10/03/2027 3001", "3004 15/01/2027 3002"}.Select(Function(s) s.Split(" "c))
                ' The cheques are inserted directly with fixed codes, so the tests can name them
                ' by CODDEBITO; all four are debited and not annulled.
                Assert.True(f.Insertar("INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, " &
                    "CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) VALUES (" & c(0) & ", 79, " & c(2) & ", '" & c(2) & "-01', " & c(0) & ", '15/12/2026', '" & c(1) & "', 1000, 1, 'PROVEEDOR', 3001, 3001, 1, 0)"))
            Next
            ventana.Show()
            prueba(ventana)
            ' No message may come up during the test other than the ones the test reads itself.
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            ' The same batch clears the company after the form has been closed.
            Assert.True(f.Insertar(borrar))
        End Try
    End Sub

    ' The bank, the account and January as due dates, typed.
    Private Sub Enero(ByVal ventana As ActualizaCheDif, ByVal banco As String, ByVal cuenta As String)
        ' TextBox1 and TextBox2 take the bank and the account, and Fecha1 and Fecha2 the first and
        ' last due date; cheque 3002, due on the 31st, shows that the last day is included.
        Escribir(ventana, "TextBox1", banco)
        Escribir(ventana, "TextBox2", cuenta)
        Escribir(ventana, "Fecha1", "01/01/2027")
        Escribir(ventana, "Fecha2", "31/01/2027")
    End Sub

    Private Function Debitados() As String
        ' Counts company 79's cheques that are still debited; the setup leaves this count at 4.
        Return f.ExecuteScalar("SELECT COUNT(*) FROM DEBITOS WHERE CODEMPRESA = 79 AND DEBITADO = 1")
    End Function

    <Fact>
    Public Sub Procesar_deja_sin_debitar_los_diferidos_de_la_cuenta_que_vencen_en_el_rango()
        EnLaPantalla(Sub(ventana)
                         Enero(ventana, "3001", "3001-01")
                         ' Once typed, the bank and the account show their descriptions.
                         Assert.Equal("BANCO 3001", Control(Of Label)(ventana, "Label18").Text)
                         Assert.Equal("CUENTA 3001", Control(Of Label)(ventana, "Label30").Text)
                         Pulsar(ventana, "CmdProcesa")
                         Assert.Equal("El Proceso se realizo con Exito", Aviso(ventana))
                         ' Both January cheques of account 3001-01 are now marked as not debited.
                         Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM DEBITOS WHERE CODEMPRESA = 79 AND DEBITADO = 1 AND CODDEBITO IN (3001, 3002)"))
                         ' 3003 (March) and 3004 (the other bank's) stay debited.
                         Assert.Equal("2", Debitados())
                     End Sub)
    End Sub

    <Fact>
    Public Sub Mostrar_lista_los_diferidos_que_Procesar_actualizaria()
        EnLaPantalla(Sub(ventana)
                         ' Shown as MDIBancos shows it to admin, who has the module's report right in company 79;
                         ' that he has none in company 78 does not count here.
                         Assert.True(f.Insertar("INSERT INTO MODULOUSUARIO (CODUSUARIO, CODEMPRESA, CODMODULO, [PRINT]) VALUES (1, 79, 1, 1) " &
                             "INSERT INTO MODULOUSUARIO (CODUSUARIO, CODEMPRESA, CODMODULO) VALUES (1, 78, 1)"))
                         ' The rights are applied to the cmdActualiza button for company 79, where
                         ' the PRINT right was granted.
                         Assert.True(f.Otorgarpermisos_reportes("ActualizaCheDif", "BANCOS", 1, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Control(Of Button)(ventana, "cmdActualiza"), 79))
                         Enero(ventana, "3001", "3001-01")
                         Pulsar(ventana, "cmdActualiza")
                         ' Campo1 of the report rows holds the cheque number; only 3001 and 3002
                         ' of that account fall due in January.
                         Assert.Equal({"3001", "3002"}, Filas(Informe()).Select(Function(r) CStr(r("Campo1"))).OrderBy(Function(n) n))
                         ' Mostrar only lists the cheques, so all four stay debited.
                         Assert.Equal("4", Debitados())
                     End Sub)
    End Sub

    <Fact>
    Public Sub Con_999_despues_de_Limpiar_se_procesan_todos_los_bancos()
        EnLaPantalla(Sub(ventana)
                         ' A bank is typed and then cleared, to check that after Limpiar the 999
                         ' run is not limited to bank 3001.
                         Escribir(ventana, "TextBox1", "3001")
                         Pulsar(ventana, "cmdLimpiar")
                         ' 999 with an empty account covers every bank and account of company 79.
                         Enero(ventana, "999", "")
                         Pulsar(ventana, "CmdProcesa")
                         Assert.Equal("El Proceso se realizo con Exito", Aviso(ventana))
                         ' Only 3003, due in March, stays debited.
                         Assert.Equal("1", Debitados())
                         ' Cheque 3004 of the other bank, due in January, was processed along with
                         ' the cheques of bank 3001.
                         Assert.Equal("1", f.ExecuteScalar("SELECT DEBITADO FROM DEBITOS WHERE CODDEBITO = 3003"))
                     End Sub)
    End Sub
End Class
