' Stores and reads sales configuration rows in the VentasConfig table, keyed by configuration code
' and company. Each public method opens its own connection through ser.Abrir and closes it before
' returning. The three write methods share one pattern: begin a named ReadCommitted transaction,
' run one command bound to it, commit and return True, or roll back and return False. The two
' DsRecorrer methods fill a new DataSet without a transaction. A caller can list a company's codes
' with DsRecorrerCodigo and then load one code's values with DsRecorrerDescripcion.
Imports System.Data.SqlClient
Imports BD.ABD
Imports Funcion.Funcion

Public Class frmVentasConfig
    Dim sql As String
    Dim ser As New BD.ABD
    Dim sentFuncion As New Funcion.Funcion
    Dim cmd As SqlCommand
    Dim ds As DataSet
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim cnn As SqlConnection
    ''' <summary>
    ''' Holds the transaction of the most recent write call and is replaced by each later write.
    ''' </summary>
    Dim myTrans As SqlTransaction
    Dim CodVentasConfig As String


    ''' <summary>
    ''' Returns True only after the insert commits; text flags travel as parameters and numeric
    ''' values are written into the SQL text.
    ''' </summary>
    Public Function Insertar(ByVal vencimiento_de_Factura As Long, ByVal Porciento_de_Descuento As Long, ByVal Control_de_Limite As String, ByVal modifica_precio As String, ByVal stock_negativo As String, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim cmd1 As SqlCommand = cnn.CreateCommand
        ' BeginTransaction needs an open connection, so ser.Abrir must return one already opened.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarVentasConfig")
        cmd1.Connection = cnn
        cmd1.Transaction = myTrans

        ' The new code is the current maximum plus one: a highest CodConfig of 7 gives 8.
        Dim CodigoVentasConfig As Long = sentFuncion.Maximo("CodConfig", "VentasConfig") + 1
        ' A value of "1" turns limit control on; non-numeric text makes CDbl raise an exception to
        ' the caller, because this runs before the Try.
        If CDbl(Control_de_Limite) = 1 Then
            'el valor de Control_Sistema es true 'entonces establecera prioridad para que no
            'hpaya dos o mas con el mismo valor
            If sentFuncion.ExistePrioridad("VentasConfig", "CODCONFIG", Codigo_De_Empresa, "CODEMPRESA", "Controllimite") Then
                ' Receives cmd1, which already carries the insert's transaction.
                sentFuncion.EstablerPrioridad("VentasConfig", Codigo_De_Usuario, CInt(Codigo_De_Empresa), "CODUSUARIO", "FECGRA", "CODEMPRESA", "Controllimite", cmd1)
            End If
        End If
        'armando la sentenca sql
        Try
            sql = ""
            ' FecGra is stamped by the server with GETDATE.
            sql = "INSERT INTO VentasConfig(CodUsuario, CodEmpresa, CodConfig, VencimientoFactura, PorcientoDescuento, Controllimite, Modificaprecio, StockNegativo, FecGra) VALUES (" & Codigo_De_Usuario & ", " & Codigo_De_Empresa & ", " & CodigoVentasConfig & ", " & vencimiento_de_Factura & ", " & Porciento_de_Descuento & ", @ControlLimite, @ModificaPrecio, @StockNegativo, GETDATE())"
            cmd1.CommandText = sql
            cmd1.Parameters.AddWithValue("@ControlLimite", Control_de_Limite)
            cmd1.Parameters.AddWithValue("@ModificaPrecio", modifica_precio)
            cmd1.Parameters.AddWithValue("@StockNegativo", stock_negativo)
            cmd1.ExecuteNonQuery()
            'Commit
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' The rollback names the same transaction that was begun above.
            Try
                ' Attempt to roll back the transaction.
                myTrans.Rollback("InsertarVentasConfig")
            Catch exx As SqlException
                ' A failed rollback also ends in False, whether or not the transaction still has a
                ' connection.
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs on success and failure alike, so the connection is closed in every case.
            cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Matches on the code alone, so rows with that code are removed for every company; True is
    ''' returned even when no row matched.
    ''' </summary>
    Public Function Eliminar(ByVal Codigo_De_VentasConfig As String) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim cmd1 As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarVentasConfig")
        cmd1.Connection = cnn
        cmd1.Transaction = myTrans

        Try

            sql = ""
            sql = "DELETE FROM VentasConfig WHERE CODConfig = @CodConfig "
            cmd1.CommandText = sql
            cmd1.Parameters.AddWithValue("@CodConfig", Codigo_De_VentasConfig)
            cmd1.ExecuteNonQuery()

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                ' Attempt to roll back the transaction.
                myTrans.Rollback("EliminarVentasConfig")
            Catch exx As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Changes only the row matching both code and company, and stamps the user and the current
    ''' server date; zero matched rows still return True.
    ''' </summary>
    Public Function Modificar(ByVal Codigo_de_VentasConfig As Long, ByVal Vencimiento_de_Factura As Long, ByVal Porciento_de_Descuento As Long, ByVal Control_de_Limite As String, ByVal modifica_precio As String, ByVal stock_negativo As String, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim cmd1 As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarVentasConfig")
        cmd1.Connection = cnn
        cmd1.Transaction = myTrans

        Try
            sql = ""
            ' The code is quoted as text here, while Insertar writes it unquoted.
            sql = "UPDATE VentasConfig SET VencimientoFactura = " & Vencimiento_de_Factura & ", PorcientoDescuento = " & Porciento_de_Descuento & ", Controllimite = @ControlLimite, " & "Modificaprecio = @ModificaPrecio, stocknegativo = @StockNegativo, CODUSUARIO = " & Codigo_De_Usuario & ", FECGRA = GETDATE () WHERE CODConfig = '" & Codigo_de_VentasConfig & "' and CodEmpresa = " & Codigo_De_Empresa & " "
            cmd1.CommandText = sql
            cmd1.Parameters.AddWithValue("@ControlLimite", Control_de_Limite)
            cmd1.Parameters.AddWithValue("@ModificaPrecio", modifica_precio)
            cmd1.Parameters.AddWithValue("@StockNegativo", stock_negativo)
            cmd1.ExecuteNonQuery()

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                ' Attempt to roll back the transaction.
                myTrans.Rollback("ModificarVentasConfig")
            Catch exx As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns one table listing the company's configuration codes in order, trimmed of trailing
    ''' spaces.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir()

        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(CodConfig) AS CodConfig FROM VentasConfig WHERE CodEmpresa = " & Codigo_De_Empresa & " ORDER BY CodConfig"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        cnn.Close()
        Return ds
    End Function

    ''' <summary>
    ''' Returns one table with five columns for the given code and company; every column except
    ''' PorcientoDescuento is trimmed.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal Codigo_De_VentasConfig As String, ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir()

        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(VencimientoFactura) as VencimientoFactura, (PorcientoDescuento) as PorcientoDescuento, RTRIM(Controllimite) as controllimite , RTRIM(Modificaprecio) as Modificaprecio, RTRIM(Stocknegativo) as stocknegativo FROM VentasConfig WHERE CodConfig = @CodConfig AND CodEmpresa = " & Codigo_De_Empresa & "  "
        da = New SqlDataAdapter(sql, cnn)
        ' Only the code is sent as a parameter; the company number is part of the SQL text.
        da.SelectCommand.Parameters.AddWithValue("@CodConfig", Codigo_De_VentasConfig)
        ds = New DataSet
        da.Fill(ds)
        cnn.Close()
        Return ds
    End Function
End Class
