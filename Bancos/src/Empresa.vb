Imports System.Data.SqlClient

''' <summary>
''' "Empresa": the companies (EMPRESA), browsed one at a time as TipoCuenta browses its types, in
''' the order of Funcion.Empresa (by trade name). No data class keeps this table, so its SQL is
''' here, with parameters.
''' </summary>
Public Class Empresa
    ''' <summary>
    ''' The boxes of TextBox2 to TextBox10, in the order of the columns they show.
    ''' </summary>
    Private Function Cajas() As TextBox()
        ' A new array on each call; its nine boxes pair index by index with the nine names in
        ' columnas, which AsignarDataBindsBuscar and AsignarParametros both rely on.
        Return New TextBox() {TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10}
    End Function
    ''' <summary>
    ''' Each name serves twice: as a column of the row read by DsRecorrerDescripcion and, prefixed
    ''' with "@", as a parameter of the insert and update. Adding a column needs a box at the same
    ''' index in Cajas.
    ''' </summary>
    Private ReadOnly columnas() As String = {"NOMFANTASIA", "DESEMPRESA", "NOMCONTRIBUYENTE", "RUCCONTRIBUYENTE", "NOMREPRESENTANTE", "RUCREPRESENTANTE", "DIRECCION", "TELEFONO", "EMAIL"}

    Protected Overrides Function Recorrer() As DataSet
        Return sentFuncion.Empresa()
    End Function
    Protected Overrides Sub Limpiar()
        TextBox1.Text = ""
        For Each caja As TextBox In Cajas()
            caja.Text = ""
        Next
        ' The code is given by Grabar, never typed.
        TextBox1.ReadOnly = True
        ' Because TextBox1 is read-only, tabbing starts at the name box.
        TextBox2.TabIndex = 1
    End Sub
    Protected Overrides Sub texto()
        MyBase.texto()
        Label1.Text = "Código"
        Label2.Text = "Nombre de Fantasía"
        Label3.Text = "Descripción"
        Label4.Text = "Contribuyente"
        Label5.Text = "RUC"
        Label6.Text = "Representante"
        Label7.Text = "RUC Representante"
        Label8.Text = "Dirección"
        Label9.Text = "Teléfono"
        Label10.Text = "E-mail"
    End Sub
    Protected Overrides Sub Buscar()
        ' The chosen code comes back in Campo_clave_tablas. When it is 0, the company on screen
        ' stays as it is.
        Buscar_Tabla("EMPRESA", "NOMFANTASIA", "CODEMPRESA", "CODEMPRESA", "Buscar Empresa", "CODEMPRESA IS NOT NULL OR CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub

    Protected Overrides Sub Nuevo()
        MyBase.Nuevo()
        TextBox2.Focus()
    End Sub
    Protected Overrides Sub Modificar()
        MyBase.Modificar()
        TextBox2.Focus()
    End Sub
    ''' <summary>
    ''' As in TipoCuenta, the caption of cmdGrabar tells an insert ("&amp;Grabar") from a
    ''' modification ("&amp;Grabar Mod."). A new company takes the next code after the highest.
    ''' </summary>
    Protected Overrides Sub Grabar()
        ' Only the name is required. Other boxes may be blank and are saved as empty strings.
        If TextBox2.Text.Trim.Length = 0 Then
            Mensaje("El Nombre no puede quedar en blanco")
            TextBox2.Focus()
            Exit Sub
        End If
        Dim codigo As Long
        If cmdGrabar.Text = "&Grabar" Then
            codigo = Insertar()
            If codigo <> 0 Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("Registro no se guardado correctamente")
            End If
        Else
            ' The update targets the company whose code is shown in the read-only TextBox1.
            codigo = CLng(Val(TextBox1.Text))
            If Modificar(codigo) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If
        ' Both branches return the form to browsing with the insert caption restored, whether or
        ' not the save worked.
        HabilitarBotones()
        cmdNuevo.Focus()
        cmdGrabar.Text = "&Grabar"
        CargarDatos = True
        VerificarDatos()
        ' After a failed insert codigo is 0, so the boxes keep what was typed instead of being
        ' reloaded.
        If codigo <> 0 Then AsignarDataBindsBuscar(codigo)
    End Sub
    Protected Overrides Sub Eliminar()
        ' Val of an empty or non-numeric code is 0, so nothing is offered for deletion until a
        ' company is shown.
        If Val(TextBox1.Text) <> 0 Then ConfirmarEliminar("Esta seguro de eliminar la Empresa " & TextBox2.Text & "?")
    End Sub

    ''' <summary>
    ''' Shows the company of the current row of ds (its CODIGO, as Funcion.Empresa names it).
    ''' </summary>
    Protected Overrides Sub AsignarDataBinds(ByVal ds As DataSet)
        TextBox1.DataBindings.Clear()
        ' Adding the binding pushes the current row's CODIGO into TextBox1. Clearing it at once
        ' keeps later typing from writing back into ds, and that code then loads the full row.
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODIGO"))
        TextBox1.DataBindings.Clear()
        AsignarDataBindsBuscar(CLng(Val(TextBox1.Text)))
    End Sub
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        ' The previous detail set is released before it is replaced.
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = DsRecorrerDescripcion(parametro_busqueda)
        Dim cajas() As TextBox = Me.Cajas()
        ' With no row, for example code 0 or a company already deleted, every box keeps its
        ' previous text.
        If DsMover.Tables("Table").Rows.Count = 0 Then Exit Sub
        Dim fila As DataRow = DsMover.Tables("Table").Rows(0)
        TextBox1.Text = fila.Item("CODEMPRESA").ToString
        For i As Integer = 0 To cajas.Length - 1
            ' A NULL column gives "" through ToString, so the box is emptied.
            cajas(i).Text = fila.Item(columnas(i)).ToString
        Next
    End Sub

    Private Function DsRecorrerDescripcion(ByVal codigo_empresa As Long) As DataSet
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        ' RTRIM drops trailing spaces, so the boxes show the values without padding.
        Dim sql As String = "SELECT CODEMPRESA, RTRIM(NOMFANTASIA) AS NOMFANTASIA, RTRIM(DESEMPRESA) AS DESEMPRESA, " &
                            "RTRIM(NOMCONTRIBUYENTE) AS NOMCONTRIBUYENTE, RTRIM(RUCCONTRIBUYENTE) AS RUCCONTRIBUYENTE, " &
                            "RTRIM(NOMREPRESENTANTE) AS NOMREPRESENTANTE, RTRIM(RUCREPRESENTANTE) AS RUCREPRESENTANTE, " &
                            "RTRIM(DIRECCION) AS DIRECCION, RTRIM(TELEFONO) AS TELEFONO, RTRIM(EMAIL) AS EMAIL " &
                            "FROM EMPRESA WHERE CODEMPRESA = @CODEMPRESA"
        Dim da As New SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@CODEMPRESA", codigo_empresa)
        Dim ds As New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' The boxes' values as the parameters @NOMFANTASIA ... @EMAIL of cmd.
    ''' </summary>
    Private Sub AsignarParametros(ByVal cmd As SqlCommand)
        Dim cajas() As TextBox = Me.Cajas()
        For i As Integer = 0 To cajas.Length - 1
            cmd.Parameters.AddWithValue("@" & columnas(i), cajas(i).Text.Trim)
        Next
    End Sub
    ''' <summary>
    ''' Inserts the company under the next code; gives that code, or 0 when it could not.
    ''' </summary>
    Private Function Insertar() As Long
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Try
            ' The next code is one past the highest: with 7 as the highest, the new company gets
            ' 8.
            Dim codigo As Long = sentFuncion.Maximo("CODEMPRESA", "EMPRESA") + 1
            Dim cmd As New SqlCommand("INSERT INTO EMPRESA (CODEMPRESA, NOMFANTASIA, DESEMPRESA, NOMCONTRIBUYENTE, RUCCONTRIBUYENTE, NOMREPRESENTANTE, RUCREPRESENTANTE, DIRECCION, TELEFONO, EMAIL) " &
                                      "VALUES (@CODEMPRESA, @NOMFANTASIA, @DESEMPRESA, @NOMCONTRIBUYENTE, @RUCCONTRIBUYENTE, @NOMREPRESENTANTE, @RUCREPRESENTANTE, @DIRECCION, @TELEFONO, @EMAIL)", cnn)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codigo)
            ' SqlClient matches parameters by name, so adding the nine box values after
            ' @CODEMPRESA does not affect the statement.
            AsignarParametros(cmd)
            cmd.ExecuteNonQuery()
            Return codigo
        Catch ex As Exception
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    Private Overloads Function Modificar(ByVal codigo_empresa As Long) As Boolean
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Try
            Dim cmd As New SqlCommand("UPDATE EMPRESA SET NOMFANTASIA = @NOMFANTASIA, DESEMPRESA = @DESEMPRESA, NOMCONTRIBUYENTE = @NOMCONTRIBUYENTE, " &
                                      "RUCCONTRIBUYENTE = @RUCCONTRIBUYENTE, NOMREPRESENTANTE = @NOMREPRESENTANTE, RUCREPRESENTANTE = @RUCREPRESENTANTE, " &
                                      "DIRECCION = @DIRECCION, TELEFONO = @TELEFONO, EMAIL = @EMAIL WHERE CODEMPRESA = @CODEMPRESA", cnn)
            AsignarParametros(cmd)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codigo_empresa)
            ' No row with that code gives False, the same as an error.
            Return cmd.ExecuteNonQuery() > 0
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    Protected Overrides Function Borrar() As Boolean
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Try
            Dim cmd As New SqlCommand("DELETE FROM EMPRESA WHERE CODEMPRESA = @CODEMPRESA", cnn)
            ' CLng throws on a non-numeric code. That exception is caught below and gives False.
            cmd.Parameters.AddWithValue("@CODEMPRESA", CLng(TextBox1.Text))
            Return cmd.ExecuteNonQuery() > 0
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

End Class
