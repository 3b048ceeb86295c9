Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The debit types screen (TipoDebito) of company 85, each type with its ledger account and whether
' it prints a cheque: Nuevo, Grabar, the browse buttons, Modificar, Eliminar and Reporte, as the
' user presses them.
Public Class TipoDebitoTests
    Private ReadOnly f As New Funcion.Funcion

    ' Description, ledger account key, default flag and cheque flag of the company's type, or "".
    Private Function Tipo(ByVal numero As String) As String
        ' Joins description, account key, PRIORIDAD and IMPRIMECHEQUE with single spaces, so one
        ' assertion checks the whole row. A null account shows as "-". For example, "CHEQUE 2500 1
        ' 1" reads as description CHEQUE, account 2500, and both flags set.
        Return f.ExecuteScalar("SELECT RTRIM(DESTIPODEBITO) + ' ' + ISNULL(CAST(CODPLANCUENTA AS VARCHAR), '-') + ' ' + CAST(PRIORIDAD AS VARCHAR) + ' ' + CAST(IMPRIMECHEQUE AS VARCHAR) " &
                               "FROM TIPODEBITO WHERE CODEMPRESA = 85 AND NUMTIPODEBITO = '" & numero & "'")
    End Function

    <Fact>
    Public Sub Graba_recorre_modifica_lista_y_elimina_tipos_de_debito_con_su_cuenta_contable()
        Empresa85.Sesion()
        Empresa85.Borrar()
        ' This is the one ledger account the screen can find. Its NUMPLANCUENTA 1010101001 is what
        ' both the dotted entry 1.01.01.01.001 and the plain ten digits resolve to, and its
        ' CODPLANCUENTA 2500 is what Tipo reads back after each save.
        Empresa85.Ejecutar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE, NIVELCUENTA, CODEMPRESA) VALUES (2500, '1010101001', 'BANCOS', 1, 5, 85)")
        Try
            Using ventana As New TipoDebito
                ventana.Show()
                Pulsar(ventana, "cmdNuevo")
                Hijo(Of TextBox)(ventana, "TextBox2").Text = "CH25"
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "CHEQUE"
                ' The box is typed and then left, so its validation runs. The assertion below
                ' shows that Label13 then holds the description of the account that was found.
                Escribir(ventana, "TxtConta1", "1.01.01.01.001")
                Assert.Equal("BANCOS", Hijo(Of Label)(ventana, "Label13").Text)
                ' Si with RadioButton1 gives the trailing "1 1" of CH25 in Tipo. No with
                ' RadioButton2 gives "0 0" for TR26.
                Hijo(Of RadioButton)(ventana, "Si").Checked = True
                Hijo(Of RadioButton)(ventana, "RadioButton1").Checked = True
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("Registro guardado correctamente", Aviso(ventana))
                Pulsar(ventana, "cmdNuevo")
                Hijo(Of TextBox)(ventana, "TextBox2").Text = "TR26"
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "TRANSFERENCIA"
                Hijo(Of RadioButton)(ventana, "No").Checked = True
                Hijo(Of RadioButton)(ventana, "RadioButton2").Checked = True
                Pulsar(ventana, "cmdGrabar")
                ' After saving, the screen stays on the record just saved.
                Assert.Equal("TR26", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Assert.Equal("CHEQUE 2500 1 1", Tipo("CH25"))
                ' The new type has no ledger account: not the one of the type shown before Nuevo.
                Assert.Equal("TRANSFERENCIA - 0 0", Tipo("TR26"))

                ' Browsing reloads every field from the table: the account's dotted form, its
                ' description and the radio choice. This shows the save stored the account itself,
                ' not only the text typed.
                Pulsar(ventana, "cmdPrimero")
                Assert.Equal("CH25", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                Assert.Equal("1.01.01.01.001", Hijo(Of Control)(ventana, "TxtConta1").Text)
                Assert.Equal("BANCOS", Hijo(Of Label)(ventana, "Label13").Text)
                Assert.True(Hijo(Of RadioButton)(ventana, "RadioButton1").Checked)
                Pulsar(ventana, "cmdSiguiente")
                Assert.Equal("TR26", Hijo(Of TextBox)(ventana, "TextBox2").Text)
                ' TR26 was saved without an account, so the box comes back empty instead of
                ' keeping CH25's value from the record shown before.
                Assert.Equal("", Hijo(Of Control)(ventana, "TxtConta1").Text)
                Assert.True(Hijo(Of RadioButton)(ventana, "RadioButton2").Checked)

                ' The transfer gets the ledger account too.
                Pulsar(ventana, "cmdModificar")
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "TRANSFERENCIA BANCARIA"
                ' The same account is typed as ten plain digits this time. It still resolves to
                ' 2500, while both flags stay 0.
                Escribir(ventana, "TxtConta1", "1010101001")
                Pulsar(ventana, "cmdGrabar")
                Assert.Equal("Registro Modificado", Aviso(ventana))
                Assert.Equal("TRANSFERENCIA BANCARIA 2500 0 0", Tipo("TR26"))

                Pulsar(ventana, "cmdReporte")
                Dim ds = InformeMostrado()
                ' The header's Numero1 is 2, with the two types saved. Campo1, Campo2 and Campo5
                ' of the CH25 detail row carry its number, description and "SI".
                Assert.Equal(2D, CDec(Cabecera(ds)("Numero1")))
                Dim fila = Detalle(ds).Single(Function(r) CStr(r("Campo1")) = "CH25")
                Assert.Equal("CHEQUE", fila("Campo2"))
                Assert.Equal("SI", fila("Campo5"))

                ' Answering No must leave the row untouched. Only the second delete, answered Yes,
                ' removes it, and CH25 is checked afterwards to show that only one type went.
                Confirmar(False, Sub() Pulsar(ventana, "cmdEliminar"))
                Assert.Equal("TRANSFERENCIA BANCARIA 2500 0 0", Tipo("TR26"))
                Confirmar(True, Sub() Pulsar(ventana, "cmdEliminar"))
                Assert.Equal("Registro Eliminado", Aviso(ventana))
                Assert.Equal("", Tipo("TR26"))
                Assert.Equal("CHEQUE 2500 1 1", Tipo("CH25"))
            End Using
        Finally
            ' Runs even when an assertion above fails.
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Una_cuenta_contable_que_no_existe_se_rechaza_y_no_se_graba()
        Empresa85.Sesion()
        Empresa85.Borrar()
        Try
            Using ventana As New TipoDebito
                ventana.Show()
                Pulsar(ventana, "cmdNuevo")
                Hijo(Of TextBox)(ventana, "TextBox2").Text = "CH25"
                Hijo(Of TextBox)(ventana, "TextBox3").Text = "CHEQUE"
                ' No PLANCUENTAS row has this number. On leaving the box the screen warns and
                ' empties it.
                Escribir(ventana, "TxtConta1", "9999999999")
                Assert.Equal("La cuenta contable no existe, ingrese otra", Aviso(ventana))
                Assert.Equal("", Hijo(Of Control)(ventana, "TxtConta1").Text)
                Pulsar(ventana, "cmdGrabar")
                ' Saving anyway stores the type with no account ("-") and flags 0 0, so the
                ' rejected number never reached the row.
                Assert.Equal("CHEQUE - 0 0", Tipo("CH25"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
