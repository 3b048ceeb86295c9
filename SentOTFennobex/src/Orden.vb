' Stores imported bank statements as a header row in IMPORTARDATOS and numbered lines in
' IMPORTARDATOSDETALLE, linked by CODOPERACION. Importar turns an Excel sheet into a DataTable
' whose columns feed the line loops of Insertar and Modificar, and Eliminar removes a statement.
' The Ds functions read statements back, look for pending or repeated vouchers, and list
' reconciled lines that Desconciliar can undo. Every method shares one connection, one SqlCommand,
' the transaction field and the sql string, so calls must not overlap. dtCarga is cleared and
' refilled by DsRecorrerDescripcion, DsRecorrerFilas and DsValidarparaEliminar, so a table
' returned by one of them changes when any of the three runs again.
Imports System.Data.SqlClient

Public Class Orden

#Region "Atributos"

    Private objFuncion As New Funcion.Funcion
    Private auditoria As New VelneLin.Auditoria
    Private ser As New BD.ABD
    ''' <summary>
    ''' Every method reuses this one command, which is why each one clears Parameters before binding
    ''' its own names.
    ''' </summary>
    Private cmd As New SqlCommand
    Private sqlc As New SqlConnection
    ''' <summary>
    ''' Set by each writing method; its name (for example "InsertarImportarDatos") is the one passed
    ''' to Rollback in that method's Catch.
    ''' </summary>
    Private myTrans As SqlTransaction
    Private sql As String

    ''' <summary>
    ''' These tables are returned to the caller and then refilled in place: Rows.Clear keeps the
    ''' columns from the first Fill, and the caller's reference points to the same object.
    ''' </summary>
    Private dtCodigo As New DataTable("CODIGO")
    Private dtDescripcion As New DataTable("DESCRIPCION")
    Private dtCarga As New DataTable("CARGA")
    Private dtaux As New DataTable("DESCRIPCION")
    Private dtverifica As New DataTable("VERIFICA")
    Private dt, dtCierre, dtConsulta As DataTable
    Private dr As SqlDataReader
    Private da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    Private NomCliente, NumeroCuenta As String
    Private Estado, FechaReclamo, Telefono As String
    Private observacion, NroContrato As String
    Private IPCliente As String
    Private NroOrden, Direccion As String
    Private Vlan, Ciudad, codTiposerv, codsegmento, codPlanCliente As String
    Private Codcelda, NroCliente As String
    Private codTipoReclamo As String
    Private Contacto As String
    Private fechaContacto As Date

#End Region

#Region "Metodos y Funciones"

    ''' <summary>
    ''' Scratch values for one detail row, shared by Insertar and Modificar; i is also the For
    ''' counter in Desconciliar.
    ''' </summary>
    Private fecha_mov As Date
    Private segmento, PLANCLIENTE, TipoReclamo, CELDA, tipo_mov, comprobantenro, importeC, importeD As String
    Private i As Integer

    ''' <summary>
    ''' Writes a header and one line per row of dtDetalle in a single transaction. It returns True
    ''' only after the commit. On any error it rolls back everything, shows the exception and
    ''' returns False.
    ''' </summary>
    Public Function Insertar(ByVal codEmpresa As Long, ByVal codUsuario As Long, ByVal codbanco As Long, ByVal numcuenta As String, ByVal numoperacion As String, ByVal fecha As String, ByVal dtDetalle As DataTable) As Boolean

        Dim operacion As Long
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarImportarDatos")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            ' Next code is the highest existing one plus one; an empty table gives
            ' ISNULL(NULL,0)+1 = 1, and a highest of 41 gives 42.
            cmd.CommandText = "SELECT ISNULL(MAX(CODOPERACION), 0) + 1 FROM IMPORTARDATOS"
            operacion = CLng(cmd.ExecuteScalar())
            'INSERCION DE LA TABLA IMPORTARDATOS
            sql = ""
            ' The Long arguments are joined into the text as digits, while the three strings go in
            ' as parameters; a Nothing string is sent as "".
            sql = "INSERT INTO IMPORTARDATOS(CODOPERACION,CODBANCO,NUMCUENTA,NUMOPERACION,FECHA, FECGRA, CODUSUARIO, codempresa ) " & _
                  " VALUES ( " & operacion & "," & codbanco & ", @numcuenta, @numoperacion, @fecha ,  GETDATE () ," & codUsuario & ", " & codEmpresa & " )"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@numcuenta", If(numcuenta, ""))
            cmd.Parameters.AddWithValue("@numoperacion", If(numoperacion, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.ExecuteNonQuery()


            'INGRESO DE LA TABLA IMPORTARDATOSDETALLE
            For i = 0 To dtDetalle.Rows.Count - 1
                ' dtDetalle needs columns fecha_mov, comprobante, tipo_mov, importeC and importeD.
                ' A missing column, or a DBNull date, voucher or movement type that cannot
                ' convert, throws and rolls back the whole import.
                fecha_mov = dtDetalle.Rows(i).Item("fecha_mov")
                comprobantenro = RTrim(dtDetalle.Rows(i).Item("comprobante"))
                '--- PARCHE ESPACIOS ENTRE NUMEROS
                comprobantenro = comprobantenro.Replace(" ", "")

                tipo_mov = RTrim(dtDetalle.Rows(i).Item("tipo_mov"))
                ' Turns comma-decimal text into dot-decimal text: "1.234,56" loses the thousands
                ' dots to give "1234,56", then the comma becomes a dot to give "1234.56". A DBNull
                ' cell gives "".
                importeC = dtDetalle.Rows(i).Item("importeC").ToString()
                importeC = importeC.Replace(".", "")
                importeC = importeC.Replace(",", ".")

                importeD = dtDetalle.Rows(i).Item("importeD").ToString()
                importeD = importeD.Replace(".", "")
                importeD = importeD.Replace(",", ".")
                ' A blank amount is stored as 0 instead of an empty string, which SQL Server could
                ' not convert to a number.
                If RTrim(importeC) = "" Then importeC = 0
                If RTrim(importeD) = "" Then importeD = 0

                sql = ""
                ' LINEANUMERO is i + 1, so lines are numbered 1..n in the order of dtDetalle;
                ' Desconciliar finds a line by this number.
                sql = " INSERT INTO IMPORTARDATOSDETALLE(CODOPERACION,FECHA_MOV,COMPROBANTENRO,TIPO_MOV, " & _
                    "    IMPORTEC,IMPORTED,LINEANUMERO) " & _
                    "     VALUES(" & operacion & ",@fecha_mov,@comprobantenro,@tipo_mov , " & _
                    "@importeC ,@importeD," & i + 1 & " )"
                cmd.CommandText = sql
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@fecha_mov", fecha_mov)
                cmd.Parameters.AddWithValue("@comprobantenro", comprobantenro)
                cmd.Parameters.AddWithValue("@tipo_mov", tipo_mov)
                ' The amounts are sent as text and converted by SQL Server, which reads the dot as
                ' the decimal separator; that is why the commas were replaced.
                cmd.Parameters.AddWithValue("@importeC", importeC)
                cmd.Parameters.AddWithValue("@importeD", importeD)
                cmd.ExecuteNonQuery()
            Next

            ' The commit happens only after the last line, so a failure on any row leaves neither
            ' the header nor any of its lines.
            myTrans.Commit()
            Return True

        Catch ex1 As Exception
            ' If the rollback itself throws, its message is shown only while the transaction still
            ' has a connection. Every path through this Catch returns False.
            Try
                myTrans.Rollback("InsertarImportarDatos")
                MsgBox(ex1.ToString)
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    MsgBox(ex2.ToString)
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs after either Return, so the connection is closed whether the commit happened or
            ' not.
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try

    End Function

    ''' <summary>
    ''' Updates the header's account, user, company and FECGRA, then replaces all of its lines with
    ''' the rows of detalle, numbered again from 1. Bank, NUMOPERACION and FECHA are left as they
    ''' were.
    ''' </summary>
    Public Function Modificar(ByVal codigo As String, ByVal numcuenta As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal detalle As DataTable) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarImportarDatos")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "UPDATE IMPORTARDATOS SET NUMCUENTA = @numcuenta, CODUSUARIO = " & codUsuario & ", CODEMPRESA = " & codEmpresa & ", FECGRA = GETDATE() " & _
                    "WHERE CODOPERACION = @codigo"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@numcuenta", If(numcuenta, ""))
            cmd.Parameters.AddWithValue("@codigo", If(codigo, ""))
            cmd.ExecuteNonQuery()

            sql = ""
            ' Runs with the @numcuenta and @codigo parameters still bound from the UPDATE. The
            ' extra parameter is not referenced, and @codigo picks the lines to drop.
            sql = "DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = @codigo"
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            For i = 0 To detalle.Rows.Count - 1
                fecha_mov = detalle.Rows(i).Item("fecha_mov")
                ' Unlike Insertar, the voucher is stored exactly as given, without RTrim or space
                ' removal.
                comprobantenro = detalle.Rows(i).Item("comprobante")
                tipo_mov = RTrim(detalle.Rows(i).Item("tipo_mov"))
                importeC = detalle.Rows(i).Item("importeC").ToString()
                importeC = importeC.Replace(".", "")
                importeC = importeC.Replace(",", ".")

                importeD = detalle.Rows(i).Item("importeD").ToString()
                importeD = importeD.Replace(".", "")
                importeD = importeD.Replace(",", ".")
                If RTrim(importeC) = "" Then importeC = 0
                If RTrim(importeD) = "" Then importeD = 0

                sql = ""
                ' The new lines do not set REALIZADO, so any reconciliation mark on the deleted
                ' lines is not carried over.
                sql = " INSERT INTO IMPORTARDATOSDETALLE(CODOPERACION,FECHA_MOV,COMPROBANTENRO,TIPO_MOV, " & _
                "    IMPORTEC,IMPORTED,LINEANUMERO) " & _
                "     VALUES(@codigo,@fecha_mov,@comprobantenro,@tipo_mov , " & _
                "@importeC ,@importeD," & i + 1 & " )"
                cmd.CommandText = sql
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@codigo", If(codigo, ""))
                cmd.Parameters.AddWithValue("@fecha_mov", fecha_mov)
                cmd.Parameters.AddWithValue("@comprobantenro", comprobantenro)
                cmd.Parameters.AddWithValue("@tipo_mov", tipo_mov)
                cmd.Parameters.AddWithValue("@importeC", importeC)
                cmd.Parameters.AddWithValue("@importeD", importeD)
                cmd.ExecuteNonQuery()
            Next

            myTrans.Commit()
            Return True

        Catch ex1 As Exception
            Try
                myTrans.Rollback("ModificarImportarDatos")
                MsgBox(ex1.ToString)
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    MsgBox(ex2.ToString)
                    Return False
                End If
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try

    End Function

    ''' <summary>
    ''' Deletes the lines first and then the header, in one transaction, so no line is left pointing
    ''' to a removed header. Errors are not shown: the caller only receives False.
    ''' </summary>
    Public Function Eliminar(ByVal codigo As String, ByVal detalle As DataTable, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarImportarDatos")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = @codigo "
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@codigo", If(codigo, ""))
            cmd.ExecuteNonQuery()

            sql = ""
            sql = "DELETE FROM IMPORTARDATOS WHERE CODOPERACION = @codigo "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()
            Return True
        Catch ex1 As Exception
            Try
                myTrans.Rollback("EliminarImportarDatos")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    ''' <summary>
    ''' Codes of every statement of the company given in codigo. Errors are swallowed without a
    ''' message, and the table comes back empty or partly filled.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT " & _
            "CODOPERACION AS CODOPERACION " & _
            "FROM IMPORTARDATOS " & _
            "WHERE CODEMPRESA = " & codigo & " "

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Finds lines in any statement of that bank and account whose voucher, right-trimmed, equals
    ''' comprobante and that are still unmatched (REALIZADO NULL). Returned rows are existing
    ''' pending lines with that voucher.
    ''' </summary>
    Public Function DsVerifica(ByVal banco As String, ByVal nrocuenta As String, ByVal comprobante As String) As DataTable
        dtverifica.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlDataAdapter
        sql = ""
        sql = " SELECT RTRIM(COMPROBANTENRO) FROM IMPORTARDATOSDETALLE " & _
              " WHERE CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS  " & _
              " WHERE CODBANCO = @banco AND NUMCUENTA= @nrocuenta) AND RTRIM(COMPROBANTENRO) = @comprobante AND REALIZADO IS NULL "

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@banco", If(banco, ""))
            cmd.Parameters.AddWithValue("@nrocuenta", If(nrocuenta, ""))
            cmd.Parameters.AddWithValue("@comprobante", If(comprobante, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtverifica)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtverifica
    End Function

    ''' <summary>
    ''' Reads the header with its bank and account names. Because of the inner joins, a header whose
    ''' bank or account has no matching row returns nothing. Style 103 gives the date as
    ''' day/month/year text.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtCarga.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT " & _
            " I.CODBANCO AS CODBANCO , " & _
            " RTRIM(B.NUMBANCO) AS NUMBANCO ,RTRIM(B.DESBANCO) AS DESBANCO, " & _
            " ISNULL(RTRIM(C.NUMCUENTA),'') AS NUMEROCUENTA,RTRIM(C.DESCRIPCION) AS DESCRIPCION ,ISNULL(RTRIM(I.NUMOPERACION),'') AS NUMOPERACION , ISNULL(CONVERT(VARCHAR(10),I.FECHA,103),'') AS FECHA " & _
            "FROM IMPORTARDATOS I " & _
            " INNER JOIN BANCO B ON B.CODBANCO = I.CODBANCO " & _
            " INNER JOIN CUENTABANCARIA C ON C.CODBANCO = I.CODBANCO AND C.NUMCUENTA = I.NUMCUENTA " & _
            " WHERE I.CODOPERACION = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCarga)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCarga
    End Function

    ''' <summary>
    ''' The aliases FECHA_MOV, TIPO_MOV, COMPROBANTE, IMPORTEC and IMPORTED match the names the line
    ''' loops read, since DataTable column lookup falls back to case-insensitive matching. Lines
    ''' come ordered by movement date.
    ''' </summary>
    Public Function DsRecorrerDetalle(ByVal codigo As Long) As DataTable

        ' dt is created on the first call and reused afterwards.
        If dt Is Nothing Then dt = New DataTable
        dt.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT " & _
            "CONVERT(VARCHAR(10),ID.FECHA_MOV,103) AS FECHA_MOV , RTRIM(ID.TIPO_MOV) AS TIPO_MOV, " & _
            " ID.COMPROBANTENRO AS COMPROBANTE,ISNULL(ID.IMPORTEC,0) AS IMPORTEC ,ISNULL(ID.IMPORTED,0) AS IMPORTED " & _
            " FROM IMPORTARDATOSDETALLE ID " & _
            "INNER JOIN IMPORTARDATOS I ON I.CODOPERACION = ID.CODOPERACION " & _
            " WHERE ID.CODOPERACION = " & codigo & " " & _
            " ORDER BY ID.FECHA_MOV "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dt

    End Function

    Public Function DsRecorrerDetalleDuplicados(ByVal codigo As Long) As DataTable
        dtaux.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT * FROM IMPORTARDATOSDETALLE af " & _
         " WHERE (SELECT COUNT(a.comprobantenro) FROM importardatosdetalle a  where af.comprobantenro=a.comprobantenro and af.codoperacion=a.codoperacion ) > 1 " & _
         " AND af.codoperacion = " & codigo & " " & _
         " order by comprobantenro "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtaux)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtaux
    End Function

    Public Function DsRecorrerConsulta(ByVal condicion As String, ByVal codEmpresa As Long) As DataTable
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtConsulta)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtConsulta
    End Function

    ''' <summary>
    ''' When the workbook does not exist, Exit Function returns Nothing rather than an empty table,
    ''' so callers must test for Nothing. On an Excel error the table holds whatever was read before
    ''' the failure.
    ''' </summary>
    Public Function Importar(ByVal Libro As String, ByVal Hoja As String, ByVal Rango As String) As DataTable

        Try
            If System.IO.File.Exists(Libro) = False Then
                MsgBox("No se encontró el Libro: " + Libro, MsgBoxStyle.Critical, "Ruta no válida")
                Exit Function
            End If
        Catch ex As Exception

        End Try



        ' The sheet is read through Excel, as PlanillaServicioFennobex lists its sheets (no OleDb
        ' provider for Excel here). The first row names the columns, so the headers must match the
        ' names the detail loop reads; the rows below it, up to the first empty one, are the data,
        ' each cell with its own type and an empty one as DBNull.
        Dim Tabla As New DataTable
        Dim Excel As Object = Nothing

        Try
            Excel = CreateObject("Excel.Application")
            Excel.DisplayAlerts = False
            Excel.Workbooks.Open(Libro)
            Dim Mihoja As Object = Excel.Sheets(Hoja)
            ' Cells are 1-based, so Columns.Count + 1 is the next header cell; headers in A1..E1
            ' give five columns, and the first empty header ends the list.
            Do While Not Mihoja.Cells(1, Tabla.Columns.Count + 1).Value Is Nothing
                Tabla.Columns.Add(CStr(Mihoja.Cells(1, Tabla.Columns.Count + 1).Value), GetType(Object))
            Loop
            ' One buffer is reused for every row; Rows.Add copies its values into a new DataRow.
            Dim fila(Tabla.Columns.Count - 1) As Object
            Do
                For c As Integer = 0 To fila.Length - 1
                    ' Rows.Count + 2 is the sheet row to read, because data starts in row 2 and k
                    ' rows have already been added.
                    fila(c) = If(Mihoja.Cells(Tabla.Rows.Count + 2, c + 1).Value, DBNull.Value)
                Next
                ' A row with every cell empty ends the data, so a blank row in the middle of the
                ' sheet cuts off the rest. With no columns the array is empty, TrueForAll returns
                ' True, and no rows are read.
                If Array.TrueForAll(fila, Function(v) IsDBNull(v)) Then Exit Do
                Tabla.Rows.Add(fila)
            Loop
        Catch ex As Exception
            MsgBox("Error.... Verifique el Ubicación del Archivo y el Nombre de la Hoja... " + vbCrLf + "De lo Contrario comuniquese con el Administrador del Sistema..", MsgBoxStyle.Critical, "Ingreso Producto por Planilla")
        Finally
            ' Quit runs in Finally, so Excel is closed after a failure as well. With DisplayAlerts
            ' off it does not ask about saving the workbook, which is never saved.
            If Not Excel Is Nothing Then Excel.Quit()
        End Try

        Return Tabla
    End Function

    ''' <summary>
    ''' Same lines as DsRecorrerDetalle, plus the statement code and LINEANUMERO as LINEA; here the
    ''' code is bound as a parameter instead of joined into the text.
    ''' </summary>
    Public Function DsRecorrerFilas(ByVal codigo As String) As DataTable
        dtCarga.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT ID.CODOPERACION AS CODOPERACION,CONVERT(VARCHAR(10),ID.FECHA_MOV,103) AS FECHA_MOV , RTRIM(ID.TIPO_MOV) AS TIPO_MOV, " & _
        " ID.COMPROBANTENRO AS COMPROBANTE,ISNULL(ID.IMPORTEC,0) AS IMPORTEC ,ISNULL(ID.IMPORTED,0) AS IMPORTED ,ID.LINEANUMERO AS LINEA " & _
        " FROM IMPORTARDATOSDETALLE ID  " & _
        " WHERE ID.CODOPERACION = @codigo " & _
        " ORDER BY ID.FECHA_MOV "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@codigo", If(codigo, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCarga)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCarga
    End Function

    ''' <summary>
    ''' Any row returned means at least one line of the statement is already marked REALIZADO = 1.
    ''' </summary>
    Public Function DsValidarparaEliminar(ByVal codigo As Long) As DataTable
        dtCarga.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT CODOPERACION AS CODOPERACION FROM IMPORTARDATOSDETALLE  WHERE CODOPERACION = " & codigo & " AND REALIZADO = 1 "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCarga)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCarga
    End Function

    ''' <summary>
    ''' The statement lines that the automatic reconciliation matched (REALIZADO = 1) with a deposit
    ''' still reconciled: the deposit of the statement's bank and account whose number is the line's
    ''' voucher and whose cheque plus cash amount is the line's credit. condicion is
    ''' DesconciliacionExtracto's filter (aliases B, CB, IDD). CONCILIADO is 0, nothing marked.
    ''' </summary>
    Public Function DsDesconciliar(ByVal condicion As String, ByVal codEmpresa As Long) As DataTable
        ' A new table on each call, so a result the caller already holds is not cleared by the
        ' next call.
        Dim dtDesconciliar As New DataTable
        ser.Abrir(sqlc)
        ' condicion is joined straight after the fixed WHERE, so it must start with AND. Example
        ' match: IMPORTE 800 plus EFECTIVO 200 pairs with a line whose IMPORTEC is 1000. IMPORTEC
        ' > 0 leaves out debit-only lines.
        sql = " SELECT C.CODCREDITO AS CODCREDITO, RTRIM(IDD.COMPROBANTENRO) AS COMPROBANTENRO, CONVERT(VARCHAR(10),IDD.FECHA_MOV,103) AS FECHA, " & _
            " RTRIM(TC.DESTIPOCREDITO) AS TIPOCREDITO, ISNULL(IDD.IMPORTEC,0) AS CREDITO, ISNULL(IDD.IMPORTED,0) AS DEBITO, RTRIM(M.DESMONEDA) AS MONEDA, " & _
            " ISNULL(RTRIM(C.DETALLE),'') AS DETALLE, IDD.LINEANUMERO AS LINEANUMERO, 0 AS CONCILIADO, CONVERT(VARCHAR(10),C.FECHACONCILIACION,103) AS FECHACONCILIACION " & _
            " FROM IMPORTARDATOSDETALLE IDD " & _
            " INNER JOIN IMPORTARDATOS I ON I.CODOPERACION = IDD.CODOPERACION " & _
            " INNER JOIN BANCO B ON B.CODBANCO = I.CODBANCO " & _
            " INNER JOIN CUENTABANCARIA CB ON CB.CODBANCO = I.CODBANCO AND CB.NUMCUENTA = I.NUMCUENTA " & _
            " INNER JOIN MONEDA M ON CB.CODMONEDA = M.CODMONEDA " & _
            " INNER JOIN CREDITOS C ON C.CODBANCO = I.CODBANCO AND C.NUMCUENTA = I.NUMCUENTA AND CAST(C.NUMDEPOSITO AS VARCHAR(18)) = RTRIM(IDD.COMPROBANTENRO) " & _
            "   AND ISNULL(C.IMPORTE,0) + ISNULL(C.EFECTIVO,0) = IDD.IMPORTEC " & _
            " INNER JOIN TIPOCREDITO TC ON C.CODTIPOCREDITO = TC.CODTIPOCREDITO " & _
            " WHERE C.CODEMPRESA = @codempresa AND IDD.REALIZADO = 1 AND IDD.IMPORTEC > 0 AND C.FECHACONCILIACION IS NOT NULL " & _
            condicion & " ORDER BY IDD.FECHA_MOV, IDD.LINEANUMERO "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@codempresa", codEmpresa)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDesconciliar)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return dtDesconciliar
    End Function

    ''' <summary>
    ''' Undoes, for each row of detalle marked CONCILIAR, what the automatic reconciliation did: the
    ''' deposit CODCREDITO loses its FECHACONCILIACION and its statement line (LINEA, in a statement
    ''' of the deposit's bank and account, with its number as voucher) goes back to REALIZADO null;
    ''' one audit row, all in one transaction.
    ''' </summary>
    Public Function Desconciliar(ByVal detalle As DataTable, ByVal banco As String, ByVal cuenta As String, ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ' Counts the rows marked for undoing, not rows the UPDATEs actually changed; a marked row
        ' that matches nothing still adds one.
        Dim registrosModificados As Integer
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "DesconciliarExtracto")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            For i = 0 To detalle.Rows.Count - 1
                If detalle.Rows(i).Item("CONCILIAR") = True Then
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@CODCREDITO", detalle.Rows(i).Item("CODCREDITO"))
                    cmd.Parameters.AddWithValue("@LINEANUMERO", detalle.Rows(i).Item("LINEA"))
                    cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
                    cmd.CommandText = "UPDATE IMPORTARDATOSDETALLE SET REALIZADO = NULL WHERE LINEANUMERO = @LINEANUMERO AND REALIZADO = 1 " & _
                        " AND EXISTS (SELECT C.CODCREDITO FROM IMPORTARDATOS I, CREDITOS C WHERE I.CODOPERACION = IMPORTARDATOSDETALLE.CODOPERACION " & _
                        " AND C.CODCREDITO = @CODCREDITO AND C.CODBANCO = I.CODBANCO AND C.NUMCUENTA = I.NUMCUENTA " & _
                        " AND CAST(C.NUMDEPOSITO AS VARCHAR(18)) = RTRIM(IMPORTARDATOSDETALLE.COMPROBANTENRO)) "
                    cmd.ExecuteNonQuery()
                    ' Reuses the three parameters bound above; @CODEMPRESA was not referenced by
                    ' the first UPDATE but restricts this one to the company.
                    cmd.CommandText = "UPDATE CREDITOS SET FECHACONCILIACION = NULL WHERE CODCREDITO = @CODCREDITO AND CODEMPRESA = @CODEMPRESA "
                    cmd.ExecuteNonQuery()
                    registrosModificados = registrosModificados + 1
                End If
            Next
            ' Cleared so the command handed to the audit call carries none of the loop's
            ' parameters.
            cmd.Parameters.Clear()

            ' The audit text records bank, account and the cutoff date, along with the number of
            ' rows counted in registrosModificados.
            auditoria.InsertarMovimiento("Desconciliación de Extracto", "", "Banco = " & banco & " Cuenta = " & cuenta, "", "", "", "", "Hasta Fecha = " & hastafecha, "", "", "", registrosModificados, 1, 0, 0, codUsuario, codEmpresa, cmd)

            ' Reached only if every UPDATE and the audit call succeeded; otherwise the Catch rolls
            ' back by the transaction's name.
            myTrans.Commit()
            Return True
        Catch ex1 As Exception
            Try
                myTrans.Rollback("DesconciliarExtracto")
                MsgBox(ex1.ToString)
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    MsgBox(ex2.ToString)
                    Return False
                End If
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

#End Region

End Class
