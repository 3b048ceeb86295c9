' Reads and writes rows of the COBRO table. Insertar, Eliminar and Modificar each take a
' connection from ser.Abrir, run one statement inside a named ReadCommitted transaction, commit
' and return True; on any exception they roll back and return False, and the Finally block hands
' the connection to ser.Cerrar. The two DsRecorrer functions fill a new DataSet without a
' transaction. Every call reuses the same connection, transaction, SQL and DataSet fields, so each
' call replaces the ones left by the previous call.
Imports System.Data.SqlClient

Public Class SentTabla
#Region "Definicion de atributos"
    Private sql As String
    Private ser As New BD.ABD
    Private sentFuncion As New Funcion.Funcion
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    ''' <summary>
    ''' Holds only the transaction of the latest write call. Its name is what that call's Rollback
    ''' refers to.
    ''' </summary>
    Private myTrans As SqlTransaction
#End Region

    '-----------------------------------NUEVO-----------------------------------------
    Public Function Insertar(ByVal NUMCOBRO As String, ByVal DESCOBRO As String, ByVal CODLINEA As String, ByVal CodUSU As Long, ByVal CodEmpresa As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim cmdNuevo As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTipoCobro")
        cmdNuevo.Connection = cnn
        cmdNuevo.Transaction = myTrans
        ' The new key is one more than the value Maximo returns for codCOBRO in COBRO. For
        ' example, a result of 41 gives the new row 42.
        Dim vMaximo As Long = sentFuncion.Maximo("codCOBRO", "COBRO") + 1

        Try
            sql = ""
            sql = "INSERT INTO COBRO (CODCOBRO, CODlinea, CodUsuario, CodEmpresa, NumCOBRO, DesCOBRO, FecGra) " & _
            "VALUES ( " & vMaximo & ", @CodLinea, " & CodUSU & ", " & CodEmpresa & ", " & _
            "@NumCobro, @DesCobro, GETDATE())"
            cmdNuevo.CommandText = sql
            cmdNuevo.Parameters.AddWithValue("@CodLinea", CODLINEA)
            ' If passes an empty string instead of Nothing, so @NumCobro and @DesCobro always
            ' carry a value. CODLINEA is passed as given.
            cmdNuevo.Parameters.AddWithValue("@NumCobro", If(NUMCOBRO, ""))
            cmdNuevo.Parameters.AddWithValue("@DesCobro", If(DESCOBRO, ""))
            cmdNuevo.ExecuteNonQuery()
            myTrans.Commit()
            Return (True)
        Catch ex As Exception
            Try
                ' Rolls back to the transaction name given at BeginTransaction.
                myTrans.Rollback("InsertarTipoCobro")
            Catch sqlError As SqlException
                ' A failed rollback still ends in False, whichever branch runs, so callers only
                ' ever see True or False.
                If myTrans.Connection IsNot Nothing Then
                    Return (False)
                End If
            End Try
            Return (False)
        Finally
            ' Finally also runs after the Return statements above, so the connection goes to
            ' Cerrar on success and on failure alike.
            ser.Cerrar(cnn)
        End Try
    End Function

    '-----------------------------------ELIMINAR-----------------------------------------

    Public Function Eliminar(ByVal codCOBRO As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim cmdEliminar As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarCobro")
        cmdEliminar.Connection = cnn
        cmdEliminar.Transaction = myTrans
        Try

            sql = ""
            ' The key is concatenated as a Long. The affected-row count is not checked, so a code
            ' with no row still returns True.
            sql = "DELETE FROM COBRO WHERE codCOBRO = " & codCOBRO & ""
            cmdEliminar.CommandText = sql
            cmdEliminar.ExecuteNonQuery()
            myTrans.Commit()
            Return (True)
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarCobro")
            Catch sqlError As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return (False)
                End If
            End Try
            Return (False)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    '-----------------------------------MODIFICAR-----------------------------------------

    Public Function Modificar(ByVal NUMCOBRO As String, ByVal DESCOBRO As String, ByVal codlinea As String, ByVal CodUSU As Long, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim cmdModificar As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarCobro")
        cmdModificar.Connection = cnn
        cmdModificar.Transaction = myTrans
        Try

            sql = ""
            ' Rows are matched by NumCOBRO and CodEmpresa, not by codCOBRO. Every row with that
            ' number in that company is updated, and zero matches still return True. CodUSU and
            ' the company code are inlined as numbers, while the text values go through
            ' parameters.
            sql = "UPDATE COBRO SET DesCOBRO = @DesCobro, codlinea = @CodLinea, CODUSUARIO = " & CodUSU & ", FECGRA = GETDATE ()  WHERE NumCOBRO = @NumCobro and CodEmpresa = " & Codigo_De_Empresa & " "
            cmdModificar.CommandText = sql
            cmdModificar.Parameters.AddWithValue("@DesCobro", If(DESCOBRO, ""))
            cmdModificar.Parameters.AddWithValue("@CodLinea", codlinea)
            cmdModificar.Parameters.AddWithValue("@NumCobro", If(NUMCOBRO, ""))
            cmdModificar.ExecuteNonQuery()
            myTrans.Commit()
            Return (True)
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarCobro")
            Catch sqlError As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return (False)
                End If
            End Try
            Return (False)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    '------------------------------------------------------------------------------------------------
    '                           RECORRER SET
    '------------------------------------------------------------------------------------------------

    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' Returns only the keys of one company, ordered by NumCOBRO rather than by key. The caller
        ' reads them from the DataSet's first table.
        sql = "SELECT codCOBRO FROM COBRO WHERE CodEmpresa = " & Codigo_De_Empresa & " ORDER BY NumCOBRO"

        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        ' Fill runs on the connection from Abrir, and the connection is closed right after.
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

    Public Function DsRecorrerDescripcion(ByVal Codigo_De_Cobro As Long, ByVal CODEMPRESA As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' The join is written in the WHERE clause, so a cobro whose CODLINEA has no LINEA row
        ' returns an empty table. RTRIM strips trailing blanks from the text columns.
        sql = "SELECT RTRIM(L.NUMCOBRO) AS NUMCOBRO, RTRIM(L.DESCOBRO) AS DESCOBRO, L.CODLINEA, RTRIM(F.NUMLINEA) AS NUMLINEA, RTRIM(F.DESLINEA) AS DESLINEA  FROM COBRO L, LINEA F WHERE  L.CODCOBRO = " & Codigo_De_Cobro & " AND L.CODLINEA = F.CODLINEA "

        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

End Class
