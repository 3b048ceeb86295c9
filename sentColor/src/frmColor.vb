' Adds, changes, deletes and reads color records in a Color table, where each record is identified
' by a color number and a company code. Each write method opens a connection through ser.Abrir and
' runs one command inside a named ReadCommitted transaction. It commits and returns True, or rolls
' back and returns False on any exception, and then closes the connection through ser.Cerrar. The
' two read methods fill a new DataSet without a transaction. The connection, transaction, SQL
' text, adapter and DataSet are kept in fields that each call overwrites.
Imports System.Data.SqlClient
Public Class frmColor
	Dim sql As String
	Dim ser As New BD.ABD
	Dim sentFuncion As New Funcion.Funcion
	Private cmd As SqlClient.SqlCommand
	Private ds As DataSet
	Private dr As SqlClient.SqlDataReader
	Private da As SqlClient.SqlDataAdapter
	Dim cnn As SqlConnection
	Dim myTrans As SqlTransaction
	Dim CodColor As String

	Public Function Insertar(ByVal Codigo_Del_Color As String, ByVal Descripcion_Del_Color As String, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Boolean
		cnn = New SqlConnection
		cnn = ser.Abrir
		Dim myCommand As SqlCommand = cnn.CreateCommand
		' The transaction name must match the name passed to Rollback in the Catch block.
		myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarColor")
		myCommand.Connection = cnn
		myCommand.Transaction = myTrans
		Try
			sql = ""
			' User and company codes are Long values concatenated into the text, while the two
			' text values go in as parameters, and FecGra takes the server's current date.
			sql = "INSERT INTO Color(CodUsuario, CodEmpresa, NumColor, DesColor, FecGra) " & _
			"VALUES (" & Codigo_De_Usuario & ", " & Codigo_De_Empresa & ", " & _
			"@NumColor, @DesColor, GETDATE())"
			myCommand.CommandText = sql
			' If(x, "") sends an empty string when the argument is Nothing.
			myCommand.Parameters.AddWithValue("@NumColor", If(Codigo_Del_Color, ""))
			myCommand.Parameters.AddWithValue("@DesColor", If(Descripcion_Del_Color, ""))
			myCommand.ExecuteNonQuery()
			myTrans.Commit()
			Return True
		Catch e As Exception
			' If the rollback itself throws a SqlException, the method still returns False by
			' either path.
			Try
				myTrans.Rollback("InsertarColor")
			Catch ex As SqlException
				If Not myTrans.Connection Is Nothing Then
					Return False
				End If
			End Try
			Return False
		Finally
			' Finally runs even after Return, so the connection is closed on success and on
			' failure.
			ser.Cerrar(cnn)
		End Try
	End Function
	Public Function Eliminar(ByVal Codigo_Del_Color As String, ByVal Codigo_De_Empresa As Long) As Boolean
		cnn = New SqlConnection
		cnn = ser.Abrir
		Dim myCommand As SqlCommand = cnn.CreateCommand
		myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarColor")
		myCommand.Connection = cnn
		myCommand.Transaction = myTrans
		Try
			sql = ""
			' Only rows of the given company are removed, and a delete that matches no row still
			' commits and returns True.
			sql = "DELETE FROM COLOR WHERE NUMCOLOR = @NumColor and CodEmpresa = @CodEmpresa"
			myCommand.CommandText = sql
			myCommand.Parameters.AddWithValue("@NumColor", If(Codigo_Del_Color, ""))
			myCommand.Parameters.AddWithValue("@CodEmpresa", Codigo_De_Empresa)
			myCommand.ExecuteNonQuery()
			myTrans.Commit()
			Return True
		Catch e As Exception
			Try
				myTrans.Rollback("EliminarColor")
			Catch ex As SqlException
				If Not myTrans.Connection Is Nothing Then
					Return False
				End If
			End Try
			Return False
		Finally
			ser.Cerrar(cnn)
		End Try

	End Function
	Public Function Modificar(ByVal Num_del_Color As String, ByVal Descripcion_Del_Color As String, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Boolean
		cnn = New SqlConnection
		cnn = ser.Abrir
		Dim myCommand As SqlCommand = cnn.CreateCommand
		myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarColor")
		myCommand.Connection = cnn
		myCommand.Transaction = myTrans
		Try
			sql = ""
			' This stamps the updating user and the current date on every row that matches both
			' the number and the company.
			sql = "UPDATE Color SET DesColor = @DesColor, " & _
			"CODUSUARIO = " & Codigo_De_Usuario & ", FECGRA = GETDATE () " & _
			"WHERE NUMCOLOR = @NumColor" & _
			" and CodEmpresa = " & Codigo_De_Empresa & " "
			myCommand.CommandText = sql
			myCommand.Parameters.AddWithValue("@DesColor", If(Descripcion_Del_Color, ""))
			myCommand.Parameters.AddWithValue("@NumColor", If(Num_del_Color, ""))
			myCommand.ExecuteNonQuery()
			myTrans.Commit()
			Return True
		Catch e As Exception
			Try
				myTrans.Rollback("ModificarColor")
			Catch ex As SqlException
				If Not myTrans.Connection Is Nothing Then
					Return False
				End If
			End Try
			Return False
		Finally
			ser.Cerrar(cnn)
		End Try

	End Function
	Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet
		cnn = New SqlConnection
		cnn = ser.Abrir
		da = New SqlDataAdapter
		sql = ""
		' RTRIM strips trailing blanks, so a stored 'R1  ' comes back as 'R1'.
		sql = "SELECT RTRIM(NUMCOLOR) AS NUMCOLOR FROM Color " & _
		"WHERE CodEmpresa = " & Codigo_De_Empresa & " " & _
		"ORDER BY NUMCOLOR"
		da = New SqlDataAdapter(sql, cnn)
		ds = New DataSet
		' The rows land in the DataSet's first table, and an unknown company yields that table
		' with zero rows.
		da.Fill(ds)
		ser.Cerrar(cnn)
		Return ds
	End Function
	Public Function DsRecorrerDescripcion(ByVal Codigo_De_Color As String, ByVal Codigo_De_Empresa As Long) As DataSet
		cnn = New SqlConnection
		cnn = ser.Abrir
		da = New SqlDataAdapter
		sql = ""
		' Gives the trimmed description for one color of one company, or an empty table when there
		' is no match.
		sql = "SELECT RTRIM(DesColor) as DesColor " & _
		"FROM Color WHERE NUMCOLOR = @NumColor" & _
		" AND CodEmpresa = " & Codigo_De_Empresa & " " & _
		" "
		da = New SqlDataAdapter(sql, cnn)
		da.SelectCommand.Parameters.AddWithValue("@NumColor", If(Codigo_De_Color, ""))
		ds = New DataSet
		da.Fill(ds)
		ser.Cerrar(cnn)
		Return ds
	End Function

End Class
