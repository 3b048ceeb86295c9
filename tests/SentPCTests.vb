Imports Xunit

' SentPC.PC as the Pc form calls it: the workstation's IP is its key, the branch is TextBox4's tag.
Public Class SentPCTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly pcs As New SentPC.PC

    <Fact>
    Public Sub Pc_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        ' The IP is the key. The branch is passed as a Long built from text, as the form's tag
        ' holds it.
        Assert.True(pcs.Insertar("192.168.100.200", "CAJA DE LA PLANTA BAJA", "CAJA-PRINCIPAL-01", 1, 1, CType("1", Long)))
        Assert.Single(pcs.DsRecorrerCodigo(1).Tables(0).Select("IP = '192.168.100.200'"))
        Dim fila = pcs.DsRecorrerDescripcion("192.168.100.200", 1).Tables(0).Rows(0)
        Assert.Equal("CAJA-PRINCIPAL-01", fila("NOMBRE"))
        Assert.Equal("CAJA DE LA PLANTA BAJA", fila("DESCRIPCION"))
        ' Branch 1 is joined through to its name, CASA CENTRAL.
        Assert.Equal("CASA CENTRAL", fila("DESSUCURSAL"))
        ' A change that the table refuses leaves the row and the audit as they were.
        Assert.False(pcs.Modificar("192.168.100.200", "CAJA-PRINCIPAL-02", New String("X"c, 61), 1, 1, CType("1", Long)))
        ' Modificar takes the name before the description, which is the opposite order to
        ' Insertar.
        Assert.True(pcs.Modificar("192.168.100.200", "CAJA-PRINCIPAL-02", "CAJA DEL PRIMER PISO", 1, 1, CType("1", Long)))
        fila = pcs.DsRecorrerDescripcion("192.168.100.200", 1).Tables(0).Rows(0)
        Assert.Equal("CAJA-PRINCIPAL-02", fila("NOMBRE"))
        Assert.Equal("CAJA DEL PRIMER PISO", fila("DESCRIPCION"))
        ' The IP is passed twice, once as the key and once as audit text; the name and description
        ' are passed for the audit too.
        Assert.True(pcs.Eliminar("192.168.100.200", 1, "192.168.100.200", "CAJA-PRINCIPAL-02", "CAJA DEL PRIMER PISO", 1))
        Assert.Equal("0", f.CONTADOR("IP", "PC", "IP = '192.168.100.200'"))
        ' The "_" in LIKE matches both -01 and -02, because each audit row keeps the name as it
        ' was at that step. "111" means the refused change left no audit row.
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Pc' AND NUMCODIGO LIKE 'Ip/Nro.Máquina = 192.168.100.200 Nombre = CAJA-PRINCIPAL-0_' AND USUARIO = 'admin'"))
    End Sub
End Class
