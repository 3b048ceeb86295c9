' Builds report datasets for several catalogs and for a fixed-asset revaluation worksheet. Each
' public function loads the table layout from the XML file at Direccion, opens a connection
' through ser.Abrir, runs one SELECT and copies every result row into the generic Campo and Numero
' columns of the Detalle table. It then adds one Cabecera row holding the company description and
' the number of rows it added. The reader and connection are closed in nested Finally blocks
' before the filled DataSet is returned. The query text, connection, command and reader live in
' shared instance fields that each call overwrites, so calls on one instance must not overlap.
Imports Funcion
Imports BD
Imports sentAdecuacion
Imports System.Data.SqlClient

Partial Public Class Informes

    ''' <summary>
    ''' Holds the SQL of the report being built; every report method resets and rebuilds it before
    ''' creating its command.
    ''' </summary>
    Private sql As String
    ''' <summary>
    ''' Reader for the current report's query; each method assigns it from ExecuteReader and closes
    ''' it in its inner Finally.
    ''' </summary>
    Private dar As SqlDataReader
    Private dar2 As SqlDataReader
    Private dar3 As SqlDataReader

    ''' <summary>
    ''' Opens connections through Abrir and closes them through Cerrar; each report method pairs one
    ''' Abrir with the Cerrar calls in its Finally blocks.
    ''' </summary>
    Private ser As BD.ABD = New BD.ABD

    ''' <summary>
    ''' Replaced in each report method by the connection ser.Abrir returns, so the instance created
    ''' here is not the one queried.
    ''' </summary>
    Private cnn As New SqlConnection
    Private cnn2 As New SqlConnection
    Private cnn3 As New SqlConnection

    ''' <summary>
    ''' Rebuilt for each report from the current sql and cnn.
    ''' </summary>
    Private cmd As SqlCommand
    Private cmd2 As SqlCommand
    Private cmd3 As SqlCommand

    Private ds As DataSet = New DataSet
    Private dr As SqlDataReader

    Private sentFuncion As Funcion.Cadenas = New Funcion.Cadenas
    Dim sentAdecuacion As sentAdecuacion.Adecuacion = New sentAdecuacion.Adecuacion
    Private OrdenCuenta As String
    Private Orden As Long
    Private detalle As New DataTable
    Private Acumular As New DataTable

    ''' <summary>
    ''' Lists every Adecuacion row of company EmpCodigo. The trimmed description goes to Campo1 and
    ''' ColAdecuacion to Campo2 of Detalle, and Cabecera receives EmpDescripcion and the row count.
    ''' The branch arguments do not enter the query.
    ''' </summary>
    Public Function InfModeloInformes(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                ByVal SucCodigo As Long, ByVal SucDescripcion As String) As DataSet

        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        ' The XML must define tables named Detalle and Cabecera with the columns filled below; for
        ' a missing table ds.Tables returns Nothing and NewRow throws. Rows already present in the
        ' file stay, and the new ones are appended after them.
        ds.ReadXml(Direccion)
        ' Abrir runs before the Try blocks, so if opening fails the exception leaves the method
        ' with no Finally to run.
        cnn = ser.Abrir()
        sql = ""

        ' EmpCodigo is a Long written into the text as a number, so a code of 5 produces WHERE
        ' CodEmpresa = 5.
        sql = " SELECT CodAdecuacion, " &
              "        RTRIM(DesAdecuacion) AS DesAdecuacion, " &
              "        ColAdecuacion " &
              " FROM Adecuacion " &
              " WHERE CodEmpresa = " & EmpCodigo & ""

        Try

            cmd = New SqlCommand(sql, cnn)
            ' The open reader keeps the connection busy until the inner Finally closes it.
            dar = cmd.ExecuteReader()
            ' Errors while reading or filling rows are passed on to the caller once the reader and
            ' the connection are closed.
            Try
                ' Counts only the rows added in this call. An empty result leaves it at 0, and the
                ' Cabecera row is still written.
                Dim Contador As Long = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("DesAdecuacion")
                    dr.Item("Campo2") = dar("ColAdecuacion")

                    ds.Tables("Detalle").Rows.Add(dr)
                    Contador = Contador + 1

                End While

                ' One Cabecera row is added after the loop, so Numero1 equals the number of
                ' Detalle rows this call added.
                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion


                dr.Item("Numero1") = Contador

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                ' The reader is closed before Cerrar is asked to release the connection it reads
                ' from; both steps run whether filling succeeded or threw.
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ' If New SqlCommand or ExecuteReader throws, the inner Try was never entered, so this
            ' check is the only step that closes the connection in that case. Cerrar is called
            ' only when the state is not Closed.
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfModeloInformes = ds
    End Function

    ''' <summary>
    ''' Lists the DetAdecuacion lines of one adecuacion, selected by Codigo_De_Adecuacion alone. The
    ''' company code does not enter the query, and EmpDescripcion only fills the Cabecera row.
    ''' </summary>
    Public Function InfFormulas(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Codigo_De_Adecuacion As Long) As DataSet

        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        ' The code is a Long written into the text, so Codigo_De_Adecuacion = 12 produces WHERE
        ' CodAdecuacion = 12. A code with no lines gives an empty Detalle and a count of 0.
        sql = " SELECT  RTRIM(d.Descripcion) AS Descripcion, " &
              " RTRIM(d.Simbolo) AS Simbolo, " &
              " d.ColAdecuacion " &
              " FROM DetAdecuacion d " &
              " WHERE CodAdecuacion = " & Codigo_De_Adecuacion & ""

        Try

            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader()
            Try
                Dim Contador As Long = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("Descripcion")
                    ' Campo2 receives ColAdecuacion, a column of the same name as the one
                    ' InfModeloInformes puts in Campo2 for the Adecuacion rows.
                    dr.Item("Campo2") = dar("ColAdecuacion")

                    ds.Tables("Detalle").Rows.Add(dr)
                    Contador = Contador + 1

                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion


                dr.Item("Numero1") = Contador

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ' Same closing pattern as InfModeloInformes: this check closes the connection when the
            ' command could not be created or executed.
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfFormulas = ds
    End Function
    ''' <summary>
    ''' Lists the colors of company EmpCodigo with their FECGRA value and the name of the user who
    ''' recorded them. When MENU is 1 the list is restricted to a range of color numbers.
    ''' </summary>
    Public Function InfColor(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal MENU As Long = 0) As DataSet

        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        ' FROM COLOR C, USUARIO U with C.CODUSUARIO = U.CODUSUARIO is an inner join, so a color
        ' whose CODUSUARIO has no USUARIO row is left out of the report.
        sql = " SELECT  RTRIM(C.NUMCOLOR) AS NUMCOLOR, " &
              " RTRIM(C.DESCOLOR) AS DESCOLOR, " &
              " RTRIM(C.FECGRA) AS FECGRA, " &
              " RTRIM(U.DESUSUARIO) AS DESUSUARIO  " &
              " FROM  COLOR C," &
              "USUARIO U" &
              " WHERE C.CODEMPRESA = " & EmpCodigo &
              " AND C.CODUSUARIO = U.CODUSUARIO "

        ' Only MENU = 1 adds the range, and the >= and <= tests make both bounds inclusive. With
        ' any other MENU value the two bounds are ignored and every color of the company is
        ' listed.
        If MENU = 1 Then
            sql += " AND C.NUMCOLOR >= @desdecodigo AND C.NUMCOLOR <= @hastacodigo"
        End If

        Try

            cmd = New SqlCommand(sql, cnn)
            ' The parameters are added under the same MENU test that wrote @desdecodigo and
            ' @hastacodigo into sql. A query that names them without bound values fails as an
            ' undeclared variable.
            If MENU = 1 Then
                cmd.Parameters.AddWithValue("@desdecodigo", desdecodigo)
                cmd.Parameters.AddWithValue("@hastacodigo", hastacodigo)
            End If
            dar = cmd.ExecuteReader()
            Try
                Dim Numero As Long = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("NUMCOLOR")
                    dr.Item("Campo2") = dar("DESCOLOR")
                    ' RTRIM returns character data, so Campo3 receives FECGRA as text rather than
                    ' as a date value.
                    dr.Item("Campo3") = dar("FECGRA")
                    dr.Item("Campo4") = dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    Numero = Numero + 1
                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion

                ' Numero counts the Detalle rows added, as Contador does in the other reports.
                dr.Item("Numero1") = Numero

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfColor = ds
    End Function

    ''' <summary>
    ''' Lists the Talle rows of company EmpCodigo in the same shape as InfColor but without a range
    ''' filter. Number, description, FECGRA as text and the recording user's name go to Campo1
    ''' through Campo4.
    ''' </summary>
    Public Function InfTalle(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                    ByVal SucCodigo As Long, ByVal SucDescripcion As String) As DataSet

        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        ' The comma join with USUARIO on CODUSUARIO leaves out any Talle row whose user is missing
        ' from USUARIO. EmpCodigo is written into the text as a number.
        sql = " SELECT  RTRIM(C.NUMTalle) AS NUMTalle, " &
              " RTRIM(C.DESTalle) AS DESTalle, " &
              " RTRIM(C.FECGRA) AS FECGRA, " &
              " RTRIM(U.DESUSUARIO) AS DESUSUARIO  " &
              " FROM  Talle C," &
              "USUARIO U" &
              " WHERE C.CODEMPRESA = " & EmpCodigo &
              " AND C.CODUSUARIO = U.CODUSUARIO "

        Try

            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader()
            Try
                Dim Numero As Long = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("NUMTalle")
                    dr.Item("Campo2") = dar("DESTalle")
                    dr.Item("Campo3") = dar("FECGRA")
                    dr.Item("Campo4") = dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    Numero = Numero + 1
                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion

                dr.Item("Numero1") = Numero

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfTalle = ds
    End Function

    ''' <summary>
    ''' Lists the Responsable rows of company EmpCodigo. It is built exactly like InfTalle, but on
    ''' the Responsable table and its NUMResponsable and DESResponsable columns.
    ''' </summary>
    Public Function InfResponsable(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                   ByVal SucCodigo As Long, ByVal SucDescripcion As String) As DataSet

        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        ' As in the other catalog reports, only rows with a matching USUARIO row are returned.
        sql = " SELECT  RTRIM(C.NUMResponsable) AS NUMResponsable, " &
              " RTRIM(C.DESResponsable) AS DESResponsable, " &
              " RTRIM(C.FECGRA) AS FECGRA, " &
              " RTRIM(U.DESUSUARIO) AS DESUSUARIO  " &
              " FROM  Responsable C," &
              "USUARIO U" &
              " WHERE C.CODEMPRESA = " & EmpCodigo &
              " AND C.CODUSUARIO = U.CODUSUARIO "

        Try

            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader()
            Try
                Dim Numero As Long = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("NUMResponsable")
                    dr.Item("Campo2") = dar("DESResponsable")
                    dr.Item("Campo3") = dar("FECGRA")
                    dr.Item("Campo4") = dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    Numero = Numero + 1
                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion

                dr.Item("Numero1") = Numero

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfResponsable = ds
    End Function

    '///////////////////////////////////////////Departamento///////////////////

    Public Function InfDepartamento(ByVal Direccion As String, ByVal EmpCodigo As String, ByVal EmpDescripcion As String, _
                    ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal codpais As String, _
                        ByVal checkpais As Boolean) As DataSet

        ' Lists the departments of company EmpCodigo with their country and recording user. Unlike
        ' the other reports, EmpCodigo arrives as a String and is sent as a parameter, and the
        ' country filter is optional.
        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        Dim Contador As Long
        Dim parametro As String = " "
        ' When checkpais is True all countries are listed and parametro stays a single space. When
        ' it is False the @codpais condition is added, and it is appended after the join
        ' conditions.
        If Not checkpais Then
            parametro = " AND D.CODPAIS = @codpais "
        End If

        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        ' DEPARTAMENTO is joined to PAIS and USUARIO by comma joins, so a department without a
        ' matching country or user is left out. parametro is appended last, so its condition is
        ' ANDed with the joins.
        sql = "declare @Empre numeric(9) " &
              "set @Empre = @EmpCodigo" &
              " SELECT  RTRIM(D.NUMDEPARTAMENTO) AS NUMDEPARTAMENTO, " &
              " RTRIM(D.DESDEPARTAMENTO) AS DESDEPARTAMENTO, " &
              " RTRIM(D.FECGRA) AS FECGRA, " &
              " RTRIM(U.DESUSUARIO) AS DESUSUARIO," &
              " D.CODPAIS," &
              " RTRIM(P.DESPAIS) AS DESPAIS" &
              " FROM DEPARTAMENTO D, PAIS P, USUARIO U" &
              " WHERE D.CODEMPRESA = @EmpCodigo" &
              " AND D.CODUSUARIO = U.CODUSUARIO" &
              " AND D.CODPAIS = P.CODPAIS " & parametro & " "

        Try

            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            ' Must stay in step with the checkpais test above. If parametro names @codpais but no
            ' parameter is added, the command fails with an undeclared variable.
            If Not checkpais Then
                cmd.Parameters.AddWithValue("@codpais", codpais)
            End If
            dar = cmd.ExecuteReader()
            Try
                Contador = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("NUMDEPARTAMENTO")
                    dr.Item("Campo2") = dar("DESDEPARTAMENTO")
                    ' Here the country takes Campo3, and the date and user move to Campo4 and
                    ' Campo5, unlike the single-table catalog reports.
                    dr.Item("Campo3") = dar("DESPAIS")
                    dr.Item("Campo4") = dar("FECGRA")
                    dr.Item("Campo5") = dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    Contador = Contador + 1
                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion

                dr.Item("Numero1") = Contador

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfDepartamento = ds
    End Function

    '///////////////////////////////////////////////////Ciudad///////////////////////

    Public Function InfCiudad(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal codpais As Long, ByVal coddepartamento As Long, _
                        ByVal checkpais As Boolean, ByVal checkdepto As Boolean) As DataSet

        ' Lists the cities of company EmpCodigo with their department, country and recording user,
        ' optionally filtered by country and by department.
        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        Dim Contador As Long
        Dim parametro As String = " "
        ' codpais and coddepartamento are Longs written into the text. parametro starts as one
        ' space because the department clause has no leading space. With checkpais False, codpais
        ' 3, checkdepto False and coddepartamento 7 it becomes ' AND D.CODPAIS = 3 AND
        ' C.CODDEPARTAMENTO = 7 '. With only checkdepto False it becomes ' AND C.CODDEPARTAMENTO =
        ' 7 '.
        If Not checkpais Then
            parametro = " AND D.CODPAIS = " & codpais & " "
        End If

        If Not checkdepto Then
            parametro = parametro & "AND C.CODDEPARTAMENTO = " & coddepartamento & " "
        End If

        ' The chain CIUDAD to DEPARTAMENTO to PAIS, plus USUARIO, uses comma joins. A city is
        ' listed only when its department, that department's country and its user all exist. The
        ' country filter tests D.CODPAIS through this join.
        sql = "declare @Empre numeric(9) " &
              "set @Empre = " & EmpCodigo & " " &
              " SELECT  RTRIM(C.NUMCIUDAD) AS NUMCIUDAD, " &
              " RTRIM(C.DESCIUDAD) AS DESCIUDAD, " &
              " RTRIM(C.FECGRA) AS FECGRA, " &
              " RTRIM(U.DESUSUARIO) AS DESUSUARIO," &
              " RTRIM(D.DESDEPARTAMENTO) AS DESDEPARTAMENTO," &
              " RTRIM(P.DESPAIS) AS DESPAIS" &
              " FROM CIUDAD C, DEPARTAMENTO D, PAIS P, USUARIO U" &
              " WHERE C.CODEMPRESA = " & EmpCodigo &
              " AND C.CODUSUARIO = U.CODUSUARIO" &
              " AND C.CODDEPARTAMENTO = D.CODDEPARTAMENTO" &
              " AND D.CODPAIS = P.CODPAIS  " & parametro & " "

        Try

            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader()
            Try
                Contador = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("NUMCIUDAD")
                    dr.Item("Campo2") = dar("DESCIUDAD")
                    ' Campo3 and Campo4 carry department and country, which pushes the date and
                    ' user to Campo5 and Campo6.
                    dr.Item("Campo3") = dar("DESDEPARTAMENTO")
                    dr.Item("Campo4") = dar("DESPAIS")
                    dr.Item("Campo5") = dar("FECGRA")
                    dr.Item("Campo6") = dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    Contador = Contador + 1
                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion

                dr.Item("Numero1") = Contador

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfCiudad = ds
    End Function


    ''' <summary>
    ''' Lists the zones of company EmpCodigo with their city, department, country and recording
    ''' user. Each check flag that is True drops the matching filter, so with all three True every
    ''' zone of the company is listed.
    ''' </summary>
    Public Function InfZona(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal codpais As String, ByVal coddepartamento As String, _
                            ByVal codciudad As String, ByVal checkpais As Boolean, ByVal checkdepto As Boolean, ByVal checkciudad As Boolean) As DataSet

        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        Dim Contador As Long

        Dim parametro As String = " "

        ' Each enabled filter adds a clause with its own leading space and placeholder, so any
        ' combination of the three flags yields valid text. The values themselves are bound later
        ' as parameters.
        If Not checkpais Then
            parametro = " AND D.CODPAIS = @codpais "
        End If
        If Not checkdepto Then
            parametro = parametro & " AND C.CODDEPARTAMENTO = @coddepartamento "
        End If
        If Not checkciudad Then
            parametro = parametro & " AND Z.CODCIUDAD = @codciudad "
        End If

        ' ZONA joins CIUDAD, then DEPARTAMENTO, then PAIS, plus USUARIO, so a zone appears only
        ' when that whole chain and its user exist. EmpCodigo is written into the text as a
        ' number, while the three filter codes are parameters.
        sql = "declare @Empre numeric(9) " &
              "set @Empre = " & EmpCodigo & " " &
              " SELECT  RTRIM(Z.NUMZONA) AS NUMZONA, " &
              " RTRIM(Z.DESZONA) AS DESZONA, " &
              " RTRIM(Z.FECGRA) AS FECGRA, " &
              " RTRIM(U.DESUSUARIO) AS DESUSUARIO," &
              " RTRIM(C.DESCIUDAD) AS DESCIUDAD," &
              " RTRIM(D.DESDEPARTAMENTO) AS DESDEPARTAMENTO," &
              " RTRIM(P.DESPAIS) AS DESPAIS" &
              " FROM ZONA Z, CIUDAD C, PAIS P, DEPARTAMENTO D, USUARIO U" &
              " WHERE Z.CODEMPRESA = " & EmpCodigo &
              " AND Z.CODUSUARIO = U.CODUSUARIO" &
              " AND Z.CODCIUDAD = C.CODCIUDAD" &
              " AND C.CODDEPARTAMENTO = D.CODDEPARTAMENTO" &
              " AND D.CODPAIS = P.CODPAIS " & parametro & " "

        Try

            cmd = New SqlCommand(sql, cnn)
            ' Each parameter is added under the same flag that put its placeholder into parametro,
            ' because a referenced but unbound name makes the command fail.
            If Not checkpais Then
                cmd.Parameters.AddWithValue("@codpais", codpais)
            End If
            If Not checkdepto Then
                cmd.Parameters.AddWithValue("@coddepartamento", coddepartamento)
            End If
            If Not checkciudad Then
                cmd.Parameters.AddWithValue("@codciudad", codciudad)
            End If
            dar = cmd.ExecuteReader()
            Try
                Contador = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////
                    dr.Item("Campo1") = dar("NUMZONA")
                    dr.Item("Campo2") = dar("DESZONA")
                    dr.Item("Campo3") = dar("DESCIUDAD")
                    dr.Item("Campo4") = dar("DESDEPARTAMENTO")
                    dr.Item("Campo5") = dar("DESPAIS")
                    dr.Item("Campo6") = dar("FECGRA")
                    ' Campo1 to Campo7 run from the zone outward: zone number and description,
                    ' city, department, country, then date and user.
                    dr.Item("Campo7") = dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    Contador = Contador + 1
                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion

                dr.Item("Numero1") = Contador

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfZona = ds
    End Function

    ''' <summary>
    ''' Builds a revaluation worksheet for company EmpCodigo from the REVALUO rows whose period
    ''' matches fecini and fecfin exactly. For each asset it computes the revalued value and its
    ''' difference, the revalued accumulated depreciation, the period's expense and the net value.
    ''' </summary>
    Public Function InfHojaTrabajo(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal fecini As String, ByVal fecfin As String) As DataSet

        Dim DREV As Decimal, NETO As Decimal
        Dim dr As DataRow
        Dim ds As DataSet = New DataSet
        Dim Contador As Long
        Dim Mes As Integer

        Dim VACTUALREV As Decimal, VNETO As Decimal, VGASTO As Decimal
        Dim DEPREANUAL As Decimal
        Dim QMES As Decimal, wRA As Decimal

        ds.ReadXml(Direccion)
        cnn = ser.Abrir()
        sql = ""

        Dim parametro As String = " "
        ' fecini and fecfin are bound as text into character(10) variables, so only their first 10
        ' characters are kept. They are then cast to datetime under the server's date format
        ' settings, and R.INICIO and R.FIN must equal those values exactly. Rows come ordered by
        ' asset account, then acquisition year, month and day.
        sql = "declare @fecini character(10), @fecfin character(10) " &
              " set @fecini = @pfecini" &
              " set @fecfin = @pfecfin" &
              " SELECT R.codusuario, R.codempresa, R.codsucursal, R.codrevaluo, R.codactivo," &
              " RTRIM(A.DESACTIVO) AS DESACTIVO," &
              " day(A.fecadquisicion) AS DIA," &
              " month(A.fecadquisicion) AS MES," &
              " year(A.fecadquisicion) AS ANHO," &
              " A.COSTO, A.cohefiactual, A.cuentaactivo, V.CANTIDADANHO, R.ravaluoanterior, " &
              " R.depreciaacumulada, R.valorrevaluo, R.montoejercicio, R.depreacuanterior," &
              " R.diferencia, R.cuotadepre, R.depreacu, rtrim(P.desplancuenta) as desplancuenta, R.neto, R.inicio, R.fin " &
              " FROM REVALUO R, ACTIVOFIJO A, VIDAUTIL V, PLANCUENTAS P" &
              " WHERE R.CODEMPRESA = " & EmpCodigo &
              " AND R.INICIO = cast(@fecini as datetime)" &
              " AND R.FIN = cast(@fecfin as datetime)" &
              " AND R.CODACTIVO = A.CODACTIVO" &
              " AND A.CUENTAACTIVO = P.CODPLANCUENTA" &
              " AND A.CODVIDAUTIL = V.CODVIDAUTIL " &
              " ORDER BY CUENTAACTIVO,ANHO,MES,DIA "
        Try

            cmd = New SqlCommand(sql, cnn)
            ' The dates go in as parameters, so their text is not part of the SQL. The comma joins
            ' still drop any revaluation whose asset, useful-life row or account is missing.
            cmd.Parameters.AddWithValue("@pfecini", fecini)
            cmd.Parameters.AddWithValue("@pfecfin", fecfin)
            dar = cmd.ExecuteReader()
            Try
                Contador = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow()
                    'COLOCAREMOS TODOS LOS CAMPOS QUE NECESITAMOS

                    '///////////////////////////////////////////////

                    VACTUALREV = dar("RAVALUOANTERIOR") * dar("cohefiactual")
                    DREV = VACTUALREV - dar("RAVALUOANTERIOR")

                    ' Every computed value is reset for each row so nothing carries over from the
                    ' previous asset. VGASTO keeps this zero in the branch where CANTIDADANHO is
                    ' not positive.
                    DEPREANUAL = Decimal.Zero
                    VNETO = Decimal.Zero
                    wRA = Decimal.Zero
                    VGASTO = Decimal.Zero
                    NETO = Decimal.Zero
                    QMES = Decimal.Zero

                    ' CANTIDADANHO is the useful life in years. At zero or less nothing is
                    ' depreciated and NETO is the revalued value. A DBNull in any column used here
                    ' throws, and the Catch passes the error on to the caller.
                    If dar("CANTIDADANHO") > 0 Then
                        ' The accumulated depreciation is revalued with the same coefficient. For
                        ' example, 200 * 1.05 gives DEPREANUAL 210 and VNETO 10.
                        DEPREANUAL = dar("depreciaacumulada") * dar("cohefiactual")
                        VNETO = DEPREANUAL - dar("depreciaacumulada")
                        ' QMES is the life in years minus the whole years from acquisition to the
                        ' year of fecfin, minus the part of the acquisition year after its month.
                        ' A 10-year asset bought in month 4, three years before fecfin's year,
                        ' gives 10 - 3 - 8/12, about 6.33. Year(fecfin) converts the text of
                        ' fecfin to a date, so it must parse under the current culture.
                        QMES = dar("CANTIDADANHO") - (Year(fecfin) - dar("ANHO")) - ((12 - dar("MES")) / 12)

                        If QMES > 0 Then
                            wRA = VACTUALREV / dar("CANTIDADANHO")
                            Mes = dar("MES")
                            ' This is the yearly share of the revalued value, prorated by 12 -
                            ' (Mes + 1) months. For example, 1050 / 10 = 105, and with Mes = 4,
                            ' 105 * 7 / 12 = 61.25. The factor is 0 for months 11 and 12.
                            wRA = ((wRA * Math.Max(0, 12 - (Mes + 1))) / 12)
                            ' Continuing the figures above, VGASTO = 210 / 10 + 61.25 = 82.25 and
                            ' NETO = 1050 - 82.25 = 967.75.
                            VGASTO = (DEPREANUAL / dar("CANTIDADANHO")) + wRA
                            NETO = VACTUALREV - VGASTO
                            ' Campo3 is set to an empty string so that only rows with no remaining
                            ' QMES carry a text mark.
                            dr.Item("Campo3") = ""
                        Else
                            ' When QMES is zero or negative, the expense and net are zeroed and
                            ' QMES is clamped to 0. DEPREANUAL and VNETO keep the values computed
                            ' above, so the row still reports them.
                            QMES = 0
                            wRA = 0
                            VGASTO = 0
                            NETO = 0
                            dr.Item("Campo3") = "BIEN DEPRECIADO"
                        End If
                    Else
                        ' With no positive useful life nothing is depreciated, and VGASTO stays at
                        ' the zero set before the test.
                        DEPREANUAL = Decimal.Zero
                        VNETO = Decimal.Zero
                        QMES = Decimal.Zero
                        wRA = Decimal.Zero
                        NETO = VACTUALREV
                        dr.Item("Campo3") = ""
                    End If

                    dr.Item("Campo1") = dar("DESACTIVO")
                    dr.Item("Campo2") = dar("DESPLANCUENTA")
                    ' Numero1 to Numero8 echo the source columns, Numero9 to Numero16 hold the
                    ' computed values in a fixed order, and Numero17 carries the asset account
                    ' code.
                    dr.Item("Numero1") = dar("DIA")
                    dr.Item("Numero2") = dar("MES")
                    dr.Item("Numero3") = dar("ANHO")
                    dr.Item("Numero4") = dar("COSTO")
                    dr.Item("Numero5") = dar("CANTIDADANHO")
                    dr.Item("Numero6") = dar("RAVALUOANTERIOR")
                    dr.Item("Numero7") = dar("depreciaacumulada")
                    dr.Item("Numero8") = dar("cohefiactual")

                    dr.Item("Numero9") = VACTUALREV
                    dr.Item("Numero10") = DREV
                    dr.Item("Numero11") = DEPREANUAL
                    dr.Item("Numero12") = VNETO
                    dr.Item("Numero13") = wRA
                    dr.Item("Numero14") = VGASTO
                    dr.Item("Numero15") = QMES
                    dr.Item("Numero16") = NETO
                    dr.Item("Numero17") = dar("cuentaactivo")

                    ds.Tables("Detalle").Rows.Add(dr)

                    Contador = Contador + 1
                End While

                dr = ds.Tables("Cabecera").NewRow()

                dr.Item("Campo1") = EmpDescripcion
                ' Cabecera keeps the period exactly as the caller passed it, as text.
                dr.Item("Campo2") = fecini
                dr.Item("Campo3") = fecfin
                dr.Item("Numero1") = Contador

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> System.Data.ConnectionState.Closed Then ser.Cerrar(cnn)
        End Try

        InfHojaTrabajo = ds
    End Function

End Class
