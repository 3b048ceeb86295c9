Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' What the report filters and the type screens of company 85 need: its settings, currencies
' (guaraníes 2500, the default, and dollars 2501 at 7.300), a bank B25 with account CTA2500 in
' guaraníes, and on it: before March 2026 a deposit of 1.000.000 and a cheque of 300.000, both
' reconciled (opening balance 700.000); in March a post-dated cheque of 200.000 written on 05/03
' and due on 10/03 (not reconciled), a voided cheque of 50.000 and a deposit of 400.000 in cheques
' plus 100.000 in cash on 15/03, reconciled on 20/03. Also the helpers that play the user on a
' screen and read the report it shows: a class, not a module, so that they are named only where a
' test imports it.
Friend NotInheritable Class Empresa85
    Private Shared ReadOnly f As New Funcion.Funcion

    ' The session of a user of company 85, as the start sets it.
    Public Shared Sub Sesion()
        Principal.EmpCodigo = 85
        Principal.EmpDescripcion = "EMPRESA 85"
        Principal.SucCodigo = 1
        Principal.SucDescripcion = "CASA CENTRAL"
        Principal.UsuCodigo = 1
        Principal.UsuDescripcion = "admin"
    End Sub

    Public Shared Sub Ejecutar(ByVal sql As String)
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Public Shared Sub Sembrar()
        Borrar()
        Ejecutar("INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (85, 2500, 2501) " &
                 "INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, CODUSUARIO, NUMMONEDA, DESMONEDA, SIMBOLO, PRIORIDAD, DECIMALES) VALUES (2500, 85, 1, '1', 'GUARANIES', 'Gs', 1, 0) " &
                 "INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, CODUSUARIO, NUMMONEDA, DESMONEDA, SIMBOLO, PRIORIDAD, DECIMALES) VALUES (2501, 85, 1, '2', 'DOLARES', 'US$', 0, 2) " &
                 "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (85, 2501, '20260101', 7300, 7300) " &
                 "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2500, 'B25', 'BANCO VEINTICINCO', 85) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2500', 'CUENTA VEINTICINCO', 2500, 2500, 85) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODUSUARIO, CODEMPRESA) VALUES (2500, 'CH', 'CHEQUE', 1, 1, 85) " &
                 "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (2500, 'DEP', 'DEPOSITO', 85) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, FECHACONCILIACION, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                 "VALUES (2500, 85, 2500, 'CTA2500', 7500, '20/02/2026', '25/02/2026', 1000000, 0, 1, 2500, 2500, 'APERTURA') " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, FECHACONCILIACION, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                 "VALUES (2501, 85, 2500, 'CTA2500', 7501, '15/03/2026', '20/03/2026', 400000, 100000, 1, 2500, 2500, 'COBRANZAS') " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, FECHACONCILIACION, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (2500, 85, 2500, 'CTA2500', 2500, '20/02/2026', '22/02/2026', '26/02/2026', 300000, 1, 'LUZ', 2500, 0, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (2501, 85, 2500, 'CTA2500', 2501, '05/03/2026', '10/03/2026', 200000, 1, 'JUAN PEREZ', 2500, 0, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (2502, 85, 2500, 'CTA2500', 2502, '12/03/2026', '12/03/2026', 50000, 1, 'ANULADO', 2500, 1, 1)")
    End Sub

    Public Shared Sub Borrar()
        Ejecutar("DELETE FROM DEBITOS WHERE CODEMPRESA = 85 DELETE FROM CREDITOS WHERE CODEMPRESA = 85 " &
                 "DELETE FROM TIPODEBITO WHERE CODEMPRESA = 85 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 85 " &
                 "DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 85 DELETE FROM TIPOCUENTA WHERE CODEMPRESA = 85 " &
                 "DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 85 DELETE FROM AUDITORIATABLAS WHERE EMPRESA = 85 " &
                 "DELETE FROM USUARIOCAUDALES WHERE CODEMPRESA = 85 DELETE FROM CAJACIERRE WHERE CODEMPRESA = 85 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 85 DELETE FROM BANCO WHERE CODEMPRESA = 85 " &
                 "DELETE FROM COTIZACION WHERE CODEMPRESA = 85 DELETE FROM MONEDA WHERE CODEMPRESA = 85 " &
                 "DELETE FROM CONFIGURACION WHERE CODEMPRESA = 85 DELETE FROM MODULOUSUARIO WHERE CODEMPRESA = 85 " &
                 "DELETE FROM SISTEMAS WHERE CODEMPRESA = 85")
    End Sub

    ' Runs prueba on the screen that the main window's menu entry opens for admin signed in to
    ' company 85, who gets there admin's rights of company 1 on every module (MODULOUSUARIO); the
    ' company's rows are removed before and after.
    Public Shared Sub EnElMenu(Of T As Form)(ByVal entrada As String, ByVal prueba As Action(Of T))
        Sesion()
        Borrar()
        Try
            Ejecutar("INSERT INTO MODULOUSUARIO (CODUSUARIO, CODEMPRESA, CODMODULO, [SELECT], [INSERT], [UPDATE], [DELETE]) " &
                     "SELECT 1, 85, CODMODULO, 1, 1, 1, 1 FROM MODULOS")
            Using mdi As New MDIBancos
                mdi.Show()
                ElegirEnElMenu(mdi, entrada)
                prueba(Assert.IsType(Of T)(Assert.Single(mdi.MdiChildren)))
                mdi.Close()
            End Using
        Finally
            Borrar()
        End Try
    End Sub

    ' The user's round on a maintenance screen of the company's records in tabla (its columns
    ' NUM<tabla> and DES<tabla> are the code and the description): two records typed into the
    ' screen's boxes (name, text, name, text...) and saved; the second, found through the search,
    ' gets its description (TextBox3) changed to descripcion and saved; then it is deleted, the user
    ' answering Yes to pregunta; last, one with a description but no code is refused.
    Public Shared Sub Mantener(ByVal ventana As Form, ByVal tabla As String, ByVal primero() As String, ByVal segundo() As String, ByVal descripcion As String, ByVal pregunta As String)
        Dim registro = Function(codigo As String) f.ExecuteScalar("SELECT RTRIM(DES" & tabla & ") FROM " & tabla & " WHERE CODEMPRESA = 85 AND NUM" & tabla & " = '" & codigo & "'")
        Ingresar(ventana, primero)
        Assert.Equal("Registro guardado correctamente", Aviso(ventana))
        Ingresar(ventana, segundo)
        Assert.Equal(1, Respondiendo(Of BuscadoresGrilla)(Elegir(segundo(1)), Sub() Ventanas.Pulsar(ventana, "cmdBuscar")))
        Assert.Equal(segundo(1), Caja(ventana, "TextBox2").Text)

        Ventanas.Pulsar(ventana, "cmdModificar")
        Caja(ventana, "TextBox3").Text = descripcion
        Ventanas.Pulsar(ventana, "cmdGrabar")
        Assert.Equal("Registro Modificado", Aviso(ventana))
        Assert.Equal(descripcion, registro(segundo(1)))

        Assert.Equal({pregunta}, ContestandoSi(Sub() Ventanas.Pulsar(ventana, "cmdEliminar")))
        Assert.Equal("Registro Eliminado", Aviso(ventana))
        Assert.Equal("", registro(segundo(1)))

        Ingresar(ventana, {"TextBox3", "SIN CODIGO"})
        Assert.Equal("El Código no puede quedar en blanco", Aviso(ventana))
        Assert.Equal(primero(3) & " 1", registro(primero(1)) & " " & f.ExecuteScalar("SELECT COUNT(*) FROM " & tabla & " WHERE CODEMPRESA = 85"))
    End Sub

    ' Nuevo, the boxes typed (name, text, ...), Grabar.
    Private Shared Sub Ingresar(ByVal ventana As Form, ByVal cajas() As String)
        Ventanas.Pulsar(ventana, "cmdNuevo")
        For i As Integer = 0 To cajas.Length - 1 Step 2
            Caja(ventana, cajas(i)).Text = cajas(i + 1)
        Next
        Ventanas.Pulsar(ventana, "cmdGrabar")
    End Sub

    ' A control of the form by its name.
    Public Shared Function Hijo(Of T As Control)(ByVal ventana As Form, ByVal nombre As String) As T
        Return CType(ventana.Controls.Find(nombre, True)(0), T)
    End Function

    ' Types the text into the box and leaves it, as the user does: its Validated handler runs.
    Public Shared Sub Escribir(ByVal ventana As Form, ByVal caja As String, ByVal texto As String)
        Dim c As Control = Hijo(Of Control)(ventana, caja)
        c.Text = texto
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ' Presses the form's button, as the user does.
    Public Shared Sub Pulsar(ByVal ventana As Form, ByVal boton As String)
        Hijo(Of Button)(ventana, boton).PerformClick()
    End Sub

    ' Runs accion, answering the confirmation it asks (frmMensaje) with Yes (Enter) or No (Escape).
    Public Shared Sub Confirmar(ByVal si As Boolean, ByVal accion As Action)
        Respondiendo(Of frmMensaje)(Contestar(si), accion)
    End Sub

    ' The message the form's pop-up shows.
    Public Shared Function Aviso(ByVal ventana As Form) As String
        Return Hijo(Of WinPopup.WinPopup)(ventana, "WinPopup1").WinPopupMensaje
    End Function

    ' The report windows (VerInformes) open.
    Public Shared Function VentanasDeInforme() As List(Of VerInformes)
        Return Application.OpenForms.OfType(Of VerInformes)().ToList()
    End Function

    ' The data of the report that the last report window shows (the DataSet the program's code
    ' gave it, kept by the Crystal stand-in), after closing that window.
    Public Shared Function InformeMostrado() As DataSet
        Dim ventana As VerInformes = VentanasDeInforme().Last()
        Dim informe As Object = Hijo(Of CrystalDecisions.Windows.Forms.CrystalReportViewer)(ventana, "MyCrystalReportViewer1").ReportSource
        ventana.Close()
        Return CType(GetType(CrystalDecisions.CrystalReports.Engine.ReportDocument).GetProperty("Datos", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(informe), DataSet)
    End Function

    Public Shared Function Detalle(ByVal ds As DataSet) As DataRow()
        Return ds.Tables("Detalle").Rows.Cast(Of DataRow).ToArray()
    End Function

    Public Shared Function Cabecera(ByVal ds As DataSet) As DataRow
        Return ds.Tables("Cabecera").Rows.Cast(Of DataRow).Single()
    End Function
End Class
