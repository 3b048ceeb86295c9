''' <summary>
''' Runs a modal search dialog over a named table and hands the selected row back through
''' module-level public fields. Buscar_Tabla resets those fields to "0" and stores the table and
''' column names on Principal. It then copies its optional filter, grouping and extra-field
''' arguments onto a new BuscadoresGrilla and shows it modally. Only when the dialog returns OK does
''' it copy the chosen values out; afterwards it disposes the dialog. Callers read the fields after
''' the call returns.
''' </summary>
Module MdBuscador

    ''' <summary>
    ''' Shared result slots for every call, so each call overwrites the previous search's values.
    ''' </summary>
    Public Campo_clave_tablas As String
    Public Campo_numero_tablas As String
    Public Campo_descripcion_tablas As String
    Public Campo1_clave As String
    Public Campo2_clave As String
    Public Campo3_clave As String
    Public Campo4_clave As String

    Sub Buscar_Tabla(ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String,
                     Optional ByVal Titulo_Buscador As String = "", Optional ByVal sentencia_where As String = "",
                     Optional ByVal group_by As String = "", Optional ByVal having As String = "", Optional ByVal opCampo1 As String = "",
                     Optional ByVal opCampo1Text As String = "", Optional ByVal opCampo2 As String = "", Optional ByVal opCampo2Text As String = "",
                     Optional ByVal opCampo3 As String = "", Optional ByVal opCampo3Text As String = "", Optional ByVal opCampo4 As String = "",
                     Optional ByVal opCampo4Text As String = "", Optional ByVal PrimerasPalabras As String = "")

        Dim buscador As New BuscadoresGrilla
        ' The reset means a cancelled or non-OK close leaves every field at "0" rather than stale
        ' values from an earlier search.
        Campo_clave_tablas = CStr(0)
        Campo_numero_tablas = CStr(0)
        Campo_descripcion_tablas = CStr(0)
        Campo1_clave = CStr(0)
        Campo2_clave = CStr(0)
        Campo3_clave = CStr(0)
        Campo4_clave = CStr(0)
        ' Table and column names go to Principal, not to the dialog object, and are set before the
        ' dialog is shown.
        Principal.CodigoBus = nombre_campo_codigo
        Principal.NumCodigoBus = nombre_campo_numcodigo
        Principal.DescripcionBus = nombre_campo_descripcion
        Principal.NombretablaBus = nombre_tabla

        buscador.Titulo_Buscador = Titulo_Buscador
        buscador.sentencia_where = sentencia_where
        buscador.group_by = group_by
        buscador.having = having
        buscador.opCampo1 = opCampo1
        buscador.opCampo2 = opCampo2
        buscador.opCampo3 = opCampo3
        buscador.opCampo4 = opCampo4

        buscador.opCampo1Text = opCampo1Text
        buscador.opCampo2Text = opCampo2Text
        buscador.opCampo3Text = opCampo3Text
        buscador.opCampo4Text = opCampo4Text

        buscador.PrimerasPalabras = PrimerasPalabras

        ' Blocks until the dialog closes.
        buscador.ShowDialog()

        If buscador.DialogResult = DialogResult.OK Then
            Dim resultadobusq As Parametros = buscador.ResultadoBusqueda
            Campo_clave_tablas = resultadobusq.CodigoBuscar
            Campo_numero_tablas = resultadobusq.NumeroBuscar
            Campo_descripcion_tablas = resultadobusq.DescripcionBuscar
            Campo1_clave = resultadobusq.Campo1
            Campo2_clave = resultadobusq.Campo2
            Campo3_clave = resultadobusq.Campo3
            Campo4_clave = resultadobusq.Campo4
        End If
        ' A form shown with ShowDialog is not disposed on close, so it is released here.
        buscador.Dispose()
    End Sub


End Module
