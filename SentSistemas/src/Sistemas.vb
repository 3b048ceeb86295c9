' Maintains rows of the SISTEMAS table: inserting, deleting and updating them, and reading codes
' or trimmed number and description pairs. Every method gets its connection from ser.Abrir, keeps
' it in the shared cnn field, and hands it to ser.Cerrar when done. The sql, ds and da fields are
' also shared, so each call on one instance overwrites them. The three writing methods follow one
' pattern: a named ReadCommitted transaction is bound to the command, a commit returns True, and
' any exception rolls back to that name and returns False. Codes are concatenated into the SQL
' text, while the number and description strings are sent as parameters.
Imports BD
Imports System.DATA.SQLCLIENT


Public Class Sistemas

#Region "Variables Privadas "

    Private sql As String
    Private ser As New ABD
    Private sentFuncion As New Funcion.Funcion
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction
    ''' <summary>
    ''' Key computed inside Insertar and concatenated into its INSERT text.
    ''' </summary>
    Private CodSistemas As Long

#End Region

#Region "Función Insertar"

    Public Function Insertar(ByVal NUMSISTEMAS As String, ByVal DESSISTEMAS As String, ByVal CodUSU As Long, ByVal CodEmpresa As Long) As Boolean


        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim Comm As SqlCommand

        Comm = cnn.CreateCommand()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarSistemas")
        ' Assign transaction object for a pending local transaction
        
        Comm.Connection = cnn
        ' ADO.NET throws when a command runs on a connection with a pending local transaction
        ' unless the command is enlisted in that transaction.
        Comm.Transaction = myTrans


        ' The new key is the value Maximo returns for CODSISTEMAS in SISTEMAS plus one, so a
        ' returned 41 gives the new row code 42.
        CodSistemas = sentFuncion.Maximo("CODSISTEMAS", "SISTEMAS") + 1

        Try
            sql = ""
            sql = "INSERT INTO SISTEMAS(CODSISTEMAS, CODUSUARIO, CODEMPRESA, NUMSISTEMAS, DESSISTEMAS, FECGRA)" & _
            " VALUES ( " & CodSistemas & ", " & CodUSU & ",  " & CodEmpresa & ", @NUMSISTEMAS, @DESSISTEMAS, GETDATE())"
            Comm.CommandText = sql
            ' Nothing becomes an empty string, so the parameter always carries a value and the
            ' column receives an empty string rather than NULL from it.
            Comm.Parameters.AddWithValue("@NUMSISTEMAS", If(NUMSISTEMAS, String.Empty))
            Comm.Parameters.AddWithValue("@DESSISTEMAS", If(DESSISTEMAS, String.Empty))
            Comm.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                ' Rolls back using the name given to BeginTransaction. A SqlException raised by
                ' the rollback itself is swallowed, and both of its branches end in False, like
                ' the path below.
                myTrans.Rollback("InsertarSistemas")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try

            Return False
        Finally
            ' Runs after either Return as well, so every path that enters the Try hands the
            ' connection to Cerrar.
            ser.Cerrar(cnn)
        End Try
    End Function
#End Region

#Region "Función Eliminar"


    Public Function Eliminar(ByVal codSistemas As Long) As Boolean


        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim Comm As SqlCommand

        Comm = cnn.CreateCommand()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarSistemas")
        ' Assign transaction object for a pending local transaction

        Comm.Connection = cnn
        Comm.Transaction = myTrans



        Try
            sql = ""
            ' Returns True even when no row has this code, because the affected-row count from
            ' ExecuteNonQuery is not checked.
            sql = "DELETE FROM Sistemas WHERE codsistemas = " & codSistemas & ""
            Comm.CommandText = sql
            Comm.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarSistemas")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False ' ha ocurrido un Error 
                End If
            End Try

            Return False ' ha ocurrido un Error 
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

#End Region

#Region "Función Modificar"

    Public Function Modificar(ByVal NUMSISTEMAS As String, ByVal DESSISTEMAS As String, ByVal CodUSU As Long, ByVal Codigo_De_Empresa As Long) As Boolean


        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim Comm As SqlCommand

        Comm = cnn.CreateCommand()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarSistemas")
        ' Assign transaction object for a pending local transaction

        Comm.Connection = cnn
        Comm.Transaction = myTrans


        Try
            sql = ""
            ' Rows are matched by NUMSISTEMAS within the company, not by CODSISTEMAS, so every
            ' matching row gets the new description, user and timestamp. Zero matches still commit
            ' and return True.
            sql = "UPDATE SISTEMAS SET DESSISTEMAS = @DESSISTEMAS, CODUSUARIO = " & CodUSU & ", FECGRA = GETDATE () WHERE " & _
            "NUMSISTEMAS = @NUMSISTEMAS AND CODEMPRESA = " & Codigo_De_Empresa & " "
            Comm.CommandText = sql
            Comm.Parameters.AddWithValue("@DESSISTEMAS", If(DESSISTEMAS, String.Empty))
            Comm.Parameters.AddWithValue("@NUMSISTEMAS", If(NUMSISTEMAS, String.Empty))
            Comm.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarSistemas")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try

            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

#End Region

#Region "Función Recorre Codigo"
    ''' <summary>
    ''' Función devuelve los codigos de sistema de la empresa
    ''' </summary>
    ''' <returns>DataSet con los CODSISTEMAS</returns>
    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet

        cnn = New SqlConnection
        cnn = ser.Abrir()
        da = New SqlDataAdapter

        sql = ""
        ' Ordered by NUMSISTEMAS even though only CODSISTEMAS is selected, so callers walk the
        ' codes in number order. The rows land in the DataSet's first table.
        sql = "SELECT CODSISTEMAS FROM SISTEMAS WHERE CODEMPRESA = " & Codigo_De_Empresa & " ORDER BY NUMSISTEMAS"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds ' Retorno el Conjunto de Datos
    End Function

#End Region

#Region "Función Recorre Descripcion"

    Public Function DsRecorrerDescripcion(ByVal Codigo_De_Sistemas As Long, ByVal CODEMPRESA As Long) As DataSet

        cnn = New SqlConnection
        cnn = ser.Abrir()
        da = New SqlDataAdapter

        sql = ""
        ' RTRIM drops trailing blanks, so a stored 'AB  ' comes back as 'AB'.
        sql = "SELECT RTRIM(S.NUMSISTEMAS) AS NUMSISTEMAS, RTRIM(S.DESSISTEMAS) AS DESSISTEMAS " & _
        " FROM SISTEMAS S WHERE  S.CODSISTEMAS = " & Codigo_De_Sistemas & " "

        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds ' Retorno el Conjunto de Datos
    End Function

#End Region

End Class
