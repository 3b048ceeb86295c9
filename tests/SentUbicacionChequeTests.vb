Imports Xunit

' SentUbicacioncheque.SentUbicacionCheque (C#): where cheques are kept, one place the default
' (PRIORIDAD 1), each change with its audit row.
Public Class SentUbicacionChequeTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly ubicaciones As New SentUbicacioncheque.SentUbicacionCheque

    ''' <summary>
    ''' Counts audit rows for one location code in company 92 that carry user cajero1201 and level
    ''' Supervisor. These are what the writes below record for user 1201.
    ''' </summary>
    Private Function Auditoria(ByVal numero As String) As String
        Return f.CONTADOR("*", "AUDITORIATABLAS", "TABLA = 'Ubicacion de Cheque' AND EMPRESA = 92 AND NUMCODIGO = '" & numero & "' AND USUARIO = 'cajero1201' AND NIVEL = 'Supervisor'")
    End Function

    <Fact>
    Public Sub Ubicacion_se_inserta_modifica_recorre_y_borra_con_su_auditoria()
        ' User 1201 must exist before any write, since the audit rows are matched by its name and
        ' level.
        Assert.True(f.Insertar("INSERT INTO USUARIO (CODUSUARIO, CODEMPRESA, DESUSUARIO, PASSUSUARIO, NIVELCUENTA) VALUES (1201, 92, 'cajero1201', 'x', 2)"))
        Dim codigo = ubicaciones.Insertar("U1201", "CAJA FUERTE", "1", 1201, 92)
        Assert.NotEqual(0, codigo)
        ' The new default takes the flag from the old one.
        Dim otro = ubicaciones.Insertar("U1202", "ARCHIVO", "1", 1201, 92)
        ' Saving U1202 as the default sets U1201's PRIORIDAD to "0", so the company keeps a single
        ' default.
        Assert.Equal("0", f.Descripcion_Tabla("PRIORIDAD", "UBICACIONCHEQUE", "CODUBICACION", codigo, 92))
        Assert.True(ubicaciones.Modificar("U1201", "CAJA FUERTE CENTRAL", "0", 1201, 92))
        Assert.Equal(2, ubicaciones.DsRecorrerCodigo(92).Tables(0).Rows.Count)
        Dim fila = ubicaciones.DsRecorrerDescripcion(codigo, 92).Tables(0).Rows(0)
        Assert.Equal("CAJA FUERTE CENTRAL", fila("desubicacion"))
        Assert.Equal(0, CInt(fila("PRIORIDAD")))
        ' Eliminar takes the company as text, "92".
        Assert.True(ubicaciones.Eliminar(codigo, "U1201", "CAJA FUERTE CENTRAL", 1201, "92"))
        Assert.Equal("3", Auditoria("U1201"))
        ' A failed write leaves neither its row nor its audit row.
        Assert.Equal(0, ubicaciones.Insertar(New String("U"c, 21), "NO CABE", "0", 1201, 92))
        Assert.Equal("0", f.CONTADOR("*", "UBICACIONCHEQUE", "DESUBICACION = 'NO CABE'"))
        Assert.Equal("0", f.CONTADOR("*", "AUDITORIATABLAS", "DESCRIPCION = 'NO CABE'"))
        ' A company that is not a number makes Eliminar fail. U1202 and its one audit row, from
        ' its insert, both remain.
        Assert.False(ubicaciones.Eliminar(otro, "U1202", "ARCHIVO", 1201, "noventa y dos"))
        Assert.Equal("1", f.CONTADOR("*", "UBICACIONCHEQUE", "CODUBICACION = " & otro))
        Assert.Equal("1", Auditoria("U1202"))
        Assert.True(ubicaciones.Eliminar(otro, "U1202", "ARCHIVO", 1201, "92"))
        Assert.True(f.Insertar("DELETE FROM USUARIO WHERE CODUSUARIO = 1201"))
    End Sub
End Class
