Imports Xunit

' SentTipoCheque.SentTipoCheque as the TipoCheque form calls it: code, description and the
' default flag as the text boxes hold them ("1" or "0"); the key as TextBox1's text.
Public Class SentTipoChequeTests
    Inherits CierraMensajes
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly tipos As New SentTipoCheque.SentTipoCheque

    <Fact>
    Public Sub Tipo_de_cheque_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        ' An insert that the table refuses leaves no row and no audit.
        Assert.Equal(0, tipos.Insertar("1101", New String("X"c, 61), "0", 1, 1))
        Assert.Equal("0", f.CONTADOR("CODTIPOCHEQUE", "TIPOCHEQUE", "NUMTIPOCHEQUE = '1101'"))
        Dim codigo As Integer = tipos.Insertar("1101", "CHEQUE AL DIA", "0", 1, 1)
        Assert.NotEqual(0, codigo)
        Assert.Single(tipos.DsRecorrerCodigo(1).Tables(0).Select("codtipocheque = " & codigo))
        ' So does a change that it refuses, once its message is closed.
        Assert.False(tipos.Modificar("1101", New String("X"c, 61), "0", 1, 1))
        Assert.Single(Mensajes)
        Assert.True(tipos.Modificar("1101", "CHEQUE DIFERIDO", "0", 1, 1))
        Dim fila = tipos.DsRecorrerDescripcion(Val(CStr(codigo)), 1).Tables(0).Rows(0)
        Assert.Equal("1101", fila("numtipocheque"))
        Assert.Equal("CHEQUE DIFERIDO", fila("destipocheque"))
        Assert.Equal(0, CInt(fila("PRIORIDAD")))
        Assert.True(tipos.Eliminar(CStr(codigo), "1101", "CHEQUE DIFERIDO", 1, "1"))
        Assert.Equal("0", f.CONTADOR("CODTIPOCHEQUE", "TIPOCHEQUE", "NUMTIPOCHEQUE = '1101'"))
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Tipo de Cheque' AND NUMCODIGO = '1101' AND USUARIO = 'admin'"))
    End Sub

    ' The one default type of company 91, or nothing when there is none or more than one.
    Private Const Predeterminado = "SELECT RTRIM(MAX(NUMTIPOCHEQUE)) FROM TIPOCHEQUE WHERE CODEMPRESA = 91 AND PRIORIDAD = 1 HAVING COUNT(*) = 1"

    <Fact>
    Public Sub Un_solo_tipo_de_cheque_predeterminado_por_empresa()
        Dim primero As Integer = tipos.Insertar("1102", "PRIMERO", "1", 1, 91)
        Dim segundo As Integer = tipos.Insertar("1103", "SEGUNDO", "1", 1, 91)
        Assert.Equal("1103", f.ExecuteScalar(Predeterminado))
        Assert.True(tipos.Modificar("1102", "PRIMERO", "1", 1, 91))
        Assert.Equal("1102", f.ExecuteScalar(Predeterminado))
        Assert.True(tipos.Eliminar(primero, "1102", "PRIMERO", 1, "91"))
        Assert.True(tipos.Eliminar(segundo, "1103", "SEGUNDO", 1, "91"))
    End Sub
End Class
