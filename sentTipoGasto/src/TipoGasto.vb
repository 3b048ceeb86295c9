' Reads and writes expense types in TIPOGASTO and their detail lines in TIPOGASTODET on SQL
' Server, through connections that BD.ABD opens and closes. Each writing method follows one
' pattern: open a connection, start a named ReadCommitted transaction, and enlist a local command
' in it. It then runs the SQL and commits, or on any exception rolls back and reports 0 or False,
' with Cerrar called in Finally. The Ds methods fill a new DataSet and close the connection before
' returning it, while DescripcionDet returns an open reader. New keys come from Funcion.Maximo
' plus one, or in GrabarColumnas from a MAX query run inside the transaction.
Option Strict Off
Imports System.Data
Imports System.Data.SqlClient

Public Class TipoGasto
    Dim sql As String
    ''' <summary>
    ''' Supplies Maximo, ExistePrioridad and EstablerPrioridad, used for key numbering and for the
    ''' priority flag.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion()
    ''' <summary>
    ''' Only DescripcionDet assigns this field; every other method declares a local cmd of the same
    ''' name that hides it.
    ''' </summary>
    Dim cmd As SqlCommand
    Dim ds As DataSet
    ''' <summary>
    ''' Used by GrabarColumnas, which closes it after each lookup, and by DescripcionDet, which
    ''' hands it to the caller still open.
    ''' </summary>
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' cnn is replaced at the start of every method and myTrans by every writing method, so these
    ''' fields only describe the latest call on this instance.
    ''' </summary>
    Dim cnn As SqlConnection
    Dim myTrans As SqlTransaction
    Dim strFecha As String
    ''' <summary>
    ''' es-PY culture, used only by Modificar to format and parse the current time.
    ''' </summary>
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha As DateTime
    Dim fechaActual As DateTime

    Function Insertar(ByVal NumTipoGasto As String, ByVal DesTipoGasto As String, ByVal Prioridad As Integer, ByVal CodUsuario As Long, ByVal CodEmpresa As Long) As Long

        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        ' Abrir must hand back an open connection, because BeginTransaction below requires one.
        cnn = objBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        Dim CodigoMaximo As Long
        ' Taken before the transaction starts; Nothing compares equal to 0 for a Long, so the test
        ' below turns a sum of zero into 1. Example: when Maximo returns 41, the row gets code 42
        ' and 42 is returned.
        CodigoMaximo = sentFuncion.Maximo("CODTIPOGASTO", "TIPOGASTO") + 1
        If CodigoMaximo = Nothing Then
            CodigoMaximo = 1
        End If
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoGastoInsertar")
        cmd.Connection = cnn
        ' SqlClient refuses to run a command on a connection with a pending local transaction
        ' unless the command's Transaction is set, so this must precede every use of cmd below.
        cmd.Transaction = myTrans

        If Prioridad = 1 Then
            ' With priority 1 and a prioritized type already present in the company,
            ' EstablerPrioridad receives the command that is bound to this transaction.
            If sentFuncion.ExistePrioridad("TIPOGASTO", "CODTIPOGASTO", CodEmpresa, "codempresa", "prioridad") = True Then
                sentFuncion.EstablerPrioridad("TIPOGASTO", CodUsuario, CodEmpresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", cmd)
            End If
        End If

        Try
            sql = ""
            sql = "INSERT INTO TIPOGASTO (CODTIPOGASTO, NUMTIPOGASTO, DESTIPOGASTO, PRIORIDAD, CODUSUARIO, CODEMPRESA, FECGRA) " & _
            " VALUES (@CODTIPOGASTO, @NUMTIPOGASTO, @DESTIPOGASTO, @PRIORIDAD, @CODUSUARIO, @CODEMPRESA, GETDATE())"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@CODTIPOGASTO", CodigoMaximo)
            ' If(x, "") sends an empty string for Nothing, since SqlClient treats a parameter
            ' whose value is Nothing as not supplied and the command fails.
            cmd.Parameters.AddWithValue("@NUMTIPOGASTO", If(NumTipoGasto, ""))
            cmd.Parameters.AddWithValue("@DESTIPOGASTO", If(DesTipoGasto, ""))
            cmd.Parameters.AddWithValue("@PRIORIDAD", Prioridad)
            cmd.Parameters.AddWithValue("@CODUSUARIO", CodUsuario)
            cmd.Parameters.AddWithValue("@CODEMPRESA", CodEmpresa)
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Insertar = CodigoMaximo
        Catch e As Exception
            Try
                ' Rolling back to the name given to BeginTransaction undoes the whole transaction.
                myTrans.Rollback("TipoGastoInsertar")
            Catch ex As SqlException
                ' If the rollback itself throws, the result is still 0; Exit Function here still
                ' runs the Finally below.
                If myTrans.Connection IsNot Nothing Then
                    Insertar = 0
                    Exit Function
                End If
            End Try
            Insertar = 0
        Finally
            ' Reached on success, on failure and on the early exit above, so Cerrar is called once
            ' the Try is entered.
            objBD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns True once the delete commits, even when no row had that code; returns False after
    ''' any error.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Long) As Boolean
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoGastoEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The Long is written into the statement as a plain integer literal.
            sql = "DELETE FROM TIPOGASTO WHERE CODTIPOGASTO = " & valor_de_la_clave_primaria & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Eliminar = True
        Catch e As Exception
            Try
                myTrans.Rollback("TipoGastoEliminar")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Eliminar = False
                    Exit Function
                End If
            End Try
            Eliminar = False
        Finally
            objBD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Rows are matched by number and company, not by code. The method returns True once the update
    ''' commits, even when nothing matched.
    ''' </summary>
    Function Modificar(ByVal NumTipoGasto As String, ByVal DesTipoGasto As String, ByVal Prioridad As Integer, ByVal CodUsuario As Long, ByVal CodEmpresa As Long) As Boolean
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand

        ' Formatting Now with es-PY and parsing it back with the same culture gives the current
        ' time without fractions of a second; Option Strict Off lets the next line store it as
        ' text.
        fechaActual = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = fechaActual

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoGastoModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        ' Same priority handling as in Insertar, on the command already bound to this transaction.
        If Prioridad = 1 Then
            If sentFuncion.ExistePrioridad("TIPOGASTO", "CODTIPOGASTO", CodEmpresa, "codempresa", "prioridad") = True Then
                sentFuncion.EstablerPrioridad("TIPOGASTO", CodUsuario, CodEmpresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", cmd)
            End If
        End If


        Try
            sql = ""
            ' CODEMPRESA is set to the value it is matched on, so it keeps its value; every row
            ' sharing the number within the company is updated.
            sql = "UPDATE TIPOGASTO SET DESTIPOGASTO = @DESTIPOGASTO, CODUSUARIO = @CODUSUARIO, CODEMPRESA = @CODEMPRESA" & _
            ", PRIORIDAD = @PRIORIDAD, FECGRA = GETDATE () WHERE NUMTIPOGASTO = @NUMTIPOGASTO AND CODEMPRESA = @CODEMPRESA"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@DESTIPOGASTO", If(DesTipoGasto, ""))
            cmd.Parameters.AddWithValue("@CODUSUARIO", CodUsuario)
            cmd.Parameters.AddWithValue("@CODEMPRESA", CodEmpresa)
            cmd.Parameters.AddWithValue("@PRIORIDAD", Prioridad)
            cmd.Parameters.AddWithValue("@NUMTIPOGASTO", If(NumTipoGasto, ""))
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Modificar = True
        Catch e As Exception
            Try
                myTrans.Rollback("TipoGastoModificar")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Modificar = False
                    Exit Function
                End If
            End Try
            Modificar = False
        Finally
            objBD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns one table listing every expense type code of the company; an unknown company gives
    ''' an empty table.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal CodEmpresa As Long) As DataSet
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        da = New SqlDataAdapter
        ' The company code is concatenated as an integer literal, and Fill names the resulting
        ' table Table.
        da = New SqlDataAdapter("SELECT CODTIPOGASTO FROM TIPOGASTO WHERE CODEMPRESA = " & CodEmpresa & "", cnn)
        ds = New DataSet
        da.Fill(ds)
        objBD.Cerrar(cnn)
        Return ds
    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' RTRIM strips trailing blanks, so callers get number and description without padding; no
        ' match gives an empty table.
        sql = "SELECT RTRIM(NUMTIPOGASTO) AS NUMTIPOGASTO, RTRIM(DESTIPOGASTO) AS DESTIPOGASTO, PRIORIDAD FROM TIPOGASTO WHERE CODTIPOGASTO = " & codigo_de_busqueda & " AND CODEMPRESA = " & codigo_empresa & ""
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        objBD.Cerrar(cnn)
        Return ds
    End Function

    '*****************************************TIPO GASTO DETALLE**************************************
    Function InsertarDet(ByVal CodTipoGasto As Long, ByVal NumTipoGastoDet As String, ByVal DesTipoGastoDet As String, ByVal CodUsuario As Long, ByVal CodEmpresa As Long) As Long

        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        Dim CodigoMaximo As Long
        ' Uses Maximo over TIPOGASTODET plus one, with the same zero-to-1 fallback as Insertar,
        ' computed before the transaction begins.
        CodigoMaximo = sentFuncion.Maximo("CODTIPOGASTODET", "TIPOGASTODET") + 1
        If CodigoMaximo = Nothing Then
            CodigoMaximo = 1
        End If
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoGastoDetInsertar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "INSERT INTO TIPOGASTODET (CODTIPOGASTODET, CODTIPOGASTO,  NUMTIPOGASTODET, DESTIPOGASTODET, CODUSUARIO, CODEMPRESA, FECGRA) " & _
            " VALUES (@CODTIPOGASTODET, @CODTIPOGASTO, @NUMTIPOGASTODET, @DESTIPOGASTODET, @CODUSUARIO, @CODEMPRESA, GETDATE())"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@CODTIPOGASTODET", CodigoMaximo)
            cmd.Parameters.AddWithValue("@CODTIPOGASTO", CodTipoGasto)
            cmd.Parameters.AddWithValue("@NUMTIPOGASTODET", If(NumTipoGastoDet, ""))
            cmd.Parameters.AddWithValue("@DESTIPOGASTODET", If(DesTipoGastoDet, ""))
            cmd.Parameters.AddWithValue("@CODUSUARIO", CodUsuario)
            cmd.Parameters.AddWithValue("@CODEMPRESA", CodEmpresa)
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            ' On success this returns the header code it was given, not the new detail code; after
            ' any error it returns 0.
            InsertarDet = CodTipoGasto
        Catch e As Exception
            Try
                myTrans.Rollback("TipoGastoDetInsertar")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    InsertarDet = 0
                    Exit Function
                End If
            End Try
            InsertarDet = 0
        Finally
            objBD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Deletes one detail line by its own code and returns True after commit, even if no line
    ''' matched.
    ''' </summary>
    Public Function EliminarDet(ByVal valor_de_la_clave_primaria As Long) As Boolean
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoGastoDetEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM TIPOGASTODET WHERE CODTIPOGASTODET = " & valor_de_la_clave_primaria & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            EliminarDet = True
        Catch e As Exception
            Try
                myTrans.Rollback("TipoGastoDetEliminar")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    EliminarDet = False
                    Exit Function
                End If
            End Try
            EliminarDet = False
        Finally
            objBD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Saves a grid of detail lines for one expense type in a single transaction. Each Detalle row,
    ''' read through its Codigo and Descripcion columns, updates the lines with that number or
    ''' inserts a new one. Any failure rolls back every row and returns False, and an empty table
    ''' commits nothing and returns True.
    ''' </summary>
    Public Function GrabarColumnas(ByVal Codigo_De_TipoGasto As Integer, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long, ByVal Detalle As DataTable) As Boolean
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarDetColumnas")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            Dim i As Integer
            For i = 0 To Detalle.Rows.Count - 1
                sql = ""
                ' MAX without GROUP BY always yields one row, holding NULL when the company has no
                ' line with this number.
                sql = "SELECT MAX(CODTIPOGASTODET) AS maximo FROM TIPOGASTODET WHERE NUMTIPOGASTODET = @NUMTIPOGASTODET AND CODEMPRESA = @CODEMPRESA "
                Dim cmd1 As SqlCommand
                Dim Codigo_Maximo As Long
                Try
                    cmd1 = New SqlCommand(sql, cnn)
                    ' cmd1 needs the transaction for the same reason as cmd, and reading inside it
                    ' also sees lines inserted earlier in this loop.
                    cmd1.Transaction = myTrans
                    cmd1.Parameters.AddWithValue("@NUMTIPOGASTODET", Convert.ToString(Detalle.Rows(i).Item("Codigo")))
                    cmd1.Parameters.AddWithValue("@CODEMPRESA", Codigo_De_Empresa)
                    dr = cmd1.ExecuteReader()
                    While dr.Read()
                        Codigo_Maximo = dr("maximo")
                    End While
                Catch es As Exception
                    Codigo_Maximo = 0
                Finally
                    Try
                        ' The reader must be closed before cmd runs on the same connection,
                        ' because SqlClient refuses another command while a reader is open unless
                        ' multiple active result sets are enabled. The inner Try ignores a reader
                        ' that is Nothing or already closed.
                        dr.Close()
                    Catch ex As Exception
                    End Try
                End Try
                ' cmd is reused for every row; without clearing, AddWithValue would add second
                ' copies of the same parameter names and the next statement would fail.
                cmd.Parameters.Clear()
                If Codigo_Maximo = 0 Then
                    Dim CodigoMaximoDet As Long
                    ' Taken per row, only after the lookup found no line with this number in the
                    ' company, inside this transaction so that it counts the lines it has added.
                    cmd.CommandText = "SELECT ISNULL(MAX(CODTIPOGASTODET), 0) + 1 FROM TIPOGASTODET"
                    ' Example: if the highest code is 12, the first new row gets 13, and a second
                    ' new row in the same call gets 14.
                    CodigoMaximoDet = cmd.ExecuteScalar()
                    sql = ""
                    sql = "INSERT INTO TIPOGASTODET(CODTIPOGASTODET, CODTIPOGASTO, NUMTIPOGASTODET, DESTIPOGASTODET, CODUSUARIO, CODEMPRESA, FECGRA) VALUES       " & _
                    "(@CODTIPOGASTODET, @CODTIPOGASTO, @NUMTIPOGASTODET, @DESTIPOGASTODET, @CODUSUARIO, @CODEMPRESA, GETDATE())"
                    cmd.CommandText = sql
                    cmd.Parameters.AddWithValue("@CODTIPOGASTODET", CodigoMaximoDet)
                    cmd.Parameters.AddWithValue("@CODTIPOGASTO", Codigo_De_TipoGasto)
                    cmd.Parameters.AddWithValue("@NUMTIPOGASTODET", Convert.ToString(Detalle.Rows(i).Item("Codigo")))
                    cmd.Parameters.AddWithValue("@DESTIPOGASTODET", Convert.ToString(Detalle.Rows(i).Item("Descripcion")))
                    cmd.Parameters.AddWithValue("@CODUSUARIO", Codigo_De_Usuario)
                    cmd.Parameters.AddWithValue("@CODEMPRESA", Codigo_De_Empresa)
                    cmd.ExecuteNonQuery()
                Else
                    sql = ""
                    ' Matches by number and header code, refreshing description, user and FECGRA
                    ' of each such line.
                    sql = "UPDATE TIPOGASTODET SET DESTIPOGASTODET = @DESTIPOGASTODET, FECGRA = GETDATE(), CODUSUARIO = @CODUSUARIO" & _
                    " WHERE NUMTIPOGASTODET = @NUMTIPOGASTODET AND CODTIPOGASTO = @CODTIPOGASTO "
                    cmd.CommandText = sql
                    cmd.Parameters.AddWithValue("@DESTIPOGASTODET", Convert.ToString(Detalle.Rows(i).Item("Descripcion")))
                    cmd.Parameters.AddWithValue("@CODUSUARIO", Codigo_De_Usuario)
                    cmd.Parameters.AddWithValue("@NUMTIPOGASTODET", Convert.ToString(Detalle.Rows(i).Item("Codigo")))
                    cmd.Parameters.AddWithValue("@CODTIPOGASTO", Codigo_De_TipoGasto)
                    cmd.ExecuteNonQuery()
                End If
            Next
            ' Reached only after every row succeeded, so the grid is saved as a whole or not at
            ' all.
            myTrans.Commit()
            GrabarColumnas = True
        Catch e As Exception
            Try
                myTrans.Rollback("ModificarDetColumnas")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    GrabarColumnas = False
                    Exit Function
                End If
            End Try
            GrabarColumnas = False
        Finally
            objBD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Updates description, user and FECGRA of the lines that match number, company and header;
    ''' CODEMPRESA is rewritten with its matched value. It returns True after commit even if nothing
    ''' matched.
    ''' </summary>
    Function ModificarDet(ByVal CodTipoGasto As Long, ByVal NumTipoGastoDet As String, ByVal DesTipoGastoDet As String, ByVal CodUsuario As Long, ByVal CodEmpresa As Long) As Boolean
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoGastoDetModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "UPDATE TIPOGASTODET SET DESTIPOGASTODET = @DESTIPOGASTODET, CODUSUARIO = @CODUSUARIO, CODEMPRESA = @CODEMPRESA" & _
            ",  FECGRA = GETDATE () WHERE NUMTIPOGASTODET = @NUMTIPOGASTODET AND CODEMPRESA = @CODEMPRESA AND CODTIPOGASTO = @CODTIPOGASTO"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@DESTIPOGASTODET", If(DesTipoGastoDet, ""))
            cmd.Parameters.AddWithValue("@CODUSUARIO", CodUsuario)
            cmd.Parameters.AddWithValue("@CODEMPRESA", CodEmpresa)
            cmd.Parameters.AddWithValue("@NUMTIPOGASTODET", If(NumTipoGastoDet, ""))
            cmd.Parameters.AddWithValue("@CODTIPOGASTO", CodTipoGasto)
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            ModificarDet = True
        Catch e As Exception
            Try
                myTrans.Rollback("TipoGastoDetModificar")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    ModificarDet = False
                    Exit Function
                End If
            End Try
            ModificarDet = False
        Finally
            objBD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns the codes of one expense type's detail lines within a company, as a one-table
    ''' DataSet.
    ''' </summary>
    Public Function DsRecorrerCodigoDet(ByVal CodEmpresa As Long, ByVal CodTipoGasto As Long) As DataSet
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        da = New SqlDataAdapter
        da = New SqlDataAdapter("SELECT CODTIPOGASTODET FROM TIPOGASTODET WHERE CODEMPRESA = " & CodEmpresa & " AND CODTIPOGASTO = " & CodTipoGasto & " ", cnn)
        ds = New DataSet
        da.Fill(ds)
        objBD.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Returns the number and description of one detail line with trailing blanks trimmed; the
    ''' table is empty when code and company do not match.
    ''' </summary>
    Public Function DsRecorrerDescripcionDet(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(NUMTIPOGASTODET) AS NUMTIPOGASTODET, RTRIM(DESTIPOGASTODET) AS DESTIPOGASTODET" & _
        " FROM TIPOGASTODET WHERE CODTIPOGASTODET = " & codigo_de_busqueda & " AND CODEMPRESA = " & codigo_empresa & ""
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        objBD.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' The connection stays open for the returned reader; the caller's closing of the reader closes
    ''' it too.
    ''' </summary>
    Function DescripcionDet(ByVal Codigo_De_TipoGasto As Integer) As SqlDataReader
        cnn = New SqlConnection
        Dim objBD As New BD.ABD
        cnn = objBD.Abrir
        sql = ""
        ' Filters by header code alone, not by company, and has no ORDER BY, so row order is
        ' whatever the server returns.
        sql = "SELECT CODTIPOGASTODET, RTRIM(NUMTIPOGASTODET) AS NUMTIPOGASTODET, RTRIM(DESTIPOGASTODET) AS DESTIPOGASTODET, CODUSUARIO, CODEMPRESA, FECGRA FROM TIPOGASTODET WHERE CODTIPOGASTO = " & Codigo_De_TipoGasto & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            ' The cmd and dr fields keep this reader until a later call replaces them; the
            ' caller's own reference stays valid.
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function

End Class
